' Holds a full set of fade, slide, gradient, sound, layout and Aero settings as plain fields, each
' seeded during construction from the current value of a HyperAero instance. The setters only
' store values, and several of them clamp numbers first, so nothing reaches the HyperAero until
' Update copies every setting across in one pass. A derived class therefore sets properties and
' then calls Update for them to take effect. Three small enums follow the class, one of them a
' bit-flag set.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
''' <summary>
''' MustInherit, so it is only ever used as a base; derived classes reach the protected settings and
''' the Update method.
''' </summary>
Public MustInherit Class UseHyperAero
    ''' <summary>
    ''' The HyperAero is created in the first field initializer. VB runs field initializers in
    ''' source order, so every later initializer that reads FrmHyperAero finds an instance; moving
    ''' this line below them would make those reads hit Nothing.
    ''' </summary>
    Private FrmHyperAerov As New HyperAero
    ''' <summary>
    ''' Overridable so a derived class can supply another HyperAero. Both the field initializers
    ''' below and Update go through this getter, so whatever it returns is where settings are read
    ''' from at construction and written to later.
    ''' </summary>
    Protected Overridable Property FrmHyperAero() As HyperAero
        Get
            Return FrmHyperAerov
        End Get
        Set(ByVal value As HyperAero)
            FrmHyperAerov = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the stream reference as given, with no null check; Update hands it to HyperAero
    ''' alongside CustomSoundLocation.
    ''' </summary>
    Private _CustomSound As System.IO.Stream
    ''' <summary>
    ''' A sound for playing on start.
    ''' </summary>
    <Category("Sound")> _
    <Description("A sound for playing on start.")> _
    Public Property CustomSound() As System.IO.Stream
        Get
            Return _CustomSound
        End Get
        Set(ByVal value As System.IO.Stream)
            _CustomSound = value
        End Set
    End Property

    Private _CustomSoundLocation As String
    ''' <summary>
    ''' Location of a sound for playing on start.
    ''' </summary>
    <Category("Sound")> _
    <DefaultValue("")> _
    <Description("Location of a sound for playing on start.")> _
    Public Property CustomSoundLocation() As String
        Get
            Return _CustomSoundLocation
        End Get
        Set(ByVal value As String)
            _CustomSoundLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Starts from HyperAero's current value. The DefaultValue(80) attribute below only guides the
    ''' designer's serialization and does not set this field.
    ''' </summary>
    Private SpeedOfFadev As Integer = FrmHyperAero.SpeedOfFade
    ''' <summary>
    ''' The Speed of Fade Animation.
    ''' </summary>
    ''' <value>The value.</value>
    ''' <remarks>0 to 99, smaller is faster.</remarks>
    <DesignOnly(False)> _
    <DefaultValue(80)> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The speed of fade.")> _
    <[ReadOnly](False)> _
    Public Property SpeedOfFade() As Integer
        Get
            Return SpeedOfFadev
        End Get
        Set(ByVal value As Integer)
            ' Only the upper end is clamped: 150 is stored as 99, while zero and negative values
            ' pass through unchanged.
            If value >= 100 Then
                value = 99
            End If
            SpeedOfFadev = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the complement 1000 minus the speed rather than the speed itself. Seeding it from
    ''' HyperAero's speed means the getter first returns exactly that speed, for example 1000 -
    ''' (1000 - 800) = 800.
    ''' </summary>
    Private TurnGradientInterval As Integer = 1000 - FrmHyperAero.SpeedOfTurnGradient
    ''' <summary>
    ''' The Speed of Turn Gradient(smaller is faster)
    ''' </summary>
    ''' <value>The value.</value>
    <DesignOnly(False)> _
    <DefaultValue(800)> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The speed of gradient turning.")> _
    <[ReadOnly](False)> _
    Public Property SpeedOfTurnGradient() As Integer
        Get
            ' Converts the stored interval back into a speed: an interval of 200 reads as 800.
            Return 1000 - TurnGradientInterval
        End Get
        Set(ByVal value As Integer)
            ' Inputs from 1 to 999 keep the interval between 1 and 999. 1200 becomes 999, giving
            ' interval 1; 0 becomes 1, giving interval 999. Negative inputs are not clamped: -5
            ' gives interval 1005 and reads back as -5.
            If value >= 1000 Then
                value = 999
            ElseIf value = 0 Then
                value = 1
            End If
            TurnGradientInterval = 1000 - value
        End Set
    End Property
    ''' <summary>
    ''' Seeded from HyperAero like the others; the attribute says the designer default is 4.
    ''' </summary>
    Private SpeedOfTurnGradient2v As Integer = FrmHyperAero.SpeedOfTurnGradient2
    <DesignOnly(False)> _
    <DefaultValue(4)> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The speed of gradient turning.")> _
    <[ReadOnly](False)> _
    Public Property SpeedOfTurnGradient2() As Integer
        Get
            Return SpeedOfTurnGradient2v
        End Get
        Set(ByVal value As Integer)
            ' Only the two exact values 0 and 360 are nudged up by one, to 1 and 361. Every other
            ' value is stored unchanged, including negatives and numbers above 360.
            If value = 0 Then
                value = 1
            ElseIf value = 360 Then
                value = 361
            End If
            SpeedOfTurnGradient2v = value
        End Set
    End Property
    ''' <summary>
    ''' A plain flag with no side effects here; it only reaches HyperAero through Update.
    ''' </summary>
    Private GradientEnabledv As Boolean = FrmHyperAero.GradientEnabled
    ''' <summary>
    ''' Is Fill Gradient?
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(False)> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("Is show gradient?")> _
    <[ReadOnly](False)> _
    Public Property GradientEnabled() As Boolean
        Get
            Return GradientEnabledv
        End Get
        Set(ByVal value As Boolean)
            GradientEnabledv = value
        End Set
    End Property
    ''' <summary>
    ''' LocationMode is an enum nested in HyperAero; the value is stored without validation.
    ''' </summary>
    Private _StartLocation As HyperAero.LocationMode = FrmHyperAero.StartLocation
    ''' <summary>
    ''' The mode of any Animation.
    ''' </summary>
    ''' <remarks>There is four type,Show or not show animation and left or right location.</remarks>
    <DesignOnly(False)> _
    <DefaultValue(GetType(HyperAero.LocationMode), "None")> _
    <Category("Layout")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The mode of start location.")> _
    <[ReadOnly](False)> _
    Public Property StartLocation() As HyperAero.LocationMode
        Get
            Return _StartLocation
        End Get
        Set(ByVal value As HyperAero.LocationMode)
            _StartLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Seeded from HyperAero; the DefaultValue of ShortSlideFade only affects designer
    ''' serialization.
    ''' </summary>
    Private StartAnimationModev As HyperAero.AnimationMode = FrmHyperAero.StartAnimationMode
    ''' <summary>
    ''' The mode of any Animation
    ''' </summary>
    ''' <remarks>There is four type,Show or not show animation and left or right location.</remarks>
    <DesignOnly(False)> _
    <DefaultValue(GetType(HyperAero.AnimationMode), "ShortSlideFade")> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The mode of start animation.")> _
    <[ReadOnly](False)> _
    Public Property StartAnimationMode() As HyperAero.AnimationMode
        Get
            Return StartAnimationModev
        End Get
        Set(ByVal value As HyperAero.AnimationMode)
            StartAnimationModev = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from the start mode, so start and end animations can differ; Update sends both to
    ''' HyperAero.
    ''' </summary>
    Private EndAnimationModev As HyperAero.AnimationMode = FrmHyperAero.EndAnimationMode
    ''' <summary>
    ''' The mode of any Animation
    ''' </summary>
    ''' <remarks>There is four type,Show or not show animation and left or right location.</remarks>
    <DesignOnly(False)> _
    <DefaultValue(GetType(HyperAero.AnimationMode), "Fade")> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The mode of end animation.")> _
    <[ReadOnly](False)> _
    Public Property EndAnimationMode() As HyperAero.AnimationMode
        Get
            Return EndAnimationModev
        End Get
        Set(ByVal value As HyperAero.AnimationMode)
            EndAnimationModev = value
        End Set
    End Property
    ''' <summary>
    ''' Seeded from HyperAero, which may hold a value below 1. The clamp below applies only to
    ''' values set through this property.
    ''' </summary>
    Private SpeedOfSlidev As Integer = FrmHyperAero.SpeedOfSlide
    ''' <summary>
    ''' The speed of Slide
    ''' </summary>
    ''' <value>The value.</value>
    ''' <remarks>smaller is fast</remarks>
    <DesignOnly(False)> _
    <DefaultValue(1)> _
     <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("The speed of slide.(smaller,faster)")> _
    <[ReadOnly](False)> _
    Public Property SpeedOfSlide() As Integer
        Get
            Return SpeedOfSlidev
        End Get
        Set(ByVal value As Integer)
            ' Zero and negative values become 1, so anything set here is at least 1.
            If value <= 0 Then
                value = 1
            End If
            SpeedOfSlidev = value
        End Set
    End Property
    ''' <summary>
    ''' A second slide speed kept in its own field and sent to HyperAero.SpeedOfSlide2 by Update.
    ''' </summary>
    Private SpeedOfSlide2v As Integer = FrmHyperAero.SpeedOfSlide2
    ''' <summary>
    ''' use this property if SpeedOfSlide's value is too small!
    ''' </summary>
    ''' <value>The value.</value>
    <DesignOnly(False)> _
    <DefaultValue(3)> _
     <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("You can change speed with this property very good.")> _
    <[ReadOnly](False)> _
    Public Property SpeedOfSlide2() As Integer
        Get
            Return SpeedOfSlide2v
        End Get
        Set(ByVal value As Integer)
            ' Same floor as SpeedOfSlide: 0 or -3 are stored as 1.
            If value <= 0 Then
                value = 1
            End If
            SpeedOfSlide2v = value
        End Set
    End Property
    ''' <summary>
    ''' The mode and the angle are kept in independent fields with no link between them here. Update
    ''' sends GradientAngel before GradientMode, so reordering those lines changes which of the two
    ''' HyperAero receives last.
    ''' </summary>
    Private gradientModev As Drawing2D.LinearGradientMode = FrmHyperAero.GradientMode
    ''' <summary>
    ''' set this or set gradientAngel to change value.
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(GetType(Drawing2D.LinearGradientMode), "Vertical")> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("set this or set gradient angel to change gradient angel.")> _
    <[ReadOnly](False)> _
    Public Property GradientMode() As Drawing2D.LinearGradientMode
        Get
            Return gradientModev
        End Get
        Set(ByVal value As Drawing2D.LinearGradientMode)
            gradientModev = value
        End Set
    End Property
    ''' <summary>
    ''' A flag that is forwarded to HyperAero.SetBlend; nothing in this class reads it.
    ''' </summary>
    Private setBlendv As Boolean = FrmHyperAero.SetBlend
    ''' <summary>
    ''' Is Set Blend For Gradient?
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(False)> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("Is set blend for gradient?")> _
    <[ReadOnly](False)> _
    Public Property SetBlend() As Boolean
        Get
            Return setBlendv
        End Get
        Set(ByVal value As Boolean)
            setBlendv = value
        End Set
    End Property
    ''' <summary>
    ''' Any Single is accepted; no wrap to 0 through 360 is applied.
    ''' </summary>
    Private GradientAngelv As Single = FrmHyperAero.GradientAngel
    ''' <summary>
    ''' set this or set gradient mode to change gradient angel.
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(GetType(Single), "90")> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("set this or set gradient mode to change gradient angel.")> _
    <[ReadOnly](False)> _
    Public Property GradientAngel() As Single
        Get
            Return GradientAngelv
        End Get
        Set(ByVal value As Single)
            GradientAngelv = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by Update, which sends it to HyperAero.TurnGradientEnable.
    ''' </summary>
    Private TurnGradientEnablev As Boolean = FrmHyperAero.TurnGradientEnable
    ''' <summary>
    ''' Is show close button in the left of form?
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(False)> _
    <Category("Animation")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("Is show close button in the left of form?")> _
    <[ReadOnly](False)> _
    Public Property TurnGradientEnable() As Boolean
        Get
            Return TurnGradientEnablev
        End Get
        Set(ByVal value As Boolean)
            TurnGradientEnablev = value
        End Set
    End Property
    ''' <summary>
    ''' Protected, so only derived classes can change it, yet Update still copies it to HyperAero.
    ''' </summary>
    Private _BeforeFadeOpacity As Double = FrmHyperAero.BeforeFadeOpacity
    ''' <summary>
    ''' Window's opacity before Fade Animation.
    ''' </summary>
    <DefaultValue(GetType(Double), "0")> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Category("Animation")> _
    <Description("Window's opacity before Fade Animation.")> _
    <[ReadOnly](False)> _
    Protected Property BeforeFadeOpacity() As Double
        Get
            Return _BeforeFadeOpacity
        End Get
        Set(ByVal value As Double)
            _BeforeFadeOpacity = value
        End Set
    End Property

    ''' <summary>
    ''' Protected like BeforeFadeOpacity; the value is stored without a range check.
    ''' </summary>
    Private _RealOpacity As Double = FrmHyperAero.RealOpacity
    ''' <summary>
    ''' Window's opacity after Animation finish.
    ''' </summary>
    <DefaultValue(GetType(Double), "1")> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Category("Animation")> _
    <Description("Window's opacity after Animation finish.")> _
    <[ReadOnly](False)> _
    Protected Property RealOpacity() As Double
        Get
            Return _RealOpacity
        End Get
        Set(ByVal value As Double)
            _RealOpacity = value
        End Set
    End Property
    ''' <summary>
    ''' The 0 to 1 range in the summary is not enforced: 1.5 is stored and sent as is.
    ''' </summary>
    Private blendv As Single = FrmHyperAero.BlendValue
    ''' <summary>
    ''' Set the focus number.Enter between 0 and 1.
    ''' </summary>
    <DefaultValue(GetType(Single), "0.5")> _
    <DesignOnly(False)> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <Browsable(True)> _
    <Description("Set the focus number.Enter between 0 and 1.")> _
    <[ReadOnly](False)> _
    Public Property BlendValue() As Single
        Get
            Return blendv
        End Get
        Set(ByVal value As Single)
            blendv = value
        End Set
    End Property
    ''' <summary>
    ''' SoundMode is a HyperAero enum; it is forwarded to HyperAero with CustomSound and
    ''' CustomSoundLocation.
    ''' </summary>
    Private _StartSoundMode As HyperAero.SoundMode = FrmHyperAero.StartSoundMode
    ''' <summary>
    ''' mode of a sound that played on start.
    ''' </summary>
    <Description("Mode of a sound that played on start.")> _
    <Category("Sound")> _
    <DefaultValue(GetType(HyperAero.SoundMode), "None")> _
    Public Property StartSoundMode() As HyperAero.SoundMode
        Get
            Return _StartSoundMode
        End Get
        Set(ByVal value As HyperAero.SoundMode)
            _StartSoundMode = value
        End Set
    End Property

    ''' <summary>
    ''' A Double step that is stored without a sign or range check.
    ''' </summary>
    Private _SpeedOfFade2 As Double = FrmHyperAero.SpeedOfFade2
    ''' <summary>
    ''' Value to add to Opacity (Speed Of Fade 2)
    ''' </summary>
    <DefaultValue(GetType(Double), "0.04")> _
    <Category("Animation")> _
    <Description("Value to add to Opacity (Speed Of Fade 2)")> _
    Public Property SpeedOfFade2() As Double
        Get
            Return _SpeedOfFade2
        End Get
        Set(ByVal value As Double)
            _SpeedOfFade2 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored and forwarded unchanged, like SpeedOfFade2.
    ''' </summary>
    Private _SpeedOfEndFade As Double = FrmHyperAero.SpeedOfEndFade
    ''' <summary>
    ''' Value to remove from Opacity (Speed Of End Fade)
    ''' </summary>
    <Category("Animation")> _
    <DefaultValue(GetType(Double), "0.2")> _
    <Description("Value to remove from Opacity (Speed Of End Fade)")> _
    Public Property SpeedOfEndFade() As Double
        Get
            Return _SpeedOfEndFade
        End Get
        Set(ByVal value As Double)
            _SpeedOfEndFade = value
        End Set
    End Property

    ''' <summary>
    ''' Protected; the DefaultValue(200) attribute does not set the field, which starts at
    ''' HyperAero's own value.
    ''' </summary>
    Private _RealTop As Integer = FrmHyperAero.RealTop
    ''' <summary>
    ''' The Top of windows when Animation is finish.
    ''' </summary>
    <Category("Layout")> _
    <DefaultValue(200)> _
    <Description("The Top of windows when Animation is finish.")> _
    Protected Property RealTop() As Integer
        Get
            Return _RealTop
        End Get
        Set(ByVal value As Integer)
            _RealTop = value
        End Set
    End Property

    ''' <summary>
    ''' Protected; holds a Boolean that Update sends to HyperAero.CloseBox.
    ''' </summary>
    Private _CloseBox As Boolean = FrmHyperAero.CloseBox
    ''' <summary>
    ''' The tooltip's text.
    ''' </summary>
    <Browsable(True)> _
    <DesignOnly(False)> _
    <DefaultValue(True)> _
    <Category("Window Style")> _
    <Description("The tooltip's text.")> _
    <[ReadOnly](False)> _
    Protected Property CloseBox() As Boolean
        Get
            Return _CloseBox
        End Get
        Set(ByVal value As Boolean)
            _CloseBox = value
        End Set
    End Property
    ''' <summary>
    ''' The icon reference is stored and passed on unchanged.
    ''' </summary>
    Private RealIconv As System.Drawing.Icon = FrmHyperAero.RealIcon
    ''' <summary>
    ''' The Icon of the Form.
    ''' </summary>
    <DesignOnly(False)> _
    <Category("Window Style")> _
    <Browsable(True)> _
    <Description("The Icon of the Form.")> _
    <[ReadOnly](False)> _
    Protected Property RealIcon() As System.Drawing.Icon
        Get
            Return RealIconv
        End Get
        Set(ByVal value As System.Drawing.Icon)
            RealIconv = value
        End Set
    End Property

    ''' <summary>
    ''' Protected and seeded from HyperAero; Update sends it to HyperAero.StartupActive.
    ''' </summary>
    Private _StartupActive As Boolean = FrmHyperAero.StartupActive
    <DefaultValue(True)> _
    <DesignOnly(False)> _
    <Category("Appearance")> _
    <Browsable(True)> _
    <Description("Indicating whether Active window when window's vivible equal True.")> _
    <[ReadOnly](False)> _
    Protected Property StartupActive() As Boolean
        Get
            Return _StartupActive
        End Get
        Set(ByVal value As Boolean)
            _StartupActive = value
        End Set
    End Property
    ''' <summary>
    ''' Seeded from HyperAero's current blend. The Editor attribute tells the property grid to edit
    ''' it with BlendTypeEditor.
    ''' </summary>
    Private BackgroundGradientv As GradientBlend = FrmHyperAero.BackgroundGradient
    ''' <summary>
    ''' Blends used to fill form.
    ''' </summary>
    <Editor(GetType(BlendTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("Appearance")> _
    <Description("The ColorBlend used to fill the form")> _
    Public Property BackgroundGradient() As GradientBlend
        Get
            Return BackgroundGradientv
        End Get
        Set(ByVal value As GradientBlend)
            BackgroundGradientv = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike every other field, this starts as True instead of copying HyperAero's value, so
    ''' Update sets HyperAero.AeroEnabled to True unless a caller changes it first.
    ''' </summary>
    Private _AeroEnabled As Boolean = True
    ''' <summary>
    ''' Is Aero Glass Enabled?
    ''' </summary>
    <DefaultValue(True)> _
    <Category("Aero")> _
    <Description("Is Aero Glass Enabled?")> _
    Public Property AeroEnabled() As Boolean
        Get
            Return _AeroEnabled
        End Get
        Set(ByVal value As Boolean)
            _AeroEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Seeded from HyperAero and forwarded by Update just before AeroBackgroundEnabled.
    ''' </summary>
    Private _AutoAeroChange As Boolean = FrmHyperAero.AutoAeroChange
    ''' <summary>
    ''' Is Automatical change AeroBackgound to True when Aero is Enable?
    ''' </summary>
    <Category("Aero")> _
    <DefaultValue(True)> _
    <Description("Is Automatical change AeroBackgound to True when Aero is Enable?")> _
    Public Property AutoAeroChange() As Boolean
        Get
            Return _AutoAeroChange
        End Get
        Set(ByVal value As Boolean)
            _AutoAeroChange = value
        End Set
    End Property

    ''' <summary>
    ''' Has the same summary text as AutoAeroChange but is a separate field, sent to
    ''' HyperAero.AeroBackgroundEnabled.
    ''' </summary>
    Private _AeroBackgroundEnabled As Boolean = FrmHyperAero.AeroBackgroundEnabled
    ''' <summary>
    ''' Is Automatical change AeroBackgound to True when Aero is Enable?
    ''' </summary>
    <Category("Aero")> _
    <DefaultValue(True)> _
    <Description("Is Automatical change AeroBackgound to True when Aero is Enable?")> _
    Public Property AeroBackgroundEnabled() As Boolean
        Get
            Return _AeroBackgroundEnabled
        End Get
        Set(ByVal value As Boolean)
            _AeroBackgroundEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Stored without a range check and sent to HyperAero.GlowValue.
    ''' </summary>
    Private _GlowValue As Integer = FrmHyperAero.GlowValue
    ''' <summary>
    ''' Sets Labels Glow Value.
    ''' </summary>
    <DefaultValue(9)> _
    <Category("Aero")> _
    <Description("Sets Labels Glow Value.")> _
    Public Property GlowValue() As Integer
        Get
            Return _GlowValue
        End Get
        Set(ByVal value As Integer)
            _GlowValue = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded as HyperAero.AutoShowLabels; nothing in this class acts on it.
    ''' </summary>
    Private _AutoShowLabels As Boolean = FrmHyperAero.AutoShowLabels
    ''' <summary>
    ''' Is Automatical call ShowLabel for Labels?
    ''' It can be slow in big forms.
    ''' </summary>
    <Category("Aero")> _
    <DefaultValue(True)> _
    <Description("Is Automatical call ShowLabel for Labels?" & vbCrLf & "It can be slow in big forms.")> _
    Public Property AutoShowLabels() As Boolean
        Get
            Return _AutoShowLabels
        End Get
        Set(ByVal value As Boolean)
            _AutoShowLabels = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a Boolean, although HyperAero takes the WinForms RightToLeft enum. The initializer
    ''' reads HyperAero.RightToLeft into this Boolean, and Update converts it back.
    ''' </summary>
    Private RightToLeftv As Boolean = FrmHyperAero.RightToLeft
    ''' <summary>
    ''' Is show text right to left?
    ''' </summary>
    <DesignOnly(False)> _
    <DefaultValue(False)> _
    <Category("Appearance")> _
    <Browsable(True)> _
    <Description("Is show text right to left?")> _
    <Bindable(False)> _
    <[ReadOnly](False)> _
    Public Property RightToLeft() As Boolean
        Get
            Return RightToLeftv
        End Get
        Set(ByVal value As Boolean)
            RightToLeftv = value
        End Set
    End Property
    ''' <summary>
    ''' CType to Bitmap leaves Nothing as Nothing. An image of any other Image type throws
    ''' InvalidCastException here, during construction.
    ''' </summary>
    Private BackgroundImagev As Drawing.Bitmap = CType(FrmHyperAero.BackgroundImage, Drawing.Bitmap)
    ''' <summary>
    ''' An image for background of the window.
    ''' </summary>
    <Category("Appearance")> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Description("An image for background of the window.")> _
    Public Property BackgroundImage() As Bitmap
        Get
            Return BackgroundImagev
        End Get
        Set(ByVal value As Bitmap)
            BackgroundImagev = value
        End Set
    End Property
    ''' <summary>
    ''' The value "control" in DefaultValue is parsed by the designer's color converter and does not
    ''' set the field.
    ''' </summary>
    Private backColorv As Drawing.Color = FrmHyperAero.BackColor
    ''' <summary>
    ''' Set the backgroundimage to nothing and set backColor to have solid background.
    ''' </summary>
    <Browsable(True)> _
    <Category("Appearance")> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <DefaultValue(GetType(Drawing.Color), "control")> _
    <Description("Set the backgroundimage to nothing and set backColor to have solid background.")> _
    <[ReadOnly](False)> _
    Public Property BackColor() As Drawing.Color
        Get
            Return backColorv
        End Get
        Set(ByVal value As Drawing.Color)
            backColorv = value
        End Set
    End Property
    ''' <summary>
    ''' Seeded from HyperAero.ForeColor; the white default only affects designer serialization.
    ''' </summary>
    Private foreColorv As Drawing.Color = FrmHyperAero.ForeColor
    ''' <summary>
    ''' The color of the text.
    ''' </summary>
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Browsable(True)> _
    <DefaultValue(GetType(Drawing.Color), "white")> _
    <Category("Appearance")> _
    <Description("The color of the text.")> _
    <[ReadOnly](False)> _
    Public Property ForeColor() As Drawing.Color
        Get
            Return foreColorv
        End Get
        Set(ByVal value As Drawing.Color)
            foreColorv = value
        End Set
    End Property
    ''' <summary>
    ''' Copies every setting onto FrmHyperAero in one pass. It reads through the properties, so
    ''' SpeedOfTurnGradient is sent as a speed rather than as the stored interval. Nothing is read
    ''' back, so values changed on HyperAero directly after construction are overwritten.
    ''' Overridable, so a derived class can push extra settings, calling MyBase.Update to keep these
    ''' ones.
    ''' </summary>
    Protected Overridable Sub Update()
        FrmHyperAero.RealTop = RealTop
        FrmHyperAero.RealOpacity = RealOpacity
        FrmHyperAero.RealIcon = RealIcon
        FrmHyperAero.BeforeFadeOpacity = BeforeFadeOpacity
        FrmHyperAero.BlendValue = BlendValue
        FrmHyperAero.SetBlend = SetBlend
        FrmHyperAero.SpeedOfEndFade = SpeedOfEndFade
        FrmHyperAero.SpeedOfFade = SpeedOfFade
        FrmHyperAero.SpeedOfFade2 = SpeedOfFade2
        FrmHyperAero.SpeedOfSlide = SpeedOfSlide
        FrmHyperAero.SpeedOfSlide2 = SpeedOfSlide2
        ' The getter returns 1000 minus the stored interval, so HyperAero receives the speed, for
        ' example 800, and not 200.
        FrmHyperAero.SpeedOfTurnGradient = SpeedOfTurnGradient
        FrmHyperAero.SpeedOfTurnGradient2 = SpeedOfTurnGradient2
        FrmHyperAero.StartLocation = StartLocation
        FrmHyperAero.StartSoundMode = StartSoundMode
        FrmHyperAero.StartupActive = StartupActive
        FrmHyperAero.GradientEnabled = GradientEnabled
        FrmHyperAero.GradientAngel = GradientAngel
        FrmHyperAero.BackgroundGradient = BackgroundGradient
        FrmHyperAero.GradientMode = GradientMode
        FrmHyperAero.TurnGradientEnable = TurnGradientEnable
        FrmHyperAero.CloseBox = CloseBox
        FrmHyperAero.CustomSound = CustomSound
        FrmHyperAero.CustomSoundLocation = CustomSoundLocation
        FrmHyperAero.StartAnimationMode = StartAnimationMode
        FrmHyperAero.EndAnimationMode = EndAnimationMode
        ' True maps to RightToLeft.Yes and False to No; Inherit is never sent from here.
        FrmHyperAero.RightToLeft = If(RightToLeft, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        FrmHyperAero.BackgroundImage = BackgroundImage
        FrmHyperAero.BackColor = BackColor
        FrmHyperAero.ForeColor = ForeColor
        FrmHyperAero.AutoAeroChange = AutoAeroChange
        FrmHyperAero.AeroBackgroundEnabled = AeroBackgroundEnabled
        FrmHyperAero.AutoShowLabels = AutoShowLabels
        FrmHyperAero.GlowValue = GlowValue
        ' AeroEnabled is assigned last, after AutoAeroChange and AeroBackgroundEnabled; keep it
        ' last if HyperAero's setter depends on those values.
        FrmHyperAero.AeroEnabled = AeroEnabled
    End Sub
End Class
''' <summary>
''' The Flags attribute marks these as combinable bits: Enable Or BlurRegion gives 3, and each
''' member uses a distinct bit, so any mix can be tested with And.
''' </summary>
<Flags()> _
Public Enum BlurBehindFlags
    Enable = &H1
    BlurRegion = &H2
    TransitionOnMaximized = &H4
End Enum

''' <summary>
''' Explicit values 0 and 1; a freshly declared variable of this type holds Linear.
''' </summary>
Public Enum GradientType
    Linear = 0
    Radial = 1
End Enum
''' <summary>
''' AutoSet is 0, so it is the value a new, unassigned variable of this enum holds.
''' </summary>
Public Enum CaptionBarStates
    AutoSet = 0
    Active = 1
End Enum
