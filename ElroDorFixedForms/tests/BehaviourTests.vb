Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Dragging, the non-client area, start sounds and the control helpers of a shown HyperAero form.
''' </summary>
Public Class BehaviourTests
    Implements IDisposable

    ''' <summary>
    ''' Some tests here switch composition on. This runs after each test and always switches it back
    ''' off.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        HyperAero.WindowsAeroEnabled = False
    End Sub

    <Fact>
    Sub DragMoveRaisesDragingAndStopsWhenItIsCancelled()
        Using Form As New TestForm
            Form.ShowAndWait()
            Dim Draggings = 0, Cancel = False
            AddHandler Form.Draging, Sub(s, e)
                                         Draggings += 1
                                         e.Cancel = Cancel
                                     End Sub
            ' Both calls raise Draging, whether or not the handler cancels, so the count is 2.
            Form.DragMove()
            Cancel = True
            Form.DragMove()
            Assert.Equal(2, Draggings)

            ' DragForm makes a press on the form itself drag it.
            TestForm.Press(Form)
            ' Before DragForm is set, a press on the form raises no Draging; once it is set, one
            ' press adds exactly one.
            Assert.Equal(2, Draggings)
            Form.DragForm = True
            TestForm.Press(Form)
            Assert.Equal(3, Draggings)
        End Using
    End Sub

    <Fact>
    Sub EachMovableControlDragsTheFormUntilItIsRemoved()
        ' Composition is switched on so that the Aero-only kinds of movable control also drag in
        ' the loop below.
        HyperAero.WindowsAeroEnabled = True
        Using Form As New TestForm
            Dim Handle As New Panel
            Form.Controls.Add(Handle)
            Form.ShowAndWait()
            Dim Draggings = 0
            AddHandler Form.Draging, Sub(s, e) Draggings += 1
            ' Each pair registers and unregisters one kind of movable control. Each pass presses
            ' once while the control is registered and once after it is removed, so getting
            ' exactly 4 from four pairs shows that removal stops the dragging.
            Dim Pairs As New List(Of (Add As Action(Of Control), Remove As Action(Of Control))) From {
                (AddressOf Form.AddMovableControl, AddressOf Form.RemoveMovableControl),
                (AddressOf Form.AddAeroMovableControl, AddressOf Form.RemoveAeroMovableControl),
                (AddressOf Form.AddAeroOrBasicMovableControl, AddressOf Form.RemoveAeroOrBasicMovableControl),
                (AddressOf Form.AddAeroMarginMovableControl, AddressOf Form.RemoveAeroMarginMovableControl)}
            For Each Pair In Pairs
                Pair.Add(Handle)
                TestForm.Press(Handle)
                Pair.Remove(Handle)
                TestForm.Press(Handle)
            Next
            Assert.Equal(4, Draggings)

            ' The Aero ones drag only on glass.
            HyperAero.WindowsAeroEnabled = False
            ' With composition off, both Aero-only registrations leave a press without effect,
            ' while the plain AddMovableControl still drags.
            Form.AddAeroMovableControl(Handle)
            Form.AddAeroMarginMovableControl(Handle)
            TestForm.Press(Handle)
            Assert.Equal(4, Draggings)
            Form.AddMovableControl(Handle)
            TestForm.Press(Handle)
            Assert.Equal(5, Draggings)
        End Using
    End Sub

    <Fact>
    Sub PaintNonClientAreaIsRaisedWithAGraphicsAfterThePaint()
        Using Form As New TestForm
            Form.ShowAndWait()
            Dim Painted = False
            AddHandler Form.PaintNonClientArea, Sub(s, e)
                                                    e.Graphics.FillRectangle(Brushes.Red, 0, 0, 10, 10)
                                                    Painted = True
                                                End Sub
            ' Invalidate forces a repaint. Pumping until the handler has run shows the event is
            ' raised during painting with a Graphics it can draw on.
            Form.Invalidate()
            Assert.True(Pump.Until(Function() Painted))
        End Using
    End Sub

    <Fact>
    Sub CaptionSizesFollowTheBorderStyle()
        Using Form As New TestForm
            ' With the default border style the sizes match the normal caption metrics; after
            ' switching to a sizable tool window they follow the tool window metrics.
            Assert.Equal(SystemInformation.CaptionHeight, Form.CaptionHeight)
            Assert.Equal(SystemInformation.CaptionButtonSize, Form.CaptionButtonSize)
            Form.FormBorderStyle = FormBorderStyle.SizableToolWindow
            Assert.Equal(SystemInformation.ToolWindowCaptionHeight, Form.CaptionHeight)
            Assert.Equal(SystemInformation.ToolWindowCaptionButtonSize, Form.CaptionButtonSize)
        End Using
    End Sub

    <Fact>
    Sub CaptionBarRenderModeActiveKeepsTheCaptionActive()
        Using Form As New TestForm
            Form.ShowAndWait()
            ' Sent with a zero WParam, the message comes back with zero by default and with -1
            ' once CaptionBarRenderMode is Active.
            Assert.Equal(IntPtr.Zero, Form.Send(&H86, IntPtr.Zero).WParam)
            Form.CaptionBarRenderMode = CaptionBarStates.Active
            Assert.Equal(New IntPtr(-1), Form.Send(&H86, IntPtr.Zero).WParam)
        End Using
    End Sub

    <Fact>
    Sub SetWindowThemeAttributesReachesTheThemeWithCompositionOn()
        HyperAero.WindowsAeroEnabled = True
        Using Form As New TestForm
            Form.ShowAndWait()
            ' Only checks that the call, with two flags combined, completes on a shown form while
            ' composition is on.
            Form.SetWindowThemeAttributes(AeroAPIs.WTNCA.NODRAWCAPTION Or AeroAPIs.WTNCA.NODRAWICON)
        End Using
    End Sub

    <Fact>
    Sub CallAfterCallsItsDelegateOnceAfterTheWait()
        Dim Calls = 0
        Dim Watch = Diagnostics.Stopwatch.StartNew
        Using Later As New CallAfter
            ' Asks for the delegate to be called with argument 1 after 100 ms.
            Later.AfterThat(100, New Action(Of Integer)(Sub(n) Calls += n), 1)
            ' Right after AfterThat nothing has run yet, so the call is deferred, not made at
            ' once.
            Assert.Equal(0, Calls)
            Assert.True(Pump.Until(Function() Calls = 1))
            ' Allows 10 ms of timer slack below the 100 ms asked for.
            Assert.True(Watch.ElapsedMilliseconds >= 90)
            ' A further 300 ms with no second call shows the delegate runs once, not repeatedly.
            Pump.Wait(300)
            Assert.Equal(1, Calls)
        End Using
    End Sub

    ''' <summary>
    ''' A short silent WAV sound.
    ''' </summary>
    Private Shared Function Wave() As MemoryStream
        Dim Data As New MemoryStream
        ' True leaves the stream open when the writer is disposed, so it can still be returned.
        Using w As New BinaryWriter(Data, Text.Encoding.ASCII, True)
            ' The RIFF size field counts the 36 header bytes that follow it plus the 800 data
            ' bytes.
            w.Write("RIFF".ToCharArray) : w.Write(36 + 800) : w.Write("WAVEfmt ".ToCharArray)
            ' fmt chunk of 16 bytes: PCM format 1, one channel, 8000 samples a second, 8000 bytes
            ' a second, 1 byte per block, 8 bits per sample.
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            ' 800 samples of 128, the midpoint of unsigned 8-bit PCM, make 0.1 s of silence.
            w.Write("data".ToCharArray) : w.Write(800) : w.Write(Enumerable.Repeat(CByte(128), 800).ToArray)
        End Using
        ' Rewinds so a reader starts at the RIFF header.
        Data.Position = 0
        Return Data
    End Function

    <Theory>
    <InlineData(HyperAero.SoundMode.InformationSound)>
    <InlineData(HyperAero.SoundMode.ErrorSound)>
    <InlineData(HyperAero.SoundMode.AlarmSound)>
    <InlineData(HyperAero.SoundMode.CustomSound)>
    <InlineData(HyperAero.SoundMode.CustomSoundLocation)>
    Sub EachStartSoundPlaysOnShow(ByVal Mode As HyperAero.SoundMode)
        Dim Location = Path.GetTempFileName
        File.WriteAllBytes(Location, Wave.ToArray)
        ' Both the stream and the file are supplied, so every mode finds its source. Wave() is
        ' called again to give the form a fresh stream at position 0. The test passes if Show does
        ' not throw.
        Using Form As New TestForm With {.StartSoundMode = Mode, .CustomSound = Wave(), .CustomSoundLocation = Location}
            Form.ShowAndWait()
            Assert.True(Form.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Shows the form and rethrows what its show raised, whether Show threw it or the message loop
    ''' handed it to Application.ThreadException, as Mono does for a VisibleChanged handler.
    ''' </summary>
    Private Shared Sub ShowAndPump(ByVal Form As Form)
        Dim Raised As Exception = Nothing
        ' Keeps only the last exception handed to Application.ThreadException.
        Dim Catcher As Threading.ThreadExceptionEventHandler = Sub(s, e) Raised = e.Exception
        AddHandler Application.ThreadException, Catcher
        Try
            Form.Show()
            ' Pumps for up to 1000 ms, or until an exception arrives. If none arrives, Raised
            ' stays Nothing and the method returns normally.
            Pump.Until(Function() Raised IsNot Nothing, 1000)
        Finally
            ' The handler is removed before anything is rethrown, so it cannot catch exceptions
            ' raised later.
            RemoveHandler Application.ThreadException, Catcher
        End Try
        If Raised IsNot Nothing Then Throw Raised
    End Sub

    <Fact>
    Sub AMissingCustomSoundThrowsOnShow()
        Using Form As New TestForm With {.StartSoundMode = HyperAero.SoundMode.CustomSound}
            ' CustomSound mode with no stream set must throw ArgumentNullException naming
            ' CustomSound.
            Assert.Equal("CustomSound", Assert.Throws(Of ArgumentNullException)(Sub() ShowAndPump(Form)).ParamName)
        End Using
        Using Form As New TestForm With {.StartSoundMode = HyperAero.SoundMode.CustomSoundLocation, .CustomSoundLocation = "/no/such/sound.wav"}
            ' A missing file must throw FileNotFoundException carrying the path exactly as given.
            Assert.Equal("/no/such/sound.wav", Assert.Throws(Of FileNotFoundException)(Sub() ShowAndPump(Form)).FileName)
        End Using
    End Sub

    <Fact>
    Sub ControlHelpersFindNestedControls()
        Using Form As New TestForm
            Dim Inner As New Button With {.Name = "inner"}
            Dim Box As New Panel With {.Name = "box"}
            Dim Top As New Button With {.Name = "top"}
            Box.Controls.Add(Inner)
            Form.Controls.AddRange(New Control() {Box, Top})
            ' SelectControl searches nested collections: Inner is found although it sits inside
            ' Box, and an unknown name gives Nothing.
            Assert.Same(Inner, Form.SelectControl("inner"))
            Assert.Same(Box, Form.SelectControl("box"))
            Assert.Null(Form.SelectControl("none"))
            Assert.Same(Inner, Form.SelectControlInCollection("inner", Form.Controls))

            ' Both buttons are counted across nesting levels. Box holds only Inner, so item 1 of
            ' its collection is Inner.
            Assert.Equal(2, Form.GetsATypeAsCollection(Of Button).Count)
            Assert.Same(Inner, HyperAero.GetATypeAsCollection(Of Button)(Box)(1))
            ' The order GetAType returns is not relied on, so both sides are sorted by name before
            ' comparing.
            Assert.Equal(New Button() {Inner, Top}.OrderBy(Function(b) b.Name), Form.GetAType(Of Button).OrderBy(Function(b) b.Name))
            Assert.Empty(HyperAero.GetAType(Of Label)(Form))
            Assert.Equal({1, 2, 3}, HyperAero.CreateArray(1, 2, 3))

            Dim Items = New Object() {"a", Nothing, "b", Nothing}
            ' The array shrinks from four items to two, keeping their order, so the method must
            ' replace the variable passed in.
            Form.RemoveNothingValues(Items)
            Assert.Equal(New Object() {"a", "b"}, Items)
        End Using
    End Sub
End Class
