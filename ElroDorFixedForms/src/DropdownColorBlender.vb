Imports System.ComponentModel
Imports System.Windows.Forms.Design

''' <summary>
''' The drop-down that BlendTypeEditor shows in a property grid to edit a GradientBlend. It shows
''' a copy of the blend's colours and points in a grid of its own; each change the user makes
''' there hands a new GradientBlend to GradientSaver, which writes it to the edited component.
''' </summary>
Friend Class DropdownColorBlender
    Inherits UserControl

    Private WithEvents BlendGrid As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False, .HelpVisible = False}
    Private Edited As GradientBlend

    Public Property Editor As BlendTypeEditor
    Public Property Context As ITypeDescriptorContext
    Public Property OldGradient As GradientBlend
    Public ReadOnly Property GradientSaver As New BlendSaver With {.Parent = Me}

    ''' <summary>
    ''' Built with the editor service that drops it down. The grid writes each edit back as it is
    ''' made, so the drop-down needs nothing more of the service.
    ''' </summary>
    Public Sub New(ByVal EditorService As IWindowsFormsEditorService)
        Size = New Size(250, 200)
        Controls.Add(BlendGrid)
    End Sub

    ''' <summary>
    ''' Shows copies of the blend's colours and points for editing, so the blend itself stays as
    ''' it was until the user changes something.
    ''' </summary>
    Public Sub LoadABlend(ByVal Blend As GradientBlend)
        Edited = New GradientBlend(CType(Blend.iColor.Clone, Color()), CType(Blend.iPoint.Clone, Single()))
        BlendGrid.SelectedObject = Edited
    End Sub

    Private Sub BlendGrid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles BlendGrid.PropertyValueChanged
        GradientSaver.ColorBlend = New GradientBlend(Edited.iColor, Edited.iPoint)
    End Sub

    ''' <summary>
    ''' Writes the new blend to the edited component's property, so the form repaints at once.
    ''' </summary>
    Friend Sub UpdateSource()
        CallByName(Context.Instance, Editor.PropertyName, CallType.Set, GradientSaver.ColorBlend)
    End Sub
End Class
