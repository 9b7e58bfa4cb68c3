' Stores gradients as paired colour and position arrays, draws them, and gives the property grid a
' drop-down editor and a preview swatch for them. DrawGradient combines a GradientBlend with
' GradientOptions into a GDI+ ColorBlend. It fills the bounds either with a linear brush or with
' an elliptical path gradient, and turns the colours grey when the options are disabled.
' BlendTypeEditor reads the current blend from the selected component by property name and loads
' it into a DropdownColorBlender. It shows the drop-down and returns the edited blend, or the
' original one if no edit was made. BlendSaver notifies its parent drop-down whenever a different
' blend object is assigned to it.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Security

Friend Class BlendSaver
    Friend Property Parent As DropdownColorBlender
    Public Property ColorBlend As GradientBlend
        Get
            Return ColorBlendv
        End Get
        Set
            ' The comparison is by reference, so assigning the same instance again, even after
            ' changing its arrays, does not call UpdateSource; Parent must be set before the first
            ' change.
            Dim Changed As Boolean = Value IsNot ColorBlendv
            ColorBlendv = Value
            If Changed Then Parent.UpdateSource()
        End Set
    End Property
    Private ColorBlendv As GradientBlend
End Class
''' <summary>
''' iColor and iPoint are used together as a GDI+ ColorBlend, so they need equal lengths and
''' positions that run from 0 to 1; otherwise, setting InterpolationColors throws.
''' </summary>
Public Class GradientBlend
    <Category("Appearance"), Description("The Color for the Point")>
    Public Property iColor As Color()
    <Category("Appearance"), Description("The Color for the Point")>
    Public Property iPoint As Single()

    Sub New()
    End Sub
    Sub New(Color As Color(), Pt As Single())
        iColor = Color
        iPoint = Pt
    End Sub
    Public Overrides Function ToString() As String
        Return "BlendItems"
    End Function
    Public Shared Sub DrawGradient(ByVal Graphics As Graphics, ByVal GradientBlend As GradientBlend, ByVal Bounds As Rectangle, ByVal Options As GradientOptions)
        ' A zero-size rectangle makes LinearGradientBrush throw, so it is widened to 1 here;
        ' Bounds is passed by value, so the caller's rectangle is unchanged.
        If Bounds.Width = 0 Then Bounds.Width = 1
        If Bounds.Height = 0 Then Bounds.Height = 1
        Dim GB As LinearGradientBrush
        If Options.UseGradientMode Then
            GB = New LinearGradientBrush(Bounds, Color.White, Color.White, Options.GradientMode) ' gradmode
        Else
            ' This angle is in degrees, measured clockwise from the x axis.
            GB = New LinearGradientBrush(Bounds, Color.White, Color.White, Options.GradientAngel) ' gradangel
        End If
        Dim CB As New ColorBlend
        CB.Colors = EnableBlends(GradientBlend.iColor, Options.Enabled)
        CB.Positions = GradientBlend.iPoint
        ' In the radial case, the linear brush GB is still created and disposed at the end, but it
        ' is never used to paint.
        If Options.GradientType = GradientType.Radial Then
            Dim P As GraphicsPath = New GraphicsPath()
            P.AddEllipse(Bounds)
            Dim PGB As New PathGradientBrush(P)
            With PGB
                ' This is the centre of the bounds; for example, Bounds (10,20,100,50) gives the
                ' point (60,45).
                .CenterPoint = New PointF(Bounds.X + Bounds.Width / 2, Bounds.Y + Bounds.Height / 2)
            End With
            PGB.InterpolationColors = CB
            ' The path brush paints only inside the ellipse, so the corners are filled first with
            ' the first blend colour, which is the one used at the ellipse's edge.
            Using SB As New SolidBrush(CB.Colors(0))
                Graphics.FillRectangle(SB, Bounds)
            End Using
            Graphics.FillRectangle(PGB, Bounds)
            PGB.Dispose()
            P.Dispose()
        Else
            GB.InterpolationColors = CB
            Graphics.FillRectangle(GB, Bounds)
        End If
        GB.Dispose()
    End Sub
    Private Shared Function EnableBlends(ByVal ColorIn As Color(), ByVal Enabled As Boolean) As Color()
        If Enabled Then Return ColorIn
        Dim ColorList As New List(Of Color)
        Dim GrayInt As Integer
        For Each c As Color In ColorIn
            ' The weights add up to 1, so the result stays within 0 to 255, and assigning the
            ' Double to an Integer rounds it; pure red gives 76.5, which rounds to 76, and alpha
            ' is kept.
            GrayInt = c.R * 0.3 + c.G * 0.59 + c.B * 0.11 ' convert to gray:get Bright method
            ColorList.Add(Color.FromArgb(c.A, GrayInt, GrayInt, GrayInt))
        Next
        Return ColorList.ToArray
    End Function
End Class
Public Class GradientOptions
    <Category("Appearance"),
     Description("set this or set gradient angel to change gradient angel."),
     DefaultValue(GetType(LinearGradientMode), "Horizontal")>
    Public Property GradientMode As LinearGradientMode
    <Category("Appearance"),
     DefaultValue(GetType(Single), "0"),
     Description("set this or set gradient mode to change gradient angel.")>
    Public Property GradientAngel As Single
    Public Property UseGradientMode As Boolean
    Public Property GradientType As GradientType
    Public Property Enabled As Boolean
End Class
Public Class BlendTypeEditor
    Inherits UITypeEditor
    ''' <summary>
    ''' This is Overridable so that a subclass can edit a differently named property, which
    ''' EditValue reads through CallByName.
    ''' </summary>
    Public Overridable ReadOnly Property PropertyName As String
        Get
            Return "BackgroundGradient"
        End Get
    End Property
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Without a context, the base class style is None, so no drop-down is shown.
        If Not context Is Nothing Then
            'used to set the editing style of the Property
            Return UITypeEditorEditStyle.DropDown
        Else
            Return MyBase.GetEditStyle(context)
        End If
    End Function
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Because of this, a failing statement lets execution carry on at the next one; for
        ' example, a failed CallByName leaves OldGradient unset.
        On Error Resume Next
        Dim service As IWindowsFormsEditorService
        If Not context Is Nothing And Not provider Is Nothing Then
            'access the property browser's UI display service,
            'which enables programmatic sizing and closing of 
            'the drop-down control
            service = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not service Is Nothing Then
                'create an object of the drop-down control class 
                'to display in the property grid
                Dim dropControl As New DropdownColorBlender(service)
                dropControl.Editor = Me
                'assign the Context to , so that the child Control classes
                'can use it to modify the properties of the Currently selected Control
                dropControl.Context = context
                ' This is a late-bound read of the property named by PropertyName on the component
                ' being edited.
                dropControl.OldGradient = CallByName(context.Instance, PropertyName, CallType.Get)
                With dropControl
                    .LoadABlend(dropControl.OldGradient)
                End With
                ' DropDownControl blocks until the drop-down closes, so the checks below see the
                ' final state of the edit.
                service.DropDownControl(dropControl)
                ' A blend held by GradientSaver takes priority; otherwise, the value that was read
                ' at the start is returned unchanged.
                If dropControl.GradientSaver.ColorBlend IsNot Nothing Then
                    Return dropControl.GradientSaver.ColorBlend
                Else
                    Return dropControl.OldGradient
                End If
            End If
        End If
        ' This is reached when there is no context, provider or editor service, and the base
        ' method returns value as it is.
        Return MyBase.EditValue(context, provider, value)
    End Function
    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        ' Returning True makes the grid call PaintValue to draw the swatch.
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        e.Graphics.FillRectangle(Brushes.White, e.Bounds)
        ' Cast the object as per the Source
        Dim GB As GradientBlend = CType(e.Value, GradientBlend) 'as standard
        ' An unset blend, or one with no colours or points yet, leaves the swatch white.
        If GB Is Nothing OrElse GB.iColor Is Nothing OrElse GB.iPoint Is Nothing Then Return
        ' The black end colours are replaced by the blend assigned through InterpolationColors.
        Using br As New LinearGradientBrush(e.Bounds, Color.Black, Color.Black, LinearGradientMode.Horizontal)
            br.InterpolationColors = New ColorBlend() With {
                .Colors = GB.iColor,
                .Positions = GB.iPoint}
            e.Graphics.FillRectangle(br, e.Bounds)
        End Using

    End Sub
End Class
