Imports Microsoft.Win32

''' <summary>
''' Aero glass with composition switched on through HyperAero.WindowsAeroEnabled, and what the
''' form does with it off.
''' </summary>
Public Class AeroTests
    Implements IDisposable

    Public Sub New()
        HyperAero.WindowsAeroEnabled = True
    End Sub
    ''' <summary>
    ''' xUnit calls Dispose after each test, so the shared composition flag is switched back off
    ''' whatever the test left it at and does not carry into later tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        HyperAero.WindowsAeroEnabled = False
    End Sub

    ''' <summary>
    ''' Flattens the margins into Left, Right, Top, Bottom order so one array comparison checks all
    ''' four sides; the expected arrays below are written in this same order.
    ''' </summary>
    Private Shared Function Margins(ByVal Form As HyperAero) As Integer()
        Dim m = Form.AeroMargins
        Return {m.Left, m.Right, m.Top, m.Bottom}
    End Function

    <Fact>
    Sub GlassChangedRightAfterShowIsResetSoonAfter()
        ' The margins are set straight after Show, and the test then expects the form to put all
        ' four back to -1 (a full glass sheet) while the message loop is pumped.
        Using Form As New TestForm With {.StartAnimationMode = HyperAero.AnimationMode.None}
            Form.Show()
            Form.AeroMargins = New AeroAPIs.MARGINS With {.Left = 1, .Right = 2, .Top = 3, .Bottom = 4}
            ' Clearing ResetThread first means that a value seen afterwards can only come from a
            ' reset that ran after this point.
            Form.ResetThread = Nothing
            Assert.True(Pump.Until(Function() Margins(Form).All(Function(m) m = -1)))
            ' The reset must run on the test's own thread, through the messages pumped here, not
            ' on some other thread.
            Assert.Same(Threading.Thread.CurrentThread, Form.ResetThread)
        End Using
    End Sub

    <Fact>
    Sub BlurBehindToStringShowsTheRegionInHex()
        ' Only the text form is tested: &H1004 is 4100 in decimal, yet the region must print as
        ' 0x1004, in hex with a 0x prefix.
        Dim Blur As New BlurBehind(New IntPtr(1)) With {.Enabled = True, .HRegion = New IntPtr(&H1004)}
        Assert.Equal("{Enabled = True, Region = 0x1004}", Blur.ToString)
    End Sub

    <Fact>
    Sub ResetAeroBackgroundGivesAFullBlackSheet()
        ' Red back colour, gradient and background image are all set so the test can see
        ' ResetAeroBackground clear each one.
        Using Form As New TestForm With {.BackColor = Color.Red, .GradientEnabled = True, .BackgroundImage = New Bitmap(4, 4)}
            Form.ShowAndWait()
            ' Excluding 5 px on every side first shows that the reset overrides earlier margins
            ' and does not just start from none.
            Form.ExcludeFromAero(New AeroAPIs.MARGINS With {.Left = 5, .Right = 5, .Top = 5, .Bottom = 5})
            Form.ResetAeroBackground()
            Assert.Equal({-1, -1, -1, -1}, Margins(Form))
            Assert.Equal(Color.Black, Form.BackColor)
            Assert.Null(Form.BackgroundImage)
            Assert.False(Form.GradientEnabled)
            ' With -1 margins the glass area is one rectangle covering the whole client area, so
            ' any client point, such as (100, 100), counts as glass.
            Assert.Equal({Form.ClientRectangle}, Form.AeroArea)
            Assert.True(Form.NowInAero(New Point(100, 100)))

            ' With AutoOffGradientOnAero off, the reset leaves the gradient on; the gradient is
            ' only switched off by the reset while that flag is on.
            Form.AutoOffGradientOnAero = False
            Form.GradientEnabled = True
            Form.ResetAeroBackground()
            Assert.True(Form.GradientEnabled)
        End Using
    End Sub

    <Fact>
    Sub ExcludeControlFromAeroLeavesGlassAroundTheControl()
        Using Form As New TestForm
            ' The panel spans x 20 to 200 and y 50 to 150 in client coordinates.
            Dim Panel As New Panel With {.Bounds = New Rectangle(20, 50, 180, 100)}
            Form.Controls.Add(Panel)
            Form.ShowAndWait()
            Form.ExcludeControlFromAero(Panel)
            Dim Client = Form.ClientSize
            ' Each margin is the panel's distance from that client edge plus 3, so the glass
            ' reaches 3 px into the panel: left 20 + 3 = 23, top 50 + 3 = 53, right Width - 200 +
            ' 3, bottom Height - 150 + 3.
            Assert.Equal({23, Client.Width - 200 + 3, 53, Client.Height - 150 + 3}, Margins(Form))
            Assert.Equal({Panel}, Form.BackgroundControl)
            ' (5, 5) lies in the left margin, on glass; (100, 100) lies inside the panel, off
            ' glass.
            Assert.True(Form.NowInAero(New Point(5, 5)))
            Assert.False(Form.NowInAero(New Point(100, 100)))
            ' The glass area is held as four rectangles, one per margin; the first is the left
            ' strip, 23 wide and the full client height.
            Assert.Equal(4, Form.AeroArea.Length)
            Assert.Equal(New Rectangle(0, 0, 23, Client.Height), Form.AeroArea(0))

            ' SetAeroTransparenty excludes the first background control again.
            Form.SetAeroTransparenty()
            ' That re-exclusion adds the panel a second time, so the list grows to two entries.
            Assert.Equal(2, Form.BackgroundControl.Length)
            ' With 0 the left margin is 20, the panel's own left edge with nothing added, unlike
            ' the 23 above; with False the list stays at two entries instead of growing.
            Form.ExcludeControlFromAero(Panel, 0, False)
            Assert.Equal(20, Form.AeroMargins.Left)
            Assert.Equal(2, Form.BackgroundControl.Length)

            ' A resize returns the form to a full sheet.
            Form.Width += 10
            Assert.Equal({-1, -1, -1, -1}, Margins(Form))
            ' After a resize SetAeroTransparenty keeps the full sheet; it does not bring back the
            ' earlier exclusion.
            Form.SetAeroTransparenty()
            Assert.Equal({-1, -1, -1, -1}, Margins(Form))
        End Using
    End Sub

    <Fact>
    Sub ExcludeFromAeroTakesTheMarginsOnlyWithCompositionOn()
        Using Form As New TestForm
            Form.ShowAndWait()
            ' Assigned directly, the margins are stored exactly as given.
            Form.AeroMargins = New AeroAPIs.MARGINS With {.Left = 1, .Right = 2, .Top = 3, .Bottom = 4}
            Assert.Equal({1, 2, 3, 4}, Margins(Form))
            ' Margins of 10, 10, 30, 10 leave a hole from x 10 to Width - 10 and from y 30 to
            ' Height - 10. (50, 20) is in the 30 px top band, so it is glass; (50, 50) is in the
            ' hole.
            Form.ExcludeFromAero(New AeroAPIs.MARGINS With {.Left = 10, .Right = 10, .Top = 30, .Bottom = 10})
            Assert.Equal({10, 10, 30, 10}, Margins(Form))
            Assert.True(Form.NowInAero(New Point(50, 20)))
            Assert.False(Form.NowInAero(New Point(50, 50)))
            ' With composition off, NowInAero is false even inside the margins, and
            ' ExcludeFromAero leaves the stored 10, 10, 30, 10 margins as they were.
            HyperAero.WindowsAeroEnabled = False
            Assert.False(Form.NowInAero(New Point(50, 20)))
            Form.ExcludeFromAero(New AeroAPIs.MARGINS With {.Left = 7, .Right = 7, .Top = 7, .Bottom = 7})
            Assert.Equal({10, 10, 30, 10}, Margins(Form))
        End Using
    End Sub

    <Fact>
    Sub SetAeroBlurOfTheFormAndOfAControl()
        Using Form As New TestForm
            Dim Panel As New Panel With {.Bounds = New Rectangle(20, 50, 180, 100)}
            Form.Controls.Add(Panel)
            Form.ShowAndWait()
            ' Only checks that blurring the whole form and blurring one control both return
            ' without throwing on a shown form.
            Form.SetAeroBlur()
            Form.SetAeroBlur(Panel)
        End Using
    End Sub

    <Fact>
    Sub AeroColorAndTransparentyGoThroughDwmAndTheRegistry()
        Dim DWM = "HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM"
        Try
            Using Form As New TestForm
                ' The intensity is set before the colour; the Params.Intensity check shows the
                ' colour setter hands the current intensity to DWM.
                HyperAero.IntensityForAeroColor = 70
                HyperAero.AeroColor = Color.FromArgb(255, 0, 128, 255)
                Assert.Equal(Color.FromArgb(255, 0, 128, 255).ToArgb, HyperAero.AeroColor.ToArgb)
                Dim Params As AeroAPIs.DWM_COLORIZATION_PARAMS
                AeroAPIs.DwmGetColorizationParameters(Params)
                ' DWM reports the colour as 0xAARRGGBB: alpha FF, red 00, green 80, blue FF,
                ' matching the colour set above.
                Assert.Equal(&HFF0080FFUI, Params.Color1)
                Assert.Equal(70UI, Params.Intensity)
                ' An intensity of -1 makes the colour setter keep DWM's current intensity, still
                ' 70, instead of writing -1.
                HyperAero.IntensityForAeroColor = -1
                HyperAero.AeroColor = Color.Green
                AeroAPIs.DwmGetColorizationParameters(Params)
                Assert.Equal(70UI, Params.Intensity)

                ' Turning transparency off makes DWM report a nonzero Opaque value; turning it
                ' back on makes it 0. Each time, the getter reports the state just set.
                Form.AeroTransparentyEnabled = False
                Assert.False(Form.AeroTransparentyEnabled)
                AeroAPIs.DwmGetColorizationParameters(Params)
                Assert.NotEqual(0UI, Params.Opaque)
                Form.AeroTransparentyEnabled = True
                Assert.True(Form.AeroTransparentyEnabled)
                AeroAPIs.DwmGetColorizationParameters(Params)
                Assert.Equal(0UI, Params.Opaque)
            End Using
        Finally
            ' Runs even when an assertion fails. It puts the intensity back to 50 and deletes the
            ' two DWM values under HKCU. CreateSubKey first makes sure the key exists, so
            ' OpenSubKey cannot return Nothing. DeleteValue with False ignores a value that is not
            ' there.
            HyperAero.IntensityForAeroColor = 50
            Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\DWM").Close()
            Using Key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\DWM", True)
                Key.DeleteValue("ColorizationColor", False)
                Key.DeleteValue("ColorizationOpaqueBlend", False)
            End Using
        End Try
    End Sub

    <Fact>
    Sub WithCompositionOffLoadRaisesAeroEffectDisabledAndRestoresTheBackground()
        ' Composition is off before the form is built, so its load sees no glass.
        HyperAero.WindowsAeroEnabled = False
        Dim Image As New Bitmap(4, 4)
        Using Form As New TestForm With {.BackgroundImage = Image, .GradientEnabled = True, .BackColor = Color.Red}
            Dim Disabled = 0
            ' Counting the raises lets the test show the event fires exactly once while the form
            ' loads and shows.
            AddHandler Form.AeroEffectDisabled, Sub(s, e) Disabled += 1
            Form.ShowAndWait()
            Assert.Equal(1, Disabled)
            ' The background set before Show is kept as it was: the same image instance and the
            ' gradient still on. Only the back colour becomes SystemColors.Control instead of red.
            Assert.Same(Image, Form.BackgroundImage)
            Assert.True(Form.GradientEnabled)
            Assert.Equal(SystemColors.Control, Form.BackColor)
            Assert.False(Form.AeroEnabled)
            ' Even with composition off, AeroArea still holds at least one rectangle.
            Assert.True(Form.AeroArea.Length > 0)
        End Using
    End Sub
End Class
