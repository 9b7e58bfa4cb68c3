''' <summary>
''' UseHyperAero as a program subclasses it: its settings, their clamps and Update.
''' </summary>
Public Class UseHyperAeroTests
    Implements IDisposable

    ''' <summary>
    ''' Wraps the window, Update and the window-style settings in public members so the tests can
    ''' reach them.
    ''' </summary>
    Private Class Settings
        Inherits UseHyperAero

        Public ReadOnly Property Window As HyperAero
            Get
                Return FrmHyperAero
            End Get
        End Property
        Public Sub Push()
            Update()
        End Sub
        Public Sub SetWindowStyle(ByVal Icon As Icon)
            RealTop = 123
            RealOpacity = 0.8
            BeforeFadeOpacity = 0.1
            StartupActive = False
            CloseBox = False
            RealIcon = Icon
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WindowsAeroEnabled is shared, and the first test pushes AeroEnabled True, so it is reset
        ' after every test.
        HyperAero.WindowsAeroEnabled = False
    End Sub

    <Fact>
    Sub UpdatePushesEverySettingOntoTheWindow()
        Dim Blend As New GradientBlend(New Color() {Color.Red, Color.Blue}, New Single() {0, 1})
        Dim Image As New Bitmap(4, 4)
        Dim s As New Settings With {
            .SpeedOfFade = 30, .SpeedOfTurnGradient = 300, .SpeedOfTurnGradient2 = 7, .GradientEnabled = True,
            .StartLocation = HyperAero.LocationMode.Right, .StartAnimationMode = HyperAero.AnimationMode.Slide,
            .EndAnimationMode = HyperAero.AnimationMode.Slide, .SpeedOfSlide = 5, .SpeedOfSlide2 = 9,
            .GradientMode = Drawing2D.LinearGradientMode.Horizontal, .SetBlend = True, .GradientAngel = 33,
            .TurnGradientEnable = True, .BlendValue = 0.7F, .StartSoundMode = HyperAero.SoundMode.ErrorSound,
            .SpeedOfFade2 = 0.1, .SpeedOfEndFade = 0.3, .BackgroundGradient = Blend, .AeroEnabled = False,
            .AutoAeroChange = False, .AeroBackgroundEnabled = False, .GlowValue = 4, .AutoShowLabels = False,
            .RightToLeft = True, .BackgroundImage = Image, .BackColor = Color.Olive, .ForeColor = Color.Navy,
            .CustomSoundLocation = "sound.wav", .CustomSound = New IO.MemoryStream}
        Dim Icon As New Icon(SystemIcons.Application, 16, 16)
        s.SetWindowStyle(Icon)
        ' Push runs Update, which copies the settings onto the window returned by FrmHyperAero.
        s.Push()
        Dim w = s.Window
        ' The array infers Double, so the integer 123 is compared as 123.0.
        Assert.Equal({123.0, 0.8, 0.1}, {w.RealTop, w.RealOpacity, w.BeforeFadeOpacity})
        ' Or evaluates both sides, so both properties must be False.
        Assert.False(w.StartupActive Or w.CloseBox)
        ' Assert.Same checks that the window holds the same Icon instance, not an equal one.
        Assert.Same(Icon, w.RealIcon)
        Assert.Same(s.CustomSound, w.CustomSound)
        Assert.Equal({30, 300, 7, 5, 9, 4}, {w.SpeedOfFade, w.SpeedOfTurnGradient, w.SpeedOfTurnGradient2, w.SpeedOfSlide, w.SpeedOfSlide2, w.GlowValue})
        Assert.Equal(HyperAero.LocationMode.Right, w.StartLocation)
        Assert.Equal({HyperAero.AnimationMode.Slide, HyperAero.AnimationMode.Slide}, {w.StartAnimationMode, w.EndAnimationMode})
        Assert.Equal(33.0F, w.GradientAngel)
        Assert.Equal(Drawing2D.LinearGradientMode.Horizontal, w.GradientMode)
        ' This array covers the Boolean settings: the first three set True and the last three set
        ' False.
        Assert.Equal({True, True, True, False, False, False}, {w.GradientEnabled, w.SetBlend, w.TurnGradientEnable, w.AutoAeroChange, w.AeroBackgroundEnabled, w.AutoShowLabels})
        Assert.Equal(0.7F, w.BlendValue)
        Assert.Equal(HyperAero.SoundMode.ErrorSound, w.StartSoundMode)
        Assert.Equal({0.1, 0.3}, {w.SpeedOfFade2, w.SpeedOfEndFade})
        Assert.Same(Blend, w.BackgroundGradient)
        Assert.Same(Image, w.BackgroundImage)
        Assert.Equal({Color.Olive, Color.Navy}, {w.BackColor, w.ForeColor})
        Assert.Equal("sound.wav", w.CustomSoundLocation)
        ' The Boolean RightToLeft True arrives on the window as RightToLeft.Yes.
        Assert.Equal(RightToLeft.Yes, w.RightToLeft)
        ' AeroEnabled False on the settings sets the shared WindowsAeroEnabled to False.
        Assert.False(HyperAero.WindowsAeroEnabled)

        ' A second Push must carry changed values over as well, in both directions.
        s.RightToLeft = False
        s.AeroEnabled = True
        s.Push()
        Assert.Equal(RightToLeft.No, w.RightToLeft)
        Assert.True(HyperAero.WindowsAeroEnabled)
    End Sub

    <Fact>
    Sub SettingsTakeTheWindowsValuesAndUpdateKeepsThem()
        Dim s As New Settings
        Dim w = s.Window
        ' A new Settings starts from the window's values, so pushing it unchanged must leave them
        ' as they were. CInt makes every element an Integer.
        Dim Before = {w.SpeedOfFade, w.SpeedOfTurnGradient, w.SpeedOfSlide2, CInt(w.RightToLeft)}
        s.Push()
        Assert.Equal(Before, {w.SpeedOfFade, w.SpeedOfTurnGradient, w.SpeedOfSlide2, CInt(w.RightToLeft)})
    End Sub

    <Fact>
    Sub TheSettersClamp()
        Dim s As New Settings With {.SpeedOfFade = 150, .SpeedOfTurnGradient = 1500, .SpeedOfTurnGradient2 = 360, .SpeedOfSlide = 0, .SpeedOfSlide2 = -3}
        ' Worked clamps: 150 becomes 99, 1500 becomes 999, 360 is raised to 361, and 0 and -3 both
        ' become 1.
        Assert.Equal({99, 999, 361, 1, 1}, {s.SpeedOfFade, s.SpeedOfTurnGradient, s.SpeedOfTurnGradient2, s.SpeedOfSlide, s.SpeedOfSlide2})
        s.SpeedOfTurnGradient = 0
        s.SpeedOfTurnGradient2 = 0
        s.SpeedOfFade = -4
        ' Zero becomes 1 for both turn speeds, but SpeedOfFade keeps -4, so it is capped only at
        ' the top.
        Assert.Equal({1, 1, -4}, {s.SpeedOfTurnGradient, s.SpeedOfTurnGradient2, s.SpeedOfFade})
    End Sub
End Class
