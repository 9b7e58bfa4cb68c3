Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ElroDor.Tools.Common
Imports ElroDor.Tools.Common.CommonTools

Public Class HyperAero
#Region " Gradients and BG "
    Private BackgroundGradientv As New GradientBlend(New Color() {Color.AliceBlue, Color.RoyalBlue, Color.Navy}, _
                                                     New Single() {0.0F, 0.5F, 1.0F})
    ''' <summary>
    ''' The ColorBlend used to fill the form
    ''' </summary>
    ''' <value>The ColorBlend used to fill the form</value>
    ''' <returns>Returns the ColorBlend that you set</returns>
    ''' <remarks></remarks>
    <Category("Appearance"), Description("The ColorBlend used to fill the form"), _
    Editor(GetType(BlendTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackgroundGradient() As GradientBlend
        Get
            Return BackgroundGradientv
        End Get
        Set(ByVal value As GradientBlend)
            BackgroundGradientv = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Runs before every glass change. It clears the background image and paints black, which DWM
    ''' shows as glass inside the extended frame.
    ''' </summary>
    Public Sub ReadyForAero()
        If AeroEnabled = False Then Return
        If AutoOffGradientOnAero = True Then
            ' Writes the field rather than GradientEnabled, so SavedGradientEnabled keeps the user's
            ' setting. HyperAero_AeroEffectDisabled restores it from there.
            GradientEnabledv = False
        End If
        Me.BackgroundImage = Nothing
        Me.BackColor = Color.Black
    End Sub
#End Region
#Region " Basics Aero "
    Public Sub SetAeroBlur(ByVal Control As Control)
        Dim b As New BlurBehind(Handle)
        b.Enabled = True
        Using ac = GetActualLocationAsControl(Control)
            b.RectRegion = New AeroAPIs.RECT(ac.Left, ac.Top, ac.Right, ac.Bottom)
        End Using
        b = Nothing
    End Sub
    Public Sub SetAeroBlur()
        Dim b As New BlurBehind(Handle)
        b.Enabled = True
        b = Nothing
    End Sub
    Private LastAeroColor As Color = AeroColor

    Private LastAeroTransparentyEnabled As Boolean = AeroTransparentyEnabled
    Private Sub HyperAero_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Deactivate
        Invalidate()
    End Sub
    ''' <summary>
    ''' HookWindow reports one combined change. The cached LastAeroColor and
    ''' LastAeroTransparentyEnabled let each specific event fire only when its own value really
    ''' changed.
    ''' </summary>
    Private Sub HyperAero_AeroColorOrTransparentyChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.AeroColorOrTransparentyChanged
        If AeroColor <> LastAeroColor Then
            LastAeroColor = AeroColor
            RaiseEvent AeroColorChanged(Me, EventArgs.Empty)
        End If
        If AeroTransparentyEnabled <> LastAeroTransparentyEnabled Then
            LastAeroTransparentyEnabled = AeroTransparentyEnabled
            RaiseEvent AeroTransparentyChanged(Me, EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' Undoes HyperAero_AeroEffectEnabled: the image captured in Load, the saved gradient flag
    ''' and the system control color.
    ''' </summary>
    Private Sub HyperAero_AeroEffectDisabled(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AeroEffectDisabled
        If DesignMode Then Return
        If AutoAeroChange = True Then
            Me.BackgroundImage = RealBackGroundImage
            GradientEnabled = SavedGradientEnabled
            BackColor = SystemColors.Control
        End If
    End Sub
    Dim SavedGradientEnabled As Boolean
    ''' <summary>
    ''' Saves the gradient choice before ResetAeroBackground, through ReadyForAero, switches it off.
    ''' </summary>
    Private Sub HyperAero_AeroEffectEnabled(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AeroEffectEnabled
        If DesignMode Then Return
        If AutoAeroChange = True Then
            SavedGradientEnabled = GradientEnabled
            ResetAeroBackground()
        End If
    End Sub

    Private RealBackGroundImage As Image

    Private _AutoAeroChange As Boolean = True
    <Category("Aero"), Description("Is Automatical change AeroBackgound to True when Aero is Enable?"), _
    DefaultValue(True)> _
    Public Property AutoAeroChange() As Boolean
        Get
            Return _AutoAeroChange
        End Get
        Set(ByVal value As Boolean)
            _AutoAeroChange = value
        End Set
    End Property
    Private _DragAeroArea As Boolean = True
    ''' <summary>
    ''' Does drag automatically extended area to Windows Aero on the Form?
    ''' </summary>
    ''' <value>A boolean value.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Does drag automatically extended area to Windows Aero on the Form?"), _
    DefaultValue(True)> _
    Public Property DragAeroArea() As Boolean
        Get
            Return _DragAeroArea
        End Get
        Set(ByVal value As Boolean)
            _DragAeroArea = value
        End Set
    End Property
#End Region
#Region " Precision Drag Move "
    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer
    Private Const HTCAPTION As Short = 2
    Private Const WM_NCLBUTTONDOWN As Short = &HA1
    Private Const WM_SYSCOMMAND As Short = &H112
    Private _DragForm As Boolean = False
    ''' <summary>
    ''' Does move and drag Form automatically when user drag it?
    ''' </summary>
    ''' <value>A boolean value. Default value is False.</value>
    ''' <returns>Returns a boolean value.</returns>
    ''' <remarks></remarks>
    <Category("Behavior"), Description("Does move and drag Form automatically when user drag it?"), _
    DefaultValue(False)> _
    Public Property DragForm() As Boolean
        Get
            Return _DragForm
        End Get
        Set(ByVal value As Boolean)
            _DragForm = value
        End Set
    End Property

    ''' <summary>
    ''' Occurs when DragMove methode called.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Behavior"), Description("Occurs when DragMove methode called.")> _
    Public Event Draging(ByVal Sender As Object, ByVal e As CancelEventArgs)

    ''' <summary>
    ''' Does drag and move Form like WindowText's DragMove Mehode.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DragMove()
        ' Draging can cancel the move.
        Dim ca As New CancelEventArgs
        RaiseEvent Draging(Me, ca)
        If ca.Cancel = True Then Return
        ' Mouse capture is released first, so the window takes a title-bar press as if the user
        ' pressed its caption.
        ReleaseCapture()
        AeroAPIs.SendMessage(Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
    End Sub
#End Region
#Region " Non Client Area Paint "
    Public Event PaintNonClientArea As PaintEventHandler

    Protected Overridable Sub OnPaintNonClientArea(ByVal e As PaintEventArgs)
        RaiseEvent PaintNonClientArea(Me, e)
    End Sub

    ' Notify if NonClientArea has to be repainted
    Public Sub InvalidateNonClientArea()
        If IsDisposed Then
            Return
        End If
        ' Uses the whole-window DC, so handlers draw in window coordinates, frame included.
        Dim hdc As New IntPtr(AeroAPIs.GetWindowDC(Me.Handle))
        Dim g As Graphics = Graphics.FromHdc(hdc)

        OnPaintNonClientArea(New PaintEventArgs(g, New Rectangle(New Point(g.ClipBounds.Location.X, g.ClipBounds.Location.Y), g.ClipBounds.Size.ToSize)))
        g.Dispose()
        AeroAPIs.ReleaseDC(Me.Handle, hdc)
    End Sub

#End Region
#Region "AeroAreaEnableControls"
    Protected Overrides Sub WndProc(ByRef e As System.Windows.Forms.Message)
        ' When CaptionBarRenderMode is Active, a zero WParam on this message is replaced by -1
        ' before the base handler sees it.
        If e.Msg = &H86 AndAlso CaptionBarRenderMode = CaptionBarStates.Active AndAlso e.WParam = IntPtr.Zero Then e.WParam = New IntPtr(-1)
        MyBase.WndProc(e)

        ' After any of these messages, PaintNonClientArea is raised again so custom frame drawing
        ' is not lost.
        If e.Msg = &H88 OrElse e.Msg = &H81 OrElse e.Msg = &H85 OrElse e.Msg = &HF Then
            InvalidateNonClientArea()
        End If

        ' If the base handler returned 1 for a point on the glass, the result becomes HTCAPTION,
        ' the value DragMove sends. Pressing on glass then drags the window like its title
        ' bar.
        If AeroEnabled AndAlso DragAeroArea AndAlso (e.Msg = &H84 AndAlso e.Result = New IntPtr(1)) Then
            Dim cp As Point = PointToClient(MousePosition)
            If (Not IsOutsideMargins(cp, ClientSize)) Then
                e.Result = New IntPtr(HTCAPTION)
            End If
        End If
    End Sub
    ''' <summary>
    ''' -1 on all four sides is the full-sheet state, the same margins ResetAeroBackground passes to
    ''' DwmExtendFrameIntoClientArea.
    ''' </summary>
    Private AMLeft As Integer = -1
    Private AMRight As Integer = -1
    Private AMTop As Integer = -1
    Private AMBottom As Integer = -1
    <Browsable(False), Category("Aero")> _
    Public Property AeroMargins() As AeroAPIs.MARGINS
        Get
            Return New AeroAPIs.MARGINS() With _
                    {.Left = AMLeft, .Right = AMRight, .Top = AMTop, .Bottom = AMBottom}
        End Get
        Set(ByVal value As AeroAPIs.MARGINS)
            AMLeft = value.Left
            AMRight = value.Right
            AMTop = value.Top
            AMBottom = value.Bottom
        End Set
    End Property
    ''' <summary>
    ''' False means the point is on glass. With Aero off the result is always True. With full-sheet
    ''' glass (no exclusion) it is always False, whatever the point. Otherwise a point is on glass
    ''' when it falls in a margin band. Example: AMLeft = 10 on a 284 px wide client gives False at
    ''' x = 5 and True at x = 100, if the other margins also leave it inside.
    ''' </summary>
    Friend Function IsOutsideMargins(ByVal clientPoint As Point, ByVal clientSize As Size) As Boolean
        If AeroEnabled = False Then
            Return True
        ElseIf ExceptAeroEnabled = False Then
            Return False
        ElseIf (clientPoint.X < AMLeft OrElse clientPoint.X > clientSize.Width - AMRight OrElse clientPoint.Y < AMTop OrElse clientPoint.Y > clientSize.Height - AMBottom) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private _AutoOffGradientOnAero As Boolean = True

    ''' <summary>
    ''' Is automatically change GradientEnabled to False if Aero enabled?
    ''' </summary>
    ''' <value>A boolean value.Default value is True.</value>
    ''' <returns>Returns a boolean value.</returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Is automatically change GradientEnabled to False if Aero enabled?"), _
    DefaultValue(True)> _
    Public Property AutoOffGradientOnAero() As Boolean
        Get
            Return _AutoOffGradientOnAero
        End Get
        Set(ByVal value As Boolean)
            _AutoOffGradientOnAero = value
        End Set
    End Property
    ''' <summary>
    ''' Is Windows Aero Enabled?
    ''' </summary>
    ''' <value>If value equal True then Aero enabled.</value>
    ''' <returns>Returns a boolean value. If the return is True meaning is Aero enabled.</returns>
    ''' <remarks>Set value At designing time may cause trouble on the IDE.</remarks>
    <Browsable(False), DefaultValue(True), Category("Aero"), _
    Description("Is Windows Aero Enabled?")> _
    Public Property AeroEnabled() As Boolean
        Get
            ' When AeroBackgroundEnabled is False this is False at run time, but in the designer
            ' it still reports real composition.
            If AeroBackgroundEnabled = False AndAlso Not DesignMode Then Return False
            Dim value As Boolean
            If AeroSupport Then
                AeroAPIs.DwmIsCompositionEnabled(value)
                Return value
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If DesignMode Then Return
            Try
                AeroAPIs.DwmEnableComposition(CType(CUInt(value), AeroAPIs.CompositionEnable))
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Is Windows Aero Enabled?
    ''' </summary>
    ''' <value>A boolean value.</value>
    ''' <returns>Returns a boolean value.</returns>
    ''' <remarks>Set value At designing time may cause trouble on the IDE.</remarks>
    <Browsable(False), DefaultValue(True), Category("Aero"), _
    Description("Is Windows Aero Enabled?")> _
    Public Shared Property WindowsAeroEnabled() As Boolean
        Get
            Dim value As Boolean
            If AeroSupport Then
                AeroAPIs.DwmIsCompositionEnabled(value)
                Return value
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Try
                AeroAPIs.DwmEnableComposition(CType(CUInt(value), AeroAPIs.CompositionEnable))
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private _GlowValue As Integer = 9
    ''' <summary>
    ''' Sets Labels Glow Value.
    ''' </summary>
    ''' <value>a number.Default value is 9.</value>
    ''' <returns>number.</returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Sets Labels Glow Value."), _
    DefaultValue(9)> _
    Public Property GlowValue() As Integer
        Get
            Return _GlowValue
        End Get
        Set(ByVal value As Integer)
            _GlowValue = value
        End Set
    End Property
    Private _AutoShowLabels As Boolean = True
    ''' <summary>
    ''' Is Automatical call ShowLabel for Labels?
    ''' It can be slow in big forms.
    ''' </summary>
    ''' <value>Is Automatical call ShowLabel for Labels?
    ''' It can be slow in big forms.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(True), Description("Is Automatical call ShowLabel for Labels?" & vbNewLine & "It can be slow in big forms."), _
    Category("Aero")> _
    Public Property AutoShowLabels() As Boolean
        Get
            Return _AutoShowLabels
        End Get
        Set(ByVal value As Boolean)
            _AutoShowLabels = value
        End Set
    End Property
    ''' <summary>
    ''' Current Aero Color.
    ''' </summary>
    ''' <value>New Aero color.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Current Aero Color.")> _
    Public Shared Property AeroColor() As Color
        Get
            If AeroSupport = False Then Return Color.Transparent
            Dim r = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                                  "ColorizationColor", "00000000")
            ' The registry value goes through Long and a decimal string into an Int32 ARGB. A
            ' missing value uses the default string, which parses to 0.
            Dim clrN As Integer = Convert.ToInt32(CType(CLng(r.ToString), String), 10)
            Return Color.FromArgb(clrN)
        End Get
        Set(ByVal value As Color)
            If AeroSupport = False Then Return
            ' Bytes go in B, G, R, A order and are read back little-endian as 0xAARRGGBB. ARGB
            ' (255,0,128,255) becomes 0xFF0080FF.
            Dim colr As Byte() = New Byte(3) {}
            colr(0) = value.B
            colr(1) = value.G
            colr(2) = value.R
            colr(3) = value.A
            Dim c As AeroAPIs.DWM_COLORIZATION_PARAMS
            AeroAPIs.DwmGetColorizationParameters(c)
            ' -1 keeps the intensity DWM already reports. Any other value overrides it.
            If IntensityForAeroColor <> -1 Then
                c.Intensity = IntensityForAeroColor
            End If
            c.Color1 = BitConverter.ToUInt32(colr, 0)
            AeroAPIs.DwmSetColorizationParameters(c, UInt32.MaxValue)

            ' Also written to the registry, so the getter, which reads only the registry, returns
            ' the new color.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                          "ColorizationColor", value.ToArgb, RegistryValueKind.DWord)
        End Set
    End Property
    Private Shared _IntensityForAeroColor As Integer = 50
    ''' <summary>
    ''' Gets or Sets Intensity For AeroColor.
    ''' </summary>
    ''' <value>a number.</value>
    ''' <returns>a number.</returns>
    ''' <remarks></remarks>
    Public Shared Property IntensityForAeroColor() As Integer
        Get
            Return _IntensityForAeroColor
        End Get
        Set(ByVal value As Integer)
            _IntensityForAeroColor = value
        End Set
    End Property
    ''' <summary>
    ''' Aero Transparenty Enabled
    ''' </summary>
    ''' <value>boolean.</value>
    ''' <returns>boolean.</returns>
    ''' <remarks>Usually this is True.</remarks>
    <Category("Aero"), Description("Aero Transparenty Enabled."), DefaultValue(True), Browsable(False)> _
    Public Property AeroTransparentyEnabled() As Boolean
        Get
            If AeroSupport = False Then Return False
            Dim r = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                                  "ColorizationOpaqueBlend", "00000001")
            ' A ColorizationOpaqueBlend of 0 means transparency is on. A missing value defaults to
            ' 1, which reads as opaque.
            If r = 0 Then Return True Else Return False
        End Get
        Set(ByVal value As Boolean)
            If AeroSupport = False Then Return
            Dim i As String
            Dim c As AeroAPIs.DWM_COLORIZATION_PARAMS
            AeroAPIs.DwmGetColorizationParameters(c)
            c.Opaque = CUInt(value = False)
            AeroAPIs.DwmSetColorizationParameters(c, UInt32.MaxValue)
            If value = True Then i = "00000000" Else i = "00000001"
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                          "ColorizationOpaqueBlend", i, RegistryValueKind.DWord)
        End Set
    End Property
    Private ExceptAeroEnabled As Boolean = False
    ''' <summary>
    ''' Occurs when Areo Turn on.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Occurs when Areo Turn on.")> _
    Public Event AeroEffectEnabled(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when Areo Turn off.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Occurs when Areo Turn off.")> _
    Public Event AeroEffectDisabled(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Occurs when Aero Color or AeroTransparentyEnabled changed.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Occurs when Aero Color or AeroTransparentyEnabled changed.")> _
    Public Event AeroColorOrTransparentyChanged As EventHandler
    ''' <summary>
    ''' Occurs when AeroTransparentyEnabled changed.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Occurs when AeroTransparentyEnabled changed.")> _
    Public Event AeroTransparentyChanged As EventHandler
    ''' <summary>
    ''' Occurs when Aero Color changed.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Occurs when Aero Color changed.")> _
    Public Event AeroColorChanged As EventHandler

    Private WithEvents WindowListener As New HookWindow

    Private Sub WindowListener_ColorChanged() Handles WindowListener.ColorChanged
        Dim r = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                              "ColorizationColor", "00000000")
        Dim clrN As Integer = Convert.ToInt32(CType(CLng(r.ToString), String), 10)
        Dim clr As Color = Color.FromArgb(clrN)

        Dim rr = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                              "ColorizationOpaqueBlend", "00000001")
        Dim t As Boolean
        If rr = 0 Then t = True Else t = False
        RaiseEvent AeroColorOrTransparentyChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub WindowListener_MessageArrived(ByVal sender As Object, ByVal e As EventArgs) Handles WindowListener.MessageArrived
        If WindowsAeroEnabled = True Then
            RaiseEvent AeroEffectEnabled(Me, New EventArgs)
        Else
            RaiseEvent AeroEffectDisabled(Me, New EventArgs)
        End If
    End Sub
    Private BackgroundControlv As Control() = New Control() {}
    ''' <summary>
    ''' Reset Aero Background Effect in Form
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ResetAeroBackground()
        ' Sets all margins back to -1 and clears ExceptAeroEnabled, which drops any exclusion.
        If AeroBackgroundEnabled = False Then Return
        If IsDisposed Then
            Return
        End If
        ReadyForAero()
        Dim m As New AeroAPIs.MARGINS
        m.Left = -1
        m.Right = -1
        m.Top = -1
        m.Bottom = -1
        AMBottom = -1
        AMLeft = -1
        AMRight = -1
        AMTop = -1
        If AeroEnabled Then
            AeroAPIs.DwmExtendFrameIntoClientArea(Handle, m)
        End If
        ExceptAeroEnabled = False
    End Sub
    Public Sub SetAeroTransparenty()
        If ExceptAeroEnabled = True Then
            ' Needs at least one entry in BackgroundControl whenever ExceptAeroEnabled is True.
            ' The call appends that control again.
            ExcludeControlFromAero(BackgroundControl(0), 3, True)
        Else
            ResetAeroBackground()
        End If
    End Sub
    ''' <summary>
    ''' Some Controls for Aero Gradient using.
    ''' </summary>
    ''' <value>BackgroundControls.</value>
    ''' <returns>Returns a control's array if ExcludeControlFromAero methode called.</returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Some Controls for Aero Gradient using.")> _
    Public Property BackgroundControl() As Control()
        Get
            Return BackgroundControlv
        End Get
        Set(ByVal value As Control())
            BackgroundControlv = value
            Me.Invalidate()
        End Set
    End Property
    Public Overridable Sub ExcludeControlFromAero(ByVal Control As Control, Optional ByVal InValue As Integer = 3, Optional ByVal AddToBackgroundControl As Boolean = True)
        If AeroBackgroundEnabled = False Then Return
        If IsDisposed Then
            Return
        End If
        ReadyForAero()
        ' Margins are the distance from each client edge to the matching control edge, plus
        ' InValue. Example: client (100,100)-(384,362), control (120,150)-(300,330), InValue 3
        ' gives Left 23, Right 87, Top 53, Bottom 35. InValue pushes the glass 3 px into the
        ' control.
        Dim FormSize As Rectangle = RectangleToScreen(ClientRectangle)
        Dim ControlSize As Rectangle = Control.RectangleToScreen(Control.ClientRectangle)
        Dim aeroMargins As New AeroAPIs.MARGINS
        aeroMargins.Left = ControlSize.Left - FormSize.Left + InValue
        aeroMargins.Right = FormSize.Right - ControlSize.Right + InValue
        aeroMargins.Top = ControlSize.Top - FormSize.Top + InValue
        aeroMargins.Bottom = FormSize.Bottom - ControlSize.Bottom + InValue
        ' The margins are recorded even when Aero is off, so IsOutsideMargins and AeroArea use
        ' them once glass is back.
        AMLeft = aeroMargins.Left
        AMRight = aeroMargins.Right
        AMTop = aeroMargins.Top
        AMBottom = aeroMargins.Bottom

        If AeroEnabled Then
            AeroAPIs.DwmExtendFrameIntoClientArea(Handle, aeroMargins)
        End If
        ' Each call appends, so calling this twice for one control lists it twice. OnPaint then
        ' draws the gradient once for each entry.
        If AddToBackgroundControl = True Then
            Array.Resize(BackgroundControl, BackgroundControl.Length + 1)
            BackgroundControl(BackgroundControl.Length - 1) = Control
        End If
        ExceptAeroEnabled = True
    End Sub
    Public Overridable Sub ExcludeFromAero(ByVal Margins As AeroAPIs.MARGINS)
        ' Unlike ExcludeControlFromAero, this returns before recording the margins when Aero is
        ' off.
        If AeroEnabled = False OrElse AeroBackgroundEnabled = False Then Return
        If IsDisposed Then
            Return
        End If
        ReadyForAero()
        AMLeft = Margins.Left
        AMRight = Margins.Right
        AMTop = Margins.Top
        AMBottom = Margins.Bottom
        AeroAPIs.DwmExtendFrameIntoClientArea(Handle, Margins)
        ExceptAeroEnabled = True
    End Sub

    ''' <summary>
    ''' Measures the size, in pixels, required to draw the specified text with the specified font using the TextRenderer class.
    ''' </summary>
    ''' <param name="Graphics">The Graphics object for the device to measure text for.</param>
    ''' <param name="Text">The text to measure.</param>
    ''' <param name="Font">The Font to apply to the text.</param>
    ''' <param name="Size">The maximum size of the string.</param>
    ''' <param name="format">A bitwise combination of the TextFormatFlags values.</param>
    ''' <param name="GlowSize">Size of the glow effect.</param>
    ''' <returns>The size, in pixels, of text drawn with the specified font.</returns>
    ''' <remarks></remarks>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, name:="FullTrust")> _
    Public Shared Function MeasureThemedText(ByVal Graphics As Graphics, ByVal Text As String, ByVal Font As Font, ByVal Size As Size, ByVal format As TextFormatFlags, ByVal GlowSize As Integer) As Size
        ' With Aero on, the themed text extent is widened and heightened by GlowSize: 80×15 text
        ' with glow 9 gives 89×24. If GetThemeTextExtent fails, the result is just GlowSize ×
        ' GlowSize.
        Dim sze As Size = Size.Empty
        If WindowsAeroEnabled Then
            Dim rdr As New VisualStyles.VisualStyleRenderer(VisualStyles.VisualStyleElement.TextBox.TextEdit.Normal)
            Dim hdc As IntPtr = Graphics.GetHdc
            Dim hFont As IntPtr = Font.ToHfont
            Dim oldFont As IntPtr = AeroAPIs.SelectObject(hdc, hFont)
            Dim extent As New AeroAPIs.RECT(New Rectangle(Point.Empty, Size))
            Dim boundingExtent As AeroAPIs.RECT
            If AeroAPIs.GetThemeTextExtent(rdr.Handle, hdc, 0, 0, Text, -1, format, extent, boundingExtent) = 0 Then
                sze = boundingExtent.ToRectangle.Size
            End If
            AeroAPIs.SelectObject(hdc, oldFont)
            Graphics.ReleaseHdc()
            AeroAPIs.DeleteObject(hFont)
            sze.Width += GlowSize
            sze.Height += GlowSize
        Else
            sze = TextRenderer.MeasureText(Text, Font, Size, format)
        End If
        Return sze
    End Function

    ''' <summary>
    ''' Checks if Windows Aero and Aero Features such as Aero Glow text effect is supported by this OS.
    ''' </summary>
    ''' <value>a boolean value</value>
    ''' <returns>If this OS is Windows XP,returns False?otherwise returns True.</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property AeroSupport() As Boolean
        Get
            ' Major version 6 or above, the same test AeroColor and AeroTransparentyEnabled use
            ' before touching DWM or the registry.
            Return Environment.OSVersion.Version.Major >= 6
        End Get
    End Property
    ''' <summary>
    ''' Gets TextFormatFlags form a Label.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see> as the new Value.</param>
    ''' <value>The <see cref="System.Windows.Forms.Label">Label</see>.</value>
    ''' <returns>TextFormatFlag</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextFormatFlags(ByVal Label As Label) As TextFormatFlags
        Return GetTextFormatFlags(Label.TextAlign, Label.RightToLeft, Label.Text, Label.UseMnemonic)
    End Function
    ''' <summary>
    ''' Gets TextFormatFlags form a Label.
    ''' </summary>
    ''' <param name="TextAlign">Value of TextAlign.</param>
    ''' <param name="RightToLeft">Value of RightToLeft,default value is <see cref="RightToLeft.No">No</see>.</param>
    ''' <param name="Text">Label's text.</param>
    ''' <param name="UseMnemonic">Value of UseMnemonic.default value is <see cref="False">False</see></param>
    ''' <value>The <see cref="System.Drawing.ContentAlignment">TextAlign</see>.</value>
    ''' <returns>TextFormatFlags</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextFormatFlags(ByVal TextAlign As System.Windows.Forms.VisualStyles.ContentAlignment, Optional ByVal RightToLeft As RightToLeft = RightToLeft.No, Optional ByVal Text As String = "", Optional ByVal UseMnemonic As Boolean = False) As TextFormatFlags
        Dim format As TextFormatFlags
        Select Case TextAlign
            Case ContentAlignment.BottomCenter
                format = TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter
            Case ContentAlignment.BottomLeft
                format = TextFormatFlags.Bottom
            Case ContentAlignment.BottomRight
                format = TextFormatFlags.Bottom Or TextFormatFlags.Right
            Case ContentAlignment.MiddleCenter
                format = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter
            Case ContentAlignment.MiddleLeft
                format = TextFormatFlags.VerticalCenter
            Case ContentAlignment.MiddleRight
                format = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
            Case ContentAlignment.TopCenter
                format = TextFormatFlags.HorizontalCenter
            ' TopLeft maps to Default, a value of 0, so only the flags below are added.
            Case ContentAlignment.TopLeft
                format = TextFormatFlags.Default
            Case ContentAlignment.TopRight
                format = TextFormatFlags.Right
        End Select

        ' Only the vbNewLine pair (CR+LF) counts as a line break. Text with a bare LF is still
        ' drawn single-line.
        If Not Text.Contains(vbNewLine) Then
            format = format Or TextFormatFlags.SingleLine
        End If

        If RightToLeft = RightToLeft.Yes Then
            format = format Or TextFormatFlags.RightToLeft
        End If

        ' Without mnemonics, NoPrefix makes "&" print as itself.
        If Not UseMnemonic Then
            format = format Or TextFormatFlags.NoPrefix
        End If
        Return format
    End Function
    ''' <summary>
    ''' Draw a glow text for use in Aero theme with the specified Graphics, text, font, color and location and dimensions represented by
    ''' Rectangle object using the TextRenderer class.
    ''' </summary>
    ''' <param name="Graphics">The Graphics object to draw.</param>
    ''' <param name="Text">The text to draw.</param>
    ''' <param name="Font">The Font to apply to the text.</param>
    ''' <param name="bounds">The System.Drawing.Rectangle that represents the dimensions of the region in which to draw.</param>
    ''' <param name="ForeColor">The System.Drawing.Color structure that represents the color of the text.</param>
    ''' <param name="Format">A bitwise combination of the TextFormatFlags values.</param>
    ''' <param name="GlowSize">Size of the glow effect.</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawGlowText(ByVal Graphics As Graphics, ByVal Text As String, ByVal Font As Font, ByVal bounds As Rectangle, ByVal ForeColor As Color, ByVal Format As TextFormatFlags, ByVal GlowSize As Integer)
        If WindowsAeroEnabled = False Then
            TextRenderer.DrawText(Graphics, Text, Font, bounds, ForeColor, Format)
            Return
        End If
        Dim hOldBitmap As IntPtr = IntPtr.Zero
        Dim hOldFont As IntPtr = IntPtr.Zero
        Dim hdc As IntPtr = Graphics.GetHdc
        Dim hMemDC As IntPtr = AeroAPIs.CreateCompatibleDC(hdc)
        Dim bmpInfo As New AeroAPIs.BITMAPINFO()
        ' The bitmap is 30 px larger than bounds, 15 on each side, so the glow is not cut off.
        ' Bounds 100×20 at (10,10) give a 130×50 bitmap copied to (-5,-5).
        Dim extent As New AeroAPIs.RECT(0, 0, bounds.Right - bounds.Left + 30, bounds.Bottom - bounds.Top + 30)
        Dim boundingExtent As AeroAPIs.RECT = New AeroAPIs.RECT(bounds.Left - 15, bounds.Top - 15, bounds.Right + 15, bounds.Bottom + 15)
        Dim hFont As IntPtr = Font.ToHfont
        Try
            Dim rdr As New VisualStyles.VisualStyleRenderer(VisualStyles.VisualStyleElement.Window.Caption.Active)
            bmpInfo.bmiHeader.biSize = Marshal.SizeOf(bmpInfo.bmiHeader)
            bmpInfo.bmiHeader.biWidth = bounds.Width + 30
            ' A negative height makes the DIB top-down, so row 0 is the top line and matches the
            ' extent above.
            bmpInfo.bmiHeader.biHeight = -bounds.Height - 30
            bmpInfo.bmiHeader.biPlanes = 1
            bmpInfo.bmiHeader.biBitCount = 32
            Dim hBitmap As IntPtr = AeroAPIs.CreateDIBSection(hdc, bmpInfo, 0, 0, IntPtr.Zero, 0)

            hOldBitmap = AeroAPIs.SelectObject(hMemDC, hBitmap)
            hOldFont = AeroAPIs.SelectObject(hMemDC, hFont)
            Dim dto As New AeroAPIs.S_DTTOPTS
            dto.dwSize = Marshal.SizeOf(dto)
            dto.dwFlags = &H2801
            dto.crText = Drawing.ColorTranslator.ToWin32(ForeColor)
            dto.iGlowSize = GlowSize
            AeroAPIs.DrawThemeTextEx(rdr.Handle, hMemDC, 0, 0, Text, -1, Format, extent, dto)
            AeroAPIs.BitBlt(hdc, boundingExtent.Left, boundingExtent.Top, boundingExtent.Right - boundingExtent.Left, boundingExtent.Bottom - boundingExtent.Top, hMemDC, 0, 0, &HCC0020)
            AeroAPIs.SelectObject(hMemDC, hOldFont)
            AeroAPIs.SelectObject(hMemDC, hOldBitmap)
            AeroAPIs.DeleteObject(hBitmap)
        Catch ex As Exception

        Finally
            AeroAPIs.DeleteDC(hMemDC)
            AeroAPIs.DeleteObject(hFont)
            Graphics.ReleaseHdc(hdc)
        End Try
    End Sub
    Public Shared Sub DrawGlowTextWithTransparenty(ByVal Graphics As Graphics, ByVal Text As String, ByVal Font As Font, ByVal bounds As Rectangle, ByVal ForeColor As Color, ByVal Format As TextFormatFlags, ByVal GlowSize As Integer)
        If WindowsAeroEnabled = False Then
            ' Without Aero, plain text is drawn 3 px higher to line up with where glow text sits.
            bounds.Y = bounds.Y - 3
            TextRenderer.DrawText(Graphics, Text, Font, bounds, ForeColor, Format)
            Return
        End If
        Dim Clip As System.Drawing.Region = Graphics.Clip
        Dim hAlphaRgn As IntPtr = Clip.GetHrgn(Graphics)
        Dim hdc As IntPtr = Graphics.GetHdc
        Dim hMemDC As IntPtr = AeroAPIs.CreateCompatibleDC(hdc)

        Dim bmInfoHeader As New AeroAPIs.BITMAPINFOHEADER
        bmInfoHeader.biSize = Marshal.SizeOf(bmInfoHeader)
        bmInfoHeader.biBitCount = 32
        bmInfoHeader.biWidth = bounds.Width
        bmInfoHeader.biHeight = -bounds.Height
        bmInfoHeader.biPlanes = 1
        bmInfoHeader.biCompression = 0
        Dim bmInfo As New AeroAPIs.BITMAPINFO With {.bmiHeader = bmInfoHeader}

        'Get a pointer 
        Dim pvBits As IntPtr = AeroAPIs.CreateDIBSection( _
                    hdc, bmInfo, 0, 0, IntPtr.Zero, 0)
        Dim hOldBitmap As IntPtr = AeroAPIs.SelectObject(hMemDC, pvBits)
        ' The current pixels under bounds are copied into the memory bitmap first, so the themed
        ' text is composed over what is already painted.
        AeroAPIs.BitBlt(hMemDC, 0, 0, bounds.Width, bounds.Height, hdc, bounds.Left, bounds.Top, &HEE0086)

        Dim hFont As IntPtr = Font.ToHfont
        Dim hOldFont As IntPtr = AeroAPIs.SelectObject(hMemDC, hFont)

        Dim rdr As New VisualStyles.VisualStyleRenderer(VisualStyles.VisualStyleElement.CreateElement("globals", 0, 0))

        Dim dto As New AeroAPIs.S_DTTOPTS
        dto.dwSize = Marshal.SizeOf(dto)
        dto.dwFlags = &H2801
        dto.crText = Drawing.ColorTranslator.ToWin32(ForeColor)
        dto.iGlowSize = GlowSize
        ' The text rectangle is inset by half the glow at the top and left. Bounds 110×40 with
        ' glow 9 give (4,4)-(101,31).
        Dim d As Integer = GlowSize \ 2
        Dim boundingExtent As New AeroAPIs.RECT(d, d, bounds.Width - GlowSize, bounds.Height - GlowSize)
        Dim Result As Integer = AeroAPIs.DrawThemeTextEx(rdr.Handle, hMemDC, 0, 0, Text, -1, Format, boundingExtent, dto)
        ' The result is copied back only when DrawThemeTextEx returns 0. On any other result the
        ' target is left untouched.
        If Result = 0 Then
            AeroAPIs.SelectObject(hdc, hAlphaRgn)
            AeroAPIs.BitBlt(hdc, bounds.Left, bounds.Top, bounds.Width, bounds.Height, hMemDC, 0, 0, &HCC0020)
        End If
        AeroAPIs.DeleteObject(hAlphaRgn)
        Clip.Dispose()

        AeroAPIs.SelectObject(hMemDC, hOldFont)
        AeroAPIs.SelectObject(hMemDC, hOldBitmap)
        AeroAPIs.DeleteObject(hFont)
        AeroAPIs.DeleteObject(pvBits)
        AeroAPIs.DeleteDC(hMemDC)
        Graphics.ReleaseHdc(hdc)
    End Sub
#Region "HandleLabels"
    ''' <summary>
    ''' Add a label with a glow text for it use in Aero theme.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see> That show you want.</param>
    ''' <remarks></remarks>
    Public Sub ShowLabel(ByVal Label As Label)
        ThrowNothingException(Label, "Label")
        For Each lbl In Labels
            ' Labels are matched by GetHashCode, both here and in HideLabels, which stores only
            ' hash codes.
            If lbl.GetHashCode = Label.GetHashCode Then
                Return
            End If
        Next
        ' A label set with CompleteHide is never shown, even by ShowAllLabels, until
        ' UnsetCompleteHide.
        For Each HLabel In HideLabels
            If Label.GetHashCode = HLabel Then Return
        Next
        If AutoSetLabelsTextAlignToTopLeft = True Then
            If Label.AutoSize = True Then Label.TextAlign = ContentAlignment.TopLeft
        End If
        Array.Resize(Labels, Labels.Length + 1)
        Labels(Labels.Length - 1) = Label
        AddInvalidateHandles(Label)
        ' Label.Parent must already be set, because its Paint event is hooked here.
        AddHandler Label.Parent.Paint, AddressOf Parents_Paint
    End Sub
    ''' <summary>
    ''' Render mode of rendering text on Aero.
    ''' </summary>
    ''' <value>a <see cref="HyperAero.RenderMode">Member of RenderMode</see>.Default is <see cref="RenderMode.ParentWithClearPainting">ParentWithClearPanting</see></value>
    ''' <returns>a value of <see cref="RenderMode">RenderMode</see>.</returns>
    ''' <remarks></remarks>
    <Category("Aero"), Description("Render mode of rendering text on Aero."), _
   DefaultValue(GetType(HyperAero.RenderMode), "ParentWithClearPainting")> _
    Public Property TextRenderMode() As RenderMode
        Get
            Return _TextRenderMode
        End Get
        Set(ByVal value As RenderMode)
            _TextRenderMode = value
        End Set
    End Property
    Private Labels As Label() = New Label() {}
    Private _TextRenderMode As RenderMode = RenderMode.ParentWithClearPainting
    ''' <exclude/>
    Public Shared Sub ThrowNothingException(ByRef Param As Object, ByVal ParamName As String)
        If Param Is Nothing Then
            Throw New ArgumentNullException(ParamName)
        End If
    End Sub
    ''' <summary>
    ''' Complete hide the specified Label.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see> that you want to hide.</param>
    ''' <param name="HideLabelNow">If The Value is <see cref="False">False</see>,Use HideLabel Methode to hide the Label.</param>
    ''' <remarks></remarks>
    Public Sub CompleteHide(ByVal Label As Label, Optional ByVal HideLabelNow As Boolean = True)
        ThrowNothingException(Label, "Label")
        If HideLabelNow Then HideLabel(Label)
        For Each HLabel In HideLabels
            If HLabel = Label.GetHashCode Then Return
        Next
        Array.Resize(HideLabels, HideLabels.Length + 1)
        HideLabels(HideLabels.Length - 1) = Label.GetHashCode
    End Sub
    ''' <summary>
    ''' Unset CompleteHide for Label its is Hide with CompleteHide Methode.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see>taht set CompleteHide.</param>
    ''' <remarks></remarks>
    Public Sub UnsetCompleteHide(ByVal Label As Label)
        For HideLabel_Index As Integer = 0 To HideLabels.GetUpperBound(0)
            If HideLabels(HideLabel_Index) = Label.GetHashCode Then HideLabels(HideLabel_Index) = 0
        Next
        RemoveNothingValues(HideLabels)
    End Sub
    ''' <summary>
    ''' Hides the specified label.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see> that you want to hide.</param>
    ''' <remarks></remarks>
    Public Sub HideLabel(ByVal Label As Label)
        ThrowNothingException(Label, "Label")
        RemoveInvalidateHandles(Label)
        For Label_Index As Integer = 0 To Labels.GetUpperBound(0)
            ' Matching entries are set to Nothing and then compacted by UpdateLabels.
            If Label.GetHashCode = Labels(Label_Index).GetHashCode Then
                Labels(Label_Index) = Nothing
            End If
        Next
        UpdateLabels()
    End Sub
    Private HideLabels As Integer() = New Integer() {}
    ''' <summary>
    ''' Adds a handels to the labels that "AutoChange glow text label" if was be change.
    ''' </summary>
    ''' <param name="Label"></param>
    ''' <remarks></remarks>
    Public Sub AddInvalidateHandles(ByVal Label As Label)
        AddHandler Label.TextChanged, AddressOf Labels_TextChanged
        AddHandler Label.ForeColorChanged, AddressOf Labels_ForeColorChanged
        AddHandler Label.FontChanged, AddressOf Labels_TextChanged
        AddHandler Label.RegionChanged, AddressOf Labels_TextChanged
        AddHandler Label.TextAlignChanged, AddressOf Labels_TextChanged
        AddHandler Label.SizeChanged, AddressOf Labels_TextChanged
        AddHandler Label.LocationChanged, AddressOf Labels_TextChanged
        AddHandler Label.ParentChanged, AddressOf Labels_ParentChanged
    End Sub
    ''' <summary>
    ''' Remove the handles.
    ''' </summary>
    ''' <param name="Label">The <see cref="System.Windows.Forms.Label">Label</see></param>
    ''' <remarks></remarks>
    Public Sub RemoveInvalidateHandles(ByVal Label As Label)
        RemoveHandler Label.TextChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.ForeColorChanged, AddressOf Labels_ForeColorChanged
        RemoveHandler Label.FontChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.RegionChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.TextAlignChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.SizeChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.LocationChanged, AddressOf Labels_TextChanged
        RemoveHandler Label.ParentChanged, AddressOf Labels_ParentChanged
    End Sub
    Private Sub UpdateLabels()
        RemoveNothingValues(Labels)
    End Sub
    ''' <summary>
    ''' Builds a new array in the original order and replaces the caller's reference.
    ''' </summary>
    Public Sub RemoveNothingValues(Of T)(ByRef Array As T())
        Dim o As T() = New T() {}
        For Each v As T In Array
            If v IsNot Nothing Then
                System.Array.Resize(o, o.Length + 1)
                o(o.Length - 1) = v
            End If
        Next
        Array = o
    End Sub
    Private _AutoSetLabelsTextAlignToTopLeft As Boolean = False
    ''' <summary>
    ''' Is automatical set Label's TextAlign to TopLeft (If that Label is AutoSize.) for better show in Aero?
    ''' </summary>
    ''' <value>Is automatical set Label's TextAlign to TopLeft(If that Label is AutoSize.) for better show in Aero?</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(False), Description("Is automatical set Label's TextAlign to TopLeft (If that Label is AutoSize.) for better show in Aero?"), _
    Category("Aero")> _
    Public Property AutoSetLabelsTextAlignToTopLeft() As Boolean
        Get
            Return _AutoSetLabelsTextAlignToTopLeft
        End Get
        Set(ByVal value As Boolean)
            _AutoSetLabelsTextAlignToTopLeft = value
        End Set
    End Property

    Private Sub HyperAero_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If TextRenderMode = RenderMode.Base Then
            If Not AeroEnabled Then Return
            If DesignMode Then Return
            For Each lbl As Label In Labels
                Dim Flags As TextFormatFlags = GetTextFormatFlags(lbl)
                ' The real label is hidden on every paint so it does not draw over the glow text.
                lbl.Visible = False
                Using ac As Control = GetActualLocationAsControl(lbl)
                    Dim rc As Rectangle = ac.Bounds
                    ' Grows the label bounds by 10 px in width and 20 px in height and moves them
                    ' up 4 px, room for the glow.
                    rc.Height += 20
                    rc.Width += 10
                    rc.Y -= 4
                    DrawGlowTextWithTransparenty(e.Graphics, lbl.Text, lbl.Font, rc, lbl.ForeColor, Flags, GlowValue)
                End Using
            Next
        End If
    End Sub
    Private Sub Parents_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If TextRenderMode <> RenderMode.Base Then
            If Not AeroEnabled Then Return
            If DesignMode Then Return
            Dim ParentControl As Control = CType(sender, Control)
            Dim Found As New Collection
            For Each lbl As Label In Labels
                For Each ctrl As Object In ParentControl.Controls
                    If ctrl.GetHashCode = lbl.GetHashCode Then
                        Found.Add(ctrl)
                    End If
                Next
            Next
            ' A parent with no tracked label left unhooks itself here. This is how the old parent
            ' is released after Labels_ParentChanged hooks the new one.
            If Found.Count = 0 Then
                RemoveHandler ParentControl.Paint, AddressOf Parents_Paint
                Return
            End If
            For Each lbl As Label In Found
                Dim Flags As TextFormatFlags = GetTextFormatFlags(lbl)
                lbl.Visible = False
                Dim rc As Rectangle = lbl.Bounds
                rc.Height += 20
                rc.Width += 10
                rc.Y -= 4
                ' ParentWithClearPainting first fills the glow rectangle with the parent's
                ' BackColor, so old text does not show under the new.
                If TextRenderMode = RenderMode.ParentWithClearPainting Then
                    e.Graphics.SetClip(rc)
                    e.Graphics.Clear(ParentControl.BackColor)
                    Using ParentGraphics As Graphics = ParentControl.CreateGraphics
                        e.Graphics.SetClip(ParentGraphics)
                    End Using
                End If
                DrawGlowTextWithTransparenty(e.Graphics, lbl.Text, lbl.Font, rc, lbl.ForeColor, Flags, GlowValue)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draw glow text of a Label.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub DrawGlowTextWithTransparenty(ByVal Graphics As Graphics, ByVal Label As Label, ByVal GlowValue As Integer, Optional ByVal NaturalTop As Boolean = True)
        Dim Flags As TextFormatFlags = CommonTools.GetRTLTextOptions(Label, Nothing).Flags
        Dim rc As Rectangle = GetBoundsForGlowText(Label.Bounds, Label.RightToLeft, NaturalTop)
        DrawGlowTextWithTransparenty(Graphics, Label.Text, Label.Font, rc, Label.ForeColor, Flags, GlowValue)
    End Sub
    ''' <summary>
    ''' Gets the bounds used to draw glow text.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetBoundsForGlowText(ByVal Bounds As Rectangle, Optional ByVal RightToLeft As RightToLeft = RightToLeft.No, Optional ByVal NaturalTop As Boolean = True) As Rectangle
        ' Label bounds (50,20,100,15) give (52,17,110,35) left-to-right and (42,17,110,35)
        ' right-to-left. NaturalTop = False keeps Y at 20.
        Dim rc As Rectangle = Bounds
        rc.Height += 20
        If RightToLeft <> RightToLeft.Yes Then
            rc.Width += 10
        Else
            rc.Width += 10
            rc.X -= 10
        End If
        rc.X += 2
        If NaturalTop Then rc.Y -= 3
        Return rc
    End Function

#End Region
    ''' <summary>
    ''' Draw glow text for Aero.
    ''' </summary>
    ''' <param name="Options">The Options to custome drawing glow text.</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawGlowTextWithTransparenty(ByVal Options As TextOptions, ByVal GlowValue As Integer)
        DrawGlowTextWithTransparenty(Options.Graphics, Options.Text, Options.Font, Options.Bounds, Options.ForeColor, Options.Flags, GlowValue)
    End Sub
    ''' <summary>
    ''' Draw glow text with Graphics object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub DrawAeroText(ByVal Graphics As Graphics, ByVal Location As Point, ByVal Text As String, ByVal Font As Font, ByVal ForeColor As Brush, Optional ByVal StringFormat As StringFormat = Nothing)
        If StringFormat Is Nothing Then StringFormat = StringFormat.GenericDefault
        Dim p As New System.Drawing.Drawing2D.GraphicsPath
        ' GraphicsPath wants the em size in pixels: 12 pt at 96 DPI is 16 px.
        p.AddString(Text, Font.FontFamily, Font.Style, (Font.SizeInPoints / 72) * Graphics.DpiX, Location, StringFormat)
        Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Graphics.FillPath(ForeColor, p)
        p.Dispose()

    End Sub

    Private Sub Labels_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Invalidate()
    End Sub
    Private Sub Labels_ParentChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A label moved to a new parent gets its paint hook there. The old parent's hook is
        ' removed by Parents_Paint.
        If sender.parent Is Nothing Then Return
        AddHandler CType(sender, Label).Parent.Paint, AddressOf Parents_Paint
    End Sub
    Private Sub Labels_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.Invalidate(CType(sender, Control).Region)
    End Sub
    Private _AeroBackgroundEnabled As Boolean = True
    <DefaultValue(True), Category("Aero"), Description("If be true,the background of Form will be Aero frame.")> _
    Public Property AeroBackgroundEnabled() As Boolean
        Get
            Return _AeroBackgroundEnabled
        End Get
        Set(ByVal value As Boolean)
            _AeroBackgroundEnabled = value
        End Set
    End Property

#End Region
#Region " Start & End Animation and Start Moving"
    ''' <summary>
    ''' Occurs when Start Animation Finish.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Animation"), Description("Occurs when Start Animation Finish.")> _
    Public Event AfterStartAnimationFinish(ByVal Sender As Object)

    Private _CustomSound As IO.Stream
    ''' <summary>
    ''' A sound for playing on start.
    ''' </summary>
    ''' <remarks></remarks>
    <Description("A sound for playing on start."), Category("Sound")> _
    Public Property CustomSound() As IO.Stream
        Get
            Return _CustomSound
        End Get
        Set(ByVal value As IO.Stream)
            _CustomSound = value
        End Set
    End Property
    Private _CustomSoundLocation As String
    ''' <summary>
    ''' Location of a sound for playing on start.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sound"), Description("Location of a sound for playing on start."), DefaultValue("")> _
    Public Property CustomSoundLocation() As String
        Get
            Return _CustomSoundLocation
        End Get
        Set(ByVal value As String)
            _CustomSoundLocation = value
        End Set
    End Property

    Dim FadeInterval As Integer = 20
    ''' <summary>
    ''' The speed of fade.
    ''' </summary>
    ''' <value>a number between 1 to 99.</value>
    ''' <returns>a number between 1 to 99.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(80), _
    Description("The speed of fade.")> _
    Public Property SpeedOfFade() As Integer
        Get
            ' Stored inverted as the fade interval in ms. SpeedOfFade = 80 gives FadeInterval = 20, so a
            ' larger value means faster steps. 100 or more becomes 99, an interval of 1.
            Return 100 - FadeInterval
        End Get
        Set(ByVal value As Integer)
            If value >= 100 Then value = 99
            FadeInterval = 100 - value
        End Set
    End Property
    Dim TurnGradientInterval As Integer = 200
    ''' <summary>
    ''' The speed of gradient turning.
    ''' </summary>
    ''' <value>a number between 1 to 999.</value>
    ''' <returns>a number between 1 to 999.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(800), _
    Description("The speed of gradient turning.")> _
    Public Property SpeedOfTurnGradient() As Integer
        Get
            Return 1000 - TurnGradientInterval
        End Get
        Set(ByVal value As Integer)
            ' Also inverted, into TurnGradientTimer.Interval: 800 gives 200 ms. 0 becomes 1 and 1000
            ' or more becomes 999, so the interval stays between 1 and 999 for those inputs.
            If value >= 1000 Then value = 999 Else If value = 0 Then value = 1
            TurnGradientInterval = 1000 - value
            TurnGradientTimer.Interval = TurnGradientInterval
        End Set
    End Property
    Dim SpeedOfTurnGradient2v As Integer = 4
    ''' <summary>
    ''' The speed of gradient turning.
    ''' </summary>
    ''' <value>a number between 1 to 360.</value>
    ''' <returns>a number between 1 to 360.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(4), _
    Description("The speed of gradient turning.")> _
    Public Property SpeedOfTurnGradient2() As Integer
        Get
            Return SpeedOfTurnGradient2v
        End Get
        Set(ByVal value As Integer)
            ' Degrees added to or taken from the gradient angle on each TurnGradientTimer tick. 0
            ' becomes 1.
            If value = 0 Then value = 1 Else If value = 360 Then value = 361
            SpeedOfTurnGradient2v = value
        End Set
    End Property
    Dim GradientEnabledv As Boolean = False
    ''' <summary>
    ''' Is show gradient?
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <returns>a boolean value.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Appearance"), DefaultValue(False), _
    Description("Is show gradient?")> _
    Public Property GradientEnabled() As Boolean
        Get
            Return GradientEnabledv
        End Get
        Set(ByVal value As Boolean)
            GradientEnabledv = value
            ' SavedGradientEnabled tracks every explicit change. Turning Aero off later restores the
            ' value set here, not the one in force when Aero came on.
            SavedGradientEnabled = value
            Invalidate()
        End Set
    End Property
    Dim _StartLocation As LocationMode = LocationMode.None
    ''' <summary>
    ''' The mode of start location.
    ''' </summary>
    ''' <value>Location mode.</value>
    ''' <returns>Location mode</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Layout"), DefaultValue(GetType(HyperAero.LocationMode), "None"), _
    Description("The mode of start location.")> _
    Public Property StartLocation() As LocationMode
        Get
            Return _StartLocation
        End Get
        Set(ByVal value As LocationMode)
            _StartLocation = value
        End Set
    End Property
    Dim StartAnimationModev As AnimationMode = AnimationMode.ShortSlideFade
    ''' <summary>
    ''' The mode of start animation.
    ''' </summary>
    ''' <value>animation mode.</value>
    ''' <returns>animation mode.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(GetType(HyperAero.AnimationMode), "shortSlideFade"), _
    Description("The mode of start animation.")> _
    Public Property StartAnimationMode() As AnimationMode
        Get
            Return StartAnimationModev
        End Get
        Set(ByVal value As AnimationMode)
            StartAnimationModev = value
        End Set
    End Property
    Dim EndAnimationModev As AnimationMode = AnimationMode.Fade
    ''' <summary>
    ''' The mode of end animation.
    ''' </summary>
    ''' <value>animation mode.</value>
    ''' <returns>animation mode.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(GetType(HyperAero.AnimationMode), "fade"), _
    Description("The mode of end animation.")> _
    Public Property EndAnimationMode() As AnimationMode
        Get
            Return EndAnimationModev
        End Get
        Set(ByVal value As AnimationMode)
            EndAnimationModev = value
        End Set
    End Property
    Dim SpeedOfSlidev As Integer = 1
    ''' <summary>
    ''' The speed of slide.(smaller,faster)
    ''' </summary>
    ''' <value>Speed of slide.</value>
    ''' <returns>Speed of slide.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(1), _
    Description("The speed of slide.(smaller,faster)")> _
    Public Property SpeedOfSlide() As Integer
        Get
            Return SpeedOfSlidev
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then value = 1
            SpeedOfSlidev = value
        End Set
    End Property
    Dim SpeedOfSlide2v As Integer = 6
    ''' <summary>
    ''' You can change speed with this property very good.
    ''' </summary>
    ''' <value>Speed of slide.</value>
    ''' <returns>Speed of slide.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(6), _
    Description("You can change speed with this property very good.")> _
    Public Property SpeedOfSlide2() As Integer
        Get
            Return SpeedOfSlide2v
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then value = 1
            SpeedOfSlide2v = value
        End Set
    End Property
    Dim gradientModev As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
    Dim UseGradientMode As Boolean = False
    ''' <summary>
    ''' set this or set gradient angel to change gradient angel.
    ''' </summary>
    ''' <value> Gradient Mode.</value>
    ''' <returns>Gradient Mode.</returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(GetType(Drawing2D.LinearGradientMode), "Vertical"), _
    Description("set this or set gradient angel to change gradient angel.")> _
    Public Property GradientMode() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return gradientModev
        End Get
        Set(ByVal value As System.Drawing.Drawing2D.LinearGradientMode)
            gradientModev = value
            UseGradientMode = True
            Invalidate()
        End Set
    End Property
    Dim setBlendv As Boolean = False
    ''' <summary>
    ''' Is set blend for gradient?
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <returns>a boolean value.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Appearance"), DefaultValue(False), _
    Description("Is set blend for gradient?")> _
    Public Property SetBlend() As Boolean
        Get
            Return setBlendv
        End Get
        Set(ByVal value As Boolean)
            setBlendv = value
            Invalidate()
        End Set
    End Property
    Dim GradientAngelv As Single = 90
    ''' <summary>
    ''' set this or set gradient mode to change gradient angel.
    ''' </summary>
    ''' <value>Angel for gradient.</value>
    ''' <returns>Angel for gradient.</returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(GetType(Single), "90"), _
   Description("set this or set gradient mode to change gradient angel.")> _
    Public Property GradientAngel() As Single
        Get
            Return GradientAngelv
        End Get
        Set(ByVal value As Single)
            GradientAngelv = value
            UseGradientMode = False
            Invalidate()
        End Set
    End Property
    Dim TurnGradientEnablev As Boolean = False
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(False), _
     Description("Is show close button in the left of form?")> _
    Public Property TurnGradientEnable() As Boolean
        Get
            Return TurnGradientEnablev
        End Get
        Set(ByVal value As Boolean)
            TurnGradientEnablev = value
            ' In design mode only the flag is stored. HyperAero_Load starts TurnGradientTimer at run
            ' time.
            If Me.DesignMode Then Return
            TurnGradientTimer.Enabled = value
        End Set
    End Property
    Private _BeforeFadeOpacity As Double = 0
    ''' <summary>
    ''' Window's opacity before Fade Animation.
    ''' </summary>
    ''' <value>a number.</value>
    ''' <returns>a number.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(GetType(Double), "0"), _
    Description("Window's opacity before Fade Animation.")> _
    Public Property BeforeFadeOpacity() As Double
        Get
            Return _BeforeFadeOpacity
        End Get
        Set(ByVal value As Double)
            _BeforeFadeOpacity = value
        End Set
    End Property
    Dim _RealOpacity As Double = 1
    ''' <summary>
    ''' Window's opacity after Animation finish.
    ''' </summary>
    ''' <value>a numbers.</value>
    ''' <returns>a number.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Animation"), DefaultValue(GetType(Double), "1"), _
    Description("Window's opacity after Animation finish.")> _
    Public Property RealOpacity() As Double
        Get
            Return _RealOpacity
        End Get
        Set(ByVal value As Double)
            _RealOpacity = value
        End Set
    End Property
    Dim blendv As Single = 0.5F
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), Category("Appearance"), DefaultValue(GetType(Single), "0.5"), _
    Description("Set the focus number.Enter between 0 and 1.")> _
    Public Property BlendValue() As Single
        Get
            Return blendv
        End Get
        Set(ByVal value As Single)
            blendv = value
            Invalidate()
        End Set
    End Property
    Private _StartSoundMode As SoundMode = SoundMode.None
    ''' <summary>
    ''' Mode of a sound that played on start.
    ''' </summary>
    ''' <value>A <see cref="HyperAero.SoundMode">SoundMode</see>.</value>
    ''' <returns>A <see cref="HyperAero.SoundMode">SoundMode</see>.</returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(SoundMode), "None"), Description("Mode of a sound that played on start."), Category("Sound")> _
    Public Property StartSoundMode() As SoundMode
        Get
            Return _StartSoundMode
        End Get
        Set(ByVal value As SoundMode)
            _StartSoundMode = value
        End Set
    End Property
    Private _SpeedOfFade2 As Double = 0.04
    ''' <summary>
    ''' Value to add to Opacity (Speed Of Fade 2)
    ''' </summary>
    ''' <value>a number.</value>
    ''' <returns>a number.</returns>
    ''' <remarks>(Speed Of Fade 1) use <see cref="HyperAero.SpeedOfFade">SpeedOfFade</see> Property.</remarks>
    <Category("Animation"), DefaultValue(GetType(Double), "0.04"), Description("Value to add to Opacity (Speed Of Fade 2)")> _
    Public Property SpeedOfFade2() As Double
        Get
            Return _SpeedOfFade2
        End Get
        Set(ByVal value As Double)
            _SpeedOfFade2 = value
        End Set
    End Property
    Private _SpeedOfEndFade As Double = 0.2
    ''' <summary>
    ''' Value to remove from Opacity (Speed Of End Fade)
    ''' </summary>
    ''' <value>a number.</value>
    ''' <returns>a number.</returns>
    ''' <remarks></remarks>
    <Category("Animation"), DefaultValue(GetType(Double), "0.2"), Description("Value to remove from Opacity (Speed Of End Fade)")> _
    Public Property SpeedOfEndFade() As Double
        Get
            Return _SpeedOfEndFade
        End Get
        Set(ByVal value As Double)
            _SpeedOfEndFade = value
        End Set
    End Property
    ''' <summary>
    ''' Field initializers run before InitializeComponent, so this uses the form's height at that
    ''' point. UpdateRealTop recomputes it on Load and on each animated show.
    ''' </summary>
    Private _RealTop As Integer = My.Computer.Screen.Bounds.Height / 2 - Me.Height / 2
    ''' <summary>
    ''' The Top of windows when Animation is finish.
    ''' </summary>
    ''' <value>a number.</value>
    ''' <returns>a number.</returns>
    ''' <remarks></remarks>
    <DefaultValue(200), Category("Layout"), Description("The Top of windows when Animation is finish.")> _
    Public Property RealTop() As Integer
        Get
            Return _RealTop
        End Get
        Set(ByVal value As Integer)
            _RealTop = value
        End Set
    End Property
#End Region
#Region " Icon And System Menu Fix "
    Private _CloseBox As Boolean = True
    ''' <summary>
    ''' Is show close button in the left of form?
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <returns>a boolean value.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), DefaultValue(True), _
    Description("The tooltip's text."), Category("Window Style")> _
    Public Property CloseBox() As Boolean
        Get
            Return _CloseBox
        End Get
        Set(ByVal value As Boolean)
            _CloseBox = value
        End Set
    End Property
    Private RealIconv As Icon = My.Resources.FIcon
    ''' <summary>
    ''' The Icon of the Form.
    ''' </summary>
    ''' <value>a icon.</value>
    ''' <returns>a Icon.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), _
    Description("The Icon of the Form."), Category("Window Style")> _
    Public Property RealIcon() As Icon
        Get
            Return RealIconv
        End Get
        Set(ByVal value As Icon)
            RealIconv = value
            Me.Icon = RealIcon
        End Set
    End Property
    Private _StartupActive As Boolean = True
    ''' <summary>
    ''' Indicating whether Active window when window's vivible equal True.
    ''' </summary>
    ''' <value>boolean var.</value>
    ''' <returns>boolean var.</returns>
    ''' <remarks></remarks>
    <Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False), DefaultValue(True), _
    Description("Indicating whether Active window when window's vivible equal True."), Category("Appearance")> _
    Public Property StartupActive() As Boolean
        Get
            Return _StartupActive
        End Get
        Set(ByVal value As Boolean)
            _StartupActive = value
        End Set
    End Property
    Private MouseOffset As Point
    Private Sub Movable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        DragMove()
    End Sub
    Private Sub AeroMovable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not AeroEnabled Then Return
        DragMove()
    End Sub
    Private Sub AeroOrBasicMovable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Drags when Aero is on or the basic theme is active.
        If Not AeroEnabled AndAlso Not IsBasicTheme Then Return
        DragMove()
    End Sub
    Private Sub AeroMarginMovable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Drags only when the press lands on glass.
        If NowInAero = False Then Return
        DragMove()
    End Sub
    ''' <summary>
    ''' Is Current Windows theme basic?
    ''' </summary>
    ''' <value>A boolean value.</value>
    ''' <returns>A boolean value.True if current windows theme is basic,False if not.</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property IsBasicTheme() As Boolean
        Get
            Return CommonTools.IsBasicTheme
        End Get
    End Property
    ''' <summary>
    ''' Gets Aero Area Color.
    ''' </summary>
    ''' <param name="AeroColor">Custome Aero Color.</param>
    ''' <returns>a color.</returns>
    ''' <remarks></remarks>
    Public Function GetAeroAreaColor(Optional ByVal AeroColor As Color = Nothing) As Color
        ' The focus flag passed on is whether this form is the active form.
        Return CommonTools.GetAeroAreaColor((Form.ActiveForm Is Me), AeroEnabled, AeroColor)
    End Function
    ''' <summary>
    ''' Gets Aero Area Color.
    ''' </summary>
    ''' <param name="Focused">Indicating whether control is focused.</param>
    ''' <param name="AeroEnabled">Indicating whether Areo is Enabled.</param>
    ''' <param name="AeroColor">Custome Aero Color.</param>
    ''' <returns>a color.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAeroAreaColor(ByVal Focused As Boolean, Optional ByVal AeroEnabled As Boolean = False, Optional ByVal AeroColor As Color = Nothing) As Color
        Return CommonTools.GetAeroAreaColor(Focused, AeroEnabled, AeroColor)
    End Function
    ''' <summary>
    ''' Gets a boolean value indication whether Mouse Cursor location is in aero area.
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <returns>a boolean value.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NowInAero() As Boolean
        Get
            ' True when the cursor is on glass. It is always True with full-sheet glass and always
            ' False with Aero off.
            Dim MousePc As Point = PointToClient(MousePosition)
            If IsOutsideMargins(MousePc, ClientSize) Then MousePc = Nothing : Return False
            MousePc = Nothing
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Gets a boolean value indication whether location is in aero area.
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <returns>a boolean value.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NowInAero(ByVal Location As Point) As Boolean
        Get
            If IsOutsideMargins(Location, ClientSize) Then Return False
            Return True
        End Get
    End Property
    Public Sub AddMovableControl(ByVal Control As Control)
        AddHandler Control.MouseDown, AddressOf Movable_MouseDown
    End Sub
    Public Sub AddAeroMovableControl(ByVal Control As Control)
        AddHandler Control.MouseDown, AddressOf AeroMovable_MouseDown
    End Sub
    Public Sub AddAeroMarginMovableControl(ByVal Control As Control)
        AddHandler Control.MouseDown, AddressOf AeroMarginMovable_MouseDown
    End Sub
    Public Sub AddAeroOrBasicMovableControl(ByVal Control As Control)
        AddHandler Control.MouseDown, AddressOf AeroOrBasicMovable_MouseDown
    End Sub
    Public Sub RemoveMovableControl(ByVal Control As Control)
        RemoveHandler Control.MouseDown, AddressOf Movable_MouseDown
    End Sub
    Public Sub RemoveAeroOrBasicMovableControl(ByVal Control As Control)
        RemoveHandler Control.MouseDown, AddressOf AeroOrBasicMovable_MouseDown
    End Sub
    Public Sub RemoveAeroMovableControl(ByVal Control As Control)
        RemoveHandler Control.MouseDown, AddressOf AeroMovable_MouseDown
    End Sub
    Public Sub RemoveAeroMarginMovableControl(ByVal Control As Control)
        RemoveHandler Control.MouseDown, AddressOf AeroMarginMovable_MouseDown
    End Sub
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            ' With StartupActive False, the form is shown without taking activation.
            Return Not StartupActive
        End Get
    End Property
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim Windows As System.Windows.Forms.CreateParams = MyBase.CreateParams
            If CloseBox Then
                Windows.ClassStyle = Windows.ClassStyle
            Else

                ' Adds the class style bit only when CloseBox is False.
                Windows.ClassStyle = Windows.ClassStyle Or &H200
            End If
            Return Windows
        End Get
    End Property
#End Region
#Region "Blends"
    Private Function EnableBlends(ByVal ColorIn As Color()) As Color()
        If Enabled Then Return ColorIn
        Dim ColOut As New List(Of Color)
        For Each cln As Color In ColorIn
            ' Weighted grey, 0.3 R + 0.59 G + 0.11 B. (200,100,50) gives 124.5, which CInt rounds
            ' to 124. Alpha is kept.
            Dim GreyNum As Integer = CInt((cln.R * 0.3) + (cln.G * 0.59) + (cln.B * 0.11))
            ColOut.Add(Color.FromArgb(cln.A, GreyNum, GreyNum, GreyNum))
        Next
        Return ColOut.ToArray
    End Function
#End Region
#Region "Paint"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If GradientEnabled Then
            Dim Options As New GradientOptions
            With Options
                .Enabled = Enabled
                .GradientAngel = GradientAngel
                .GradientMode = GradientMode
                .UseGradientMode = UseGradientMode
                .GradientType = GradientType.Radial
            End With
            ' With background controls listed, the gradient fills only their rectangles. Otherwise
            ' it fills the whole client area.
            If BackgroundControl IsNot Nothing AndAlso BackgroundControl.Length > 0 Then
                For Each c As Control In BackgroundControl
                    Dim rc As New Rectangle(GetActualLocation(c), c.ClientSize)
                    GradientBlend.DrawGradient(e.Graphics, BackgroundGradient, rc, Options)
                Next
            Else
                Dim rs = ClientRectangle
                GradientBlend.DrawGradient(e.Graphics, BackgroundGradient, rs, Options)
            End If
        End If
        RefreshFrame(e.Graphics)
        MyBase.OnPaint(e)
    End Sub
    Private Sub RefreshFrame(ByVal Graphics As Graphics)
        If IsEtendingFrameInNonAero Then
            Graphics.FillRectangles(New SolidBrush(CurrentCaptionColor), AeroMargins.ToRectangles(Me))
        End If
    End Sub
    ''' <summary>
    ''' Gets Aero Area.
    ''' </summary>
    ''' <value>Returns a <see cref="[Rectangle]">Rectangle</see>.</value>
    ''' <returns>Returns a <see cref="[Rectangle]">Rectangle</see>.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AeroArea() As Rectangle()
        Get
            Return AeroMargins.ToRectangles(Me)
        End Get
    End Property
#End Region

#Region " System menu, icon, caption bar "
    Private _CaptionBarRenderMode As CaptionBarStates = CaptionBarStates.AutoSet
    ''' <summary>
    ''' Mode of drawing caption bar (Force active).
    ''' </summary>
    ''' <value>a <seealso href="CaptionBarStates">CapatinBarStates</seealso>.Default value is <seealso cref="CaptionBarStates.AutoSet">AutoSet</seealso>.</value>
    ''' <returns>a <seealso href="CaptionBarStates">CapatinBarStates</seealso>.</returns>
    ''' <remarks>Default value->AutoSet.</remarks>
    <Category("Window Style"), DefaultValue(GetType(CaptionBarStates), "AutoSet"), Description("Mode of drawing caption bar (Force active).")> _
    Public Overridable Property CaptionBarRenderMode() As CaptionBarStates
        Get
            Return _CaptionBarRenderMode
        End Get
        Set(ByVal value As CaptionBarStates)
            _CaptionBarRenderMode = value
        End Set
    End Property
#End Region
#Region " After Load "
    Public Sub New()
        ' Runs before InitializeComponent, so visual styles are on before this form creates any
        ' handle.
        Application.EnableVisualStyles()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Private EndFadeStarted As Boolean = False
    Public Sub SetWindowThemeAttributes(ByVal Attributes As AeroAPIs.WTNCA)
        If WindowsAeroEnabled = False Then Return

        Dim Options As New AeroAPIs.WTA_OPTIONS
        Options.dwFlags = Attributes
        Options.dwMask = AeroAPIs.WTNCA.VALIDBITS

        AeroAPIs.SetWindowThemeAttribute(Handle, AeroAPIs.WINDOWTHEMEATTRIBUTETYPE.WTA_NONCLIENT, _
                                         Options, Marshal.SizeOf(GetType(AeroAPIs.WTA_OPTIONS)))
    End Sub
    Private Sub HyperAero_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RealShow = True
        Icon = RealIcon
        If Me.DesignMode Then
            Me.Opacity = 100
            Return
        End If
        ' Kept at 0 until VisibleChanged sets the start opacity, so the form is not seen at its
        ' final place before the animation.
        Opacity = 0
        UpdateRealTop()
        If TurnGradientEnablev = True Then TurnGradientTimer.Enabled = True
        ' Captures the designer background image before ResetAeroBackground clears it. The
        ' Aero-disabled handler restores it from here.
        RealBackGroundImage = BackgroundImage
        ResetAeroBackground()
        If AeroEnabled Then
            ReShowLabels()
        End If

        If WindowsAeroEnabled = False Then
            RaiseEvent AeroEffectDisabled(Me, New EventArgs)
        End If
    End Sub
    Public Overridable Sub ReShowLabels()
        ' Clears the list and rescans every label, nested ones included, through ShowLabel.
        If AutoShowLabels Then
            Labels = New Label() {}
            ShowAllLabels()
        End If
    End Sub
    ''' <summary>
    ''' Fade-in step. Opacity climbs by SpeedOfFade2 until it reaches RealOpacity. With 0 → 1 in
    ''' steps of 0.04, that takes 25 ticks.
    ''' </summary>
    Private Sub FadeInTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FadeInTimer.Tick

        If Me.DesignMode Then Return
        If Opacity >= RealOpacity Then
            FadeInTimer.Enabled = False
            ' AfterStartAnimationFinish is raised once, by whichever of FadeInTimer and SlideInTimer
            ' stops last.
            If SlideInTimer.Enabled Then Return
            RaiseEvent AfterStartAnimationFinish(Me)
        Else
            Opacity = Opacity + SpeedOfFade2
        End If
    End Sub

    ''' <summary>
    ''' Slide-in step. Top moves up by SpeedOfSlide2 until it is at RealTop; the last step stops
    ''' there.
    ''' </summary>
    Private Sub SlideInTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SlideInTimer.Tick
        If Me.DesignMode Then Return
        If Top <= RealTop Then
            SlideInTimer.Enabled = False
            If FadeInTimer.Enabled Then Return
            RaiseEvent AfterStartAnimationFinish(Me)
        Else
            Top = Math.Max(Top - SpeedOfSlide2, RealTop)
        End If
    End Sub
    ''' <summary>
    ''' Drives the end animation. Slide moves the form down by SpeedOfSlide2 per tick. Fade hands
    ''' over to EndFadeTimer at once. Every other mode slides down and fades out together.
    ''' </summary>
    Private Sub EndTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndTimer.Tick
        If Me.DesignMode Then Return
        FadeInTimer.Enabled = False
        ' After the first tick, EndTimer runs at FadeInterval, which is 100 minus SpeedOfFade.
        EndTimer.Interval = FadeInterval
        Select Case EndAnimationMode
            Case AnimationMode.Slide
                ' The slide ends and the form closes once Top reaches screen height minus 2.
                If Me.Top >= My.Computer.Screen.Bounds.Height - 2 Then
                    EndTimer.Enabled = False
                    RealClose = True
                    Me.Close()
                    Return
                End If
                Me.Top += SpeedOfSlide2
            Case AnimationMode.Fade
                EndFadeTimer.Enabled = True
                EndTimer.Enabled = False
            Case Else
                ' EndFadeStarted is set by the first EndFadeTimer tick, so EndFadeTimer is started only
                ' once while the slide goes on.
                If Not EndFadeStarted Then EndFadeTimer.Enabled = True
                If Me.Top >= My.Computer.Screen.Bounds.Height - 2 Then
                    EndTimer.Enabled = False
                    Return
                End If
                Me.Top += SpeedOfSlide2
        End Select
    End Sub
    Protected Property RealClose() As Boolean
        Get
            Return _RealClose
        End Get
        Set(ByVal value As Boolean)
            _RealClose = value
        End Set
    End Property
    Private _RealClose As Boolean = False
    Private RealHide As Boolean = False
    Private RealShow As Boolean = True
    ''' <summary>
    ''' Does Animation Used if Visible = False or Form closing?
    ''' </summary>
    Private AnimationVisible As Boolean = True
    ''' <summary>
    ''' Hides rather than closes when the last hide came through Visible = False (AnimationVisible
    ''' is False). The closing animation ends with Me.Close(), and inside this class that call
    ''' resolves to this overload. So a hide plays the full end animation and then really hides,
    ''' instead of destroying the form.
    ''' </summary>
    Public Overloads Sub Close()
        If Not AnimationVisible Then
            ' RealHide must be True before Visible changes, so HyperAero_VisibleChanged does not
            ' treat this as another animated hide.
            RealHide = True
            Me.Visible = False
            ' RealShow is set back to True only after Visible = False has raised VisibleChanged. At
            ' that moment RealShow is still False, so HyperAero_VisibleChanged returns without
            ' starting the opening animation. The next Show then animates normally.
            RealShow = True
            EndTimer.Enabled = False
            EndFadeTimer.Enabled = False
            RealClose = False
        Else
            MyBase.Close()
        End If
    End Sub
    Public Overloads Sub Show(Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing)
        RealShow = True
        EndTimer.Enabled = False
        EndFadeTimer.Enabled = False
        If Not Owner Is Nothing Then
            MyBase.Show(Owner)
        Else
            MyBase.Show()
        End If
    End Sub
    ''' <summary>
    ''' Each tick takes SpeedOfEndFade off the opacity. With 1.0 and 0.2, that gives 5 ticks before
    ''' the form reaches 0 and closes for real.
    ''' </summary>
    Private Sub EndFadeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndFadeTimer.Tick
        If Me.DesignMode Then Return
        EndFadeStarted = True
        If Me.Opacity <= 0 Then
            EndTimer.Enabled = False
            EndFadeStarted = False
            ' RealClose must be True before Close so HyperAero_FormClosing lets the close through
            ' instead of restarting EndTimer.
            RealClose = True
            Me.Close()
        Else
            Me.Opacity = Me.Opacity - SpeedOfEndFade
        End If
    End Sub
    ''' <summary>
    ''' One-shot timer, enabled again on each show. Its intervals replace the ones
    ''' HyperAero_VisibleChanged just set from FadeInterval. With the defaults SpeedOfSlide2 = 6 and
    ''' SpeedOfSlide = 1, this gives EndFadeTimer 18 ms, FadeInTimer 6 ms and SlideInTimer 1 ms.
    ''' </summary>
    Private Sub IntervalTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntervalTimer.Tick
        If Me.DesignMode Then Return
        EndFadeTimer.Interval = SpeedOfSlide2 * 3
        FadeInTimer.Interval = SpeedOfSlide2
        SlideInTimer.Interval = SpeedOfSlide
        IntervalTimer.Enabled = False
    End Sub
    Dim TurningBackward As Boolean
    ' Draw new gradient.
    Private Sub TurnGradientTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TurnGradientTimer.Tick
        ' A GradientMode set through its property is first turned into a start angle. After that
        ' the angle animates freely and UseGradientMode stays False.
        If UseGradientMode = True Then
            Select Case GradientMode
                Case System.Drawing.Drawing2D.LinearGradientMode.Vertical
                    GradientAngel = 90
                Case System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
                    GradientAngel = 45
                Case System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
                    GradientAngel = -230
                Case System.Drawing.Drawing2D.LinearGradientMode.Horizontal
                    GradientAngel = 0
            End Select
        End If
        UseGradientMode = False
        ' The direction flips only when the angle lands exactly on 361 or -361. Whether it does
        ' depends on the start angle and the step.
        If GradientAngelv = 361 Then
            TurningBackward = True
        ElseIf GradientAngelv = -361 Then
            TurningBackward = False
        End If
        If TurningBackward = True Then
            GradientAngelv = GradientAngelv - SpeedOfTurnGradient2
        Else
            GradientAngelv = GradientAngelv + SpeedOfTurnGradient2
        End If
        Me.Invalidate()
    End Sub
#End Region
#Region " Closing "
    ''' <summary>
    ''' Occurs after Form Closing Animation finish.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Behavior"), Description("Occurs after Form Closing Animation finish.")> _
    Public Event RealClosing(ByVal Sender As Object, ByRef e As FormClosingEventArgs)
    ''' <summary>
    ''' Occurs before Form Closing Event called.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Behavior"), Description(" Occurs before Form Closing Event called.")> _
    Public Event BeforeFormClosing(ByVal Sender As Object, ByVal e As CancelEventArgs)
    ''' <summary>
    ''' The first close is always cancelled and turned into the end animation. The close only goes
    ''' through once a timer has set RealClose = True and called Close again. BeforeFormClosing can
    ''' cancel before any timer is touched.
    ''' </summary>
    Private Sub HyperAero_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DesignMode Then Return
        Dim ca As New CancelEventArgs
        RaiseEvent BeforeFormClosing(Me, ca)
        If ca.Cancel = True Then e.Cancel = True : Return
        FadeInTimer.Enabled = False
        SlideInTimer.Enabled = False
        If Not RealClose Then
            ' The 1 ms interval makes the first EndTimer tick come at once. EndTimer_Tick then sets its
            ' own interval to FadeInterval.
            EndTimer.Enabled = True
            EndTimer.Interval = 1
            e.Cancel = True
        Else
            FadeInTimer.Enabled = False
            SlideInTimer.Enabled = False
            EndTimer.Enabled = False
            EndFadeTimer.Enabled = False
            TurnGradientTimer.Enabled = False
            IntervalTimer.Enabled = False
            RaiseEvent RealClosing(sender, e)
        End If
        ' RealClose is cleared on every pass, including a cancelled one. It must be set to True
        ' again right before each Close that is meant to go through.
        Me.RealClose = False
    End Sub

#End Region
#Region " Control Method "
    Public Function SelectControl(ByVal Name As String) As Object
        Dim ctr As Control
        ' Depth-first, so the first control with the name wins, a parent before its children.
        For Each ctr In Me.Controls
            If ctr.Name = Name Then
                Return ctr
            End If
            If ctr.Controls.Count > 0 Then
                Dim Found As Control = SelectControlInCollection(Name, ctr.Controls)
                If Found IsNot Nothing Then Return Found
            End If
        Next
        Return Nothing
    End Function
    Public Function SelectControlInCollection(ByVal Name As String, ByRef Collection As Control.ControlCollection) As Object
        Dim ctr As Control
        For Each ctr In Collection
            If ctr.Name = Name Then
                Return ctr
            End If
            If ctr.Controls.Count > 0 Then
                Dim Found As Object = SelectControlInCollection(Name, ctr.Controls)
                If Found IsNot Nothing Then Return Found
            End If
        Next
        Return Nothing
    End Function
    Private Sub ShowAllLabels()
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            If TypeOf ctrl Is Label Then
                Me.ShowLabel(CType(ctrl, Label))
            End If
            If ctrl.Controls.Count > 0 Then ShowLabelsInCollection(ctrl.Controls)
        Next
    End Sub
    Private Sub ShowLabelsInCollection(ByRef Collection As Control.ControlCollection)
        Dim ctrl As Control
        For Each ctrl In Collection
            If TypeOf ctrl Is Label Then
                ShowLabel(CType(ctrl, Label))
            End If
            If ctrl.Controls.Count > 0 Then ShowLabelsInCollection(ctrl.Controls)
        Next
    End Sub
    ''' <summary>
    ''' Get a type controls as Microsoft.VisualBasic.Collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetsATypeAsCollection(Of T As {Control})() As Collection
        Return GetATypeAsCollection(Of T)(Me)
    End Function
    ''' <summary>
    ''' Get a type controls as Microsoft.VisualBasic.Collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetATypeAsCollection(Of T As Control)(ByVal Control As Control) As Collection
        Dim Controls As New Collection
        Dim ctrl As Control
        For Each ctrl In Control.Controls
            If TypeOf ctrl Is T Then
                Controls.Add(ctrl)
            End If
            If ctrl.Controls.Count > 0 Then HelperGetAType(Of T)(Control, Controls, ctrl.Controls)
        Next
        Return Controls
    End Function
    ''' <summary>
    ''' <see cref="GetATypeAsCollection(Of T)">GetATypeAsCollection</see> and return array.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetAType(Of T As {Control})() As T()
        Return GetAType(Of T)(Me)
    End Function
    ''' <summary>
    ''' <see cref="GetATypeAsCollection(Of T)">GetATypeAsCollection</see> and return array.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetAType(Of T As Control)(ByVal Control As Control) As T()
        Dim Controls As Collection = GetATypeAsCollection(Of T)(Control)
        ' Collection is 1-based, so item i goes into slot i - 1. No match gives an empty array.
        Dim Ts(Controls.Count - 1) As T
        For i As Integer = 1 To Controls.Count
            Ts(i - 1) = Controls.Item(i)
        Next
        Return Ts
    End Function
    Private Shared Sub HelperGetAType(Of T)(ByVal Control As Control, ByRef Returned As Collection, ByRef Collection As Control.ControlCollection)
        Dim ctrl As Control
        For Each ctrl In Collection
            If TypeOf ctrl Is T Then
                Returned.Add(ctrl)
            End If
            If ctrl.Controls.Count > 0 Then HelperGetAType(Of T)(Control, Returned, ctrl.Controls)
        Next
    End Sub
    ''' <summary>
    ''' Creates an array of the specified type and elements.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function CreateArray(Of T)(ByVal ParamArray Array As T()) As T()
        Return Array
    End Function
#End Region
#Region " Power and Misc "
    ''' <summary>
    ''' Shutdown computer after some time.
    ''' </summary>
    ''' <param name="Wait">Time to Shutdown.0->Do Shutdown now,other->cancel previous shutdown and Shutdown after that time.</param>
    ''' <remarks>This command start a command line window for a short time.</remarks>
    Public Shared Sub ShutDown(Optional ByVal Wait As Integer = 0)
        ' Str puts a leading space before non-negative numbers, so Wait = 30 gives "-t 30". A
        ' negative Wait gives "-t-5".
        Shell("Shutdown -s -f -t" & Str(Wait), AppWinStyle.Hide)
    End Sub
    ''' <summary>
    ''' ReStart computer after some time.
    ''' </summary>
    ''' <param name="Wait">Time to ReStart.0->Do ReStart now,other->cancel previous ReStart and ReStart after that time.</param>
    ''' <remarks>This command start a command line window for a short time.</remarks>
    Public Shared Sub Restart(Optional ByVal Wait As Integer = 0)
        Shell("Shutdown -r -f -t" & Str(Wait), AppWinStyle.Hide)
    End Sub
    ''' <summary>
    ''' LogOff current user.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub LogOff()
        Process.Start("Logoff.exe")
    End Sub
    ''' <summary>
    ''' Hibernate computer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Hibernate()
        ' Hibernate forces the transition and disables wake events. StandBy forces it but leaves
        ' wake events on.
        Application.SetSuspendState(PowerState.Hibernate, True, True)
    End Sub
    ''' <summary>
    ''' StandBy computer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub StandBy()
        Application.SetSuspendState(PowerState.Suspend, True, False)
    End Sub
    ''' <summary>
    ''' Cancel TurnOff computer after some time.
    ''' </summary>
    ''' <param name="Wait">Time to Cancel.</param>
    ''' <remarks></remarks>
    Public Shared Sub CancelTurnOff(Optional ByVal Wait As Integer = 0)
        Shell("Shutdown -a -f -t" & Str(Wait), AppWinStyle.Hide)
    End Sub
    ''' <summary>
    ''' Get a value indication whether battery is plugged in.
    ''' </summary>
    ''' <value>a boolean value.</value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PowerPluggedIn() As Boolean
        Get
            If SystemInformation.PowerStatus.PowerLineStatus = PowerLineStatus.Online Then Return True Else Return False
        End Get
    End Property
    ''' <summary>
    ''' Get battery life percent. 
    ''' </summary>
    ''' <value>a value betwen 0 to 1.</value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property BatteryLifePercent() As Single
        Get
            Return SystemInformation.PowerStatus.BatteryLifePercent
        End Get
    End Property
    ''' <summary>
    ''' Gets current username.
    ''' </summary>
    ''' <value>current username.</value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property UserName() As String
        Get
            Return SystemInformation.UserName
        End Get
    End Property
    ''' <summary>
    ''' Gets Battery charge status.
    ''' </summary>
    ''' <value>A member of <see cref="BatteryChargeStatus">BatteryChargeStatus</see> .</value>
    ''' <returns>Battery Status.</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property BatteryChargeStatus() As BatteryChargeStatus
        Get
            Return SystemInformation.PowerStatus.BatteryChargeStatus
        End Get
    End Property
    ''' <summary>
    ''' Lock computer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub LockSystem()
        Shell("rundll32 user32.dll,LockWorkStation", AppWinStyle.NormalFocus)
    End Sub
    Private WithEvents ResetWorker As BackgroundWorker 'For Reset AeroBackground
#End Region
#Region " Shown "
    Private COLOR_ACTIVECAPTION As Integer = 2
    Private COLOR_GRADIENTACTIVECAPTION As Integer = 27
    Public Declare Function GetSysColor Lib "user32" (ByVal nIndex As Integer) As Integer

    Private Sub HyperAero_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.DesignMode Then Return
        If AutoAeroChange AndAlso Me.Visible = True Then
            ' The worker waits 300 ms and then resets the glass. It runs on every show while
            ' AutoAeroChange is True.
            ResetWorker = New BackgroundWorker
            ResetWorker.RunWorkerAsync()
            ResetWorker.Dispose()
        End If
        ' Setting Visible = False from outside plays the end animation. The form is made visible
        ' again at once, EndTimer starts with a 1 ms interval, and the real hide happens later through
        ' the Close overload.
        If Not Me.Visible And Not RealHide Then
            AnimationVisible = False
            EndTimer.Interval = 1
            EndTimer.Enabled = True
            ' RealShow must be False before Visible = True. The nested VisibleChanged then falls
            ' through to the final Else instead of replaying the opening animation.
            RealShow = False
            Me.Visible = True
        ElseIf RealShow = True Then
            AnimationVisible = True
            RealHide = False
            UpdateRealTop()
            Dim sp As New Media.SoundPlayer
            Select Case StartSoundMode
                Case SoundMode.InformationSound
                    My.Computer.Audio.Stop()
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
                Case SoundMode.ErrorSound
                    My.Computer.Audio.Stop()
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
                Case SoundMode.AlarmSound
                    My.Computer.Audio.Stop()
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                Case SoundMode.CustomSound
                    ' CustomSound and CustomSoundLocation throw during the show when their source
                    ' is missing.
                    If CustomSound Is Nothing Then Throw New ArgumentNullException("CustomSound")
                    sp.Stream = CustomSound
                    sp.Load()
                    sp.Stop()
                    sp.Play()
                Case SoundMode.CustomSoundLocation
                    If My.Computer.FileSystem.FileExists(CustomSoundLocation) = False Then
                        Throw New IO.FileNotFoundException("Custom sound location doesn't exist.", CustomSoundLocation)
                    End If
                    sp.SoundLocation = CustomSoundLocation
                    sp.Load()
                    sp.Stop()
                    sp.Play()
            End Select
            SlideInTimer.Enabled = True
            FadeInTimer.Enabled = True
            IntervalTimer.Enabled = True
            ' The start position depends on the mode. ShortSlideFade places the form with its top
            ' Height - 20 px above the screen bottom, so a 300 px form on a 768 px screen starts
            ' at 488 and slides up to RealTop. LongSlideFade starts just below the screen.
            Me.Opacity = BeforeFadeOpacity
            Select Case StartAnimationMode
                Case AnimationMode.ShortSlideFade
                    Me.Top = My.Computer.Screen.Bounds.Height - (Me.Height - 20)
                Case AnimationMode.LongSlideFade
                    Me.Top = My.Computer.Screen.Bounds.Height
                Case AnimationMode.Fade
                    SlideInTimer.Enabled = False
                    Me.Top = RealTop
                Case AnimationMode.Slide
                    FadeInTimer.Enabled = False
                    Me.Opacity = RealOpacity
                    Me.Top = My.Computer.Screen.Bounds.Height
                Case AnimationMode.None
                    Opacity = RealOpacity
                    FadeInTimer.Enabled = False
                    Me.Top = RealTop
            End Select
            Select Case StartLocation
                Case LocationMode.Right
                    Me.Left = My.Computer.Screen.Bounds.Width - (Me.Width + 50)
                Case LocationMode.Left
                    Me.Left = 50
                Case LocationMode.Center
                    ' Centered, then moved 50 px left. A 1366 px screen and a 300 px form give
                    ' 483.
                    Me.Left = (My.Computer.Screen.Bounds.Width / 2) - (Me.Width / 2 + 50)
            End Select
            EndFadeTimer.Interval = FadeInterval * 3
            FadeInTimer.Interval = FadeInterval
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' With CenterScreen, Top centers the form on the primary screen: a 768 px screen and a 300 px
    ''' form give 234. CenterParent centers on ParentForm, or on Owner for a top-level form; with
    ''' neither, and with other start positions, RealTop is left unchanged.
    ''' </summary>
    Public Sub UpdateRealTop()
        If StartPosition = FormStartPosition.CenterScreen Then _
            RealTop = My.Computer.Screen.Bounds.Height / 2 - Me.Height / 2
        Dim CenterForm As Form = If(ParentForm, Owner)
        If StartPosition = FormStartPosition.CenterParent AndAlso CenterForm IsNot Nothing Then _
            RealTop = CenterForm.Top + CenterForm.Height / 2 - Me.Height / 2
    End Sub
    Private Sub ResetWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ResetWorker.DoWork
        ' Any failing statement in this handler is skipped, so a failed reset does not surface.
        ' The reset itself runs on the form's thread.
        On Error Resume Next
        System.Threading.Thread.Sleep(300)
        Invoke(New MethodInvoker(AddressOf ResetAeroBackground))
    End Sub
#End Region
#Region " Back Ground And Background Paint "
    Private Sub HyperAero_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If DragForm Then DragMove()
    End Sub

    Private Sub HyperAero_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Visible = True Then Me.Invalidate(AeroMargins(Me))
        ' A resize while an exclusion is active returns the form to full-sheet glass, because
        ' ResetAeroBackground clears the exclusion.
        If ExceptAeroEnabled Then ResetAeroBackground()
    End Sub
    ''' <summary>
    ''' Does not use.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsEtendingFrameInNonAero() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Sub HyperAero_PaintNonClientArea(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.PaintNonClientArea
        If IsEtendingFrameInNonAero AndAlso Not IsBasicTheme AndAlso Me.Visible = True Then
            Dim rectNC As New Rectangle(New Point(3, 5), New Size(Me.Width - (CaptionButtonSize.Width * 3) - 2, CaptionHeight))
            Dim gradientBrushCaptionNC As _
          New System.Drawing.Drawing2D.LinearGradientBrush(rectNC, Color.Transparent, Color.FromArgb(255, CurrentCaptionColor), Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(gradientBrushCaptionNC, rectNC)
            Dim rect1 As New Rectangle(0, CaptionHeight, 5, Height - CaptionHeight)
            Dim gbcap1 As _
             New Drawing2D.LinearGradientBrush(rect1, Color.Transparent, Color.FromArgb(255, CurrentCaptionColor), Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(gbcap1, rect1)
            Dim rect2 As New Rectangle(Width - 5, 0, 5, Height)
            Dim gbcap2 As _
               New Drawing2D.LinearGradientBrush(rect2, Color.FromArgb(255, CurrentCaptionColor), Color.Transparent, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(gbcap2, rect2)
            Dim rect11 As New Rectangle(New Point(0, Height - 4), New Size(Width, 3))
            Dim gbcap11 As _
              New Drawing2D.LinearGradientBrush(rect11, Color.Transparent, Color.FromArgb(255, CurrentCaptionColor), Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(gbcap11, rect11)

        End If
    End Sub
    Public ReadOnly Property CaptionHeight() As Integer
        Get
            If FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow OrElse FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow Then Return SystemInformation.ToolWindowCaptionHeight Else Return SystemInformation.CaptionHeight
        End Get
    End Property
    Public ReadOnly Property CaptionButtonSize() As Size
        Get
            If FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow OrElse FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow Then Return SystemInformation.ToolWindowCaptionButtonSize Else Return SystemInformation.CaptionButtonSize
        End Get
    End Property
    Friend ReadOnly Property CurrentCaptionColor() As Color
        Get
            If Visible = False OrElse DesignMode Then Return SystemColors.ActiveCaption
            If IsEtendingFrameInNonAero AndAlso Not IsBasicTheme Then
                Dim sCap As New ScreenCapture
                Dim MainCap As Bitmap = sCap.CaptureWindow(Handle)
                Return MainCap.GetPixel(5, CaptionHeight - (If(Not FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow AndAlso Not FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow, 10, 4)))
            Else
                Return GetAeroAreaColor(Color.Transparent)
            End If

        End Get
    End Property
#End Region
#Region " Shown "

    ''' <summary>
    ''' Runs on activation, deactivation and first show, scheduling InvalidateNonClientArea through
    ''' CallAfter.AfterThat with 500 and no arguments.
    ''' </summary>
    Private Sub HyperAero_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown, Me.Deactivate
        Dim c As New CallAfter
        c.AfterThat(500, New EasyAction(AddressOf InvalidateNonClientArea), New Object() {})
    End Sub

#End Region
#Region " Types "
    Friend Class HookWindow
        Inherits NativeWindow

        Public Event MessageArrived(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ColorChanged()

        Private Const WM_DWMCOMPOSITIONCHANGED As Integer = 798
        Private Const WM_DWMNCRENDERINGCHANGED As Integer = 799
        Private Const WM_DWMCOLORIZATIONCOLORCHANGED As Integer = 800

        ''' <summary>
        ''' Gives the listener its own handle, so the DWM notifications arrive here
        ''' whatever the state of the form's handle.
        ''' </summary>
        Public Sub New()
            ' An empty caption rather than none: Mono's CreateHandle cannot take a missing caption.
            Dim cp As New CreateParams With {.Caption = ""}
            CreateHandle(cp)
        End Sub

        <DebuggerStepThrough()> _
        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Composition or rendering changes become AeroEffectEnabled or AeroEffectDisabled,
            ' chosen from the current composition state.
            If m.Msg = WM_DWMCOMPOSITIONCHANGED OrElse m.Msg = WM_DWMNCRENDERINGCHANGED Then
                RaiseEvent MessageArrived(Me, New EventArgs)
            End If
            If m.Msg = WM_DWMCOLORIZATIONCOLORCHANGED Then
                RaiseEvent ColorChanged()
            End If
            MyBase.WndProc(m)
        End Sub
    End Class

    Private Delegate Sub EasyAction()

    Public Enum AnimationMode As Integer
        None = 0
        ShortSlideFade = 1
        LongSlideFade = 2
        Slide = 3
        Fade = 4
    End Enum

    Public Enum LocationMode As Integer
        None = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    ''' <summary>
    ''' Base draws glow text on the form surface. Parent draws in each label's parent Paint.
    ''' ParentWithClearPainting also clears the glow rectangle first.
    ''' </summary>
    Public Enum RenderMode As Integer
        Base = 0
        Parent = 1
        ParentWithClearPainting = 2
    End Enum

    Public Enum SoundMode As Integer
        None = 0
        ErrorSound = 1
        InformationSound = 2
        AlarmSound = 3
        CustomSound = 4
        CustomSoundLocation = 5
    End Enum
#End Region
End Class
