Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' BlendTypeEditor in a property grid: the drop-down it shows and what it writes back.
''' </summary>
Public Class BlendTypeEditorTests
    ''' <summary>
    ''' The property grid's side of the edit: it hands in the edited component and shows the
    ''' drop-down, where Edit plays the user's part.
    ''' </summary>
    Private Class Host
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        ''' <summary>
        ''' Returned as Instance: the object whose property is being edited.
        ''' </summary>
        Public Component As Object
        ''' <summary>
        ''' Run inside DropDownControl with the drop-down's grid; left as Nothing, the user changes
        ''' nothing.
        ''' </summary>
        Public Edit As Action(Of PropertyGrid)

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Component
            End Get
        End Property
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Offers only the editor service, answered by this host itself; any other service type
            ' gets Nothing.
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' The drop-down must hold exactly one PropertyGrid; Single throws otherwise.
            If Edit IsNot Nothing Then Edit(control.Controls.OfType(Of PropertyGrid).Single)
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        ''' <summary>
        ''' The remaining members are stubs, so the editor gets no container or property descriptor.
        ''' </summary>
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return DialogResult.None
        End Function
    End Class

    <Fact>
    Sub EditValueReturnsTheEditedBlendAndWritesItToTheComponent()
        Using Form As New HyperAero
            Dim Old = Form.BackgroundGradient
            Dim Context As New Host With {.Component = Form}
            Context.Edit = Sub(Grid)
                               ' The user sets the middle point in the grid.
                               Dim Shown = CType(Grid.SelectedObject, GradientBlend)
                               Shown.iPoint(1) = 0.25F
                               ' Calls the grid's protected OnPropertyValueChanged through
                               ' reflection to raise PropertyValueChanged as a real edit would,
                               ' with 0.5 as the old value.
                               GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                   Invoke(Grid, {New PropertyValueChangedEventArgs(Nothing, 0.5F)})
                           End Sub
            ' The host serves as both the descriptor context and the service provider.
            Dim Result = CType(New BlendTypeEditor().EditValue(Context, Context, Old), GradientBlend)
            ' The result is a new blend with the middle point at 0.25 and the colours copied. It
            ' is written to the form's BackgroundGradient, while Old still holds 0.5, so the
            ' editor edits a copy.
            Assert.NotSame(Old, Result)
            Assert.Equal(New Single() {0, 0.25F, 1}, Result.iPoint)
            Assert.Equal(Old.iColor, Result.iColor)
            Assert.Same(Result, Form.BackgroundGradient)
            Assert.Equal(0.5F, Old.iPoint(1))
        End Using
    End Sub

    <Fact>
    Sub PaintValueDrawsTheBlendAndLeavesAnUnsetOneWhite()
        Dim Bounds As New Rectangle(0, 0, 40, 10), Editor As New BlendTypeEditor
        Using Swatch As New Bitmap(40, 10), g = Graphics.FromImage(Swatch)
            ' A red-to-blue blend over 40 px leaves the left pixel strongly red and the right
            ' pixel strongly blue.
            Editor.PaintValue(New PaintValueEventArgs(Nothing, New GradientBlend({Color.Red, Color.Blue}, {0, 1}), g, Bounds))
            Assert.True(Swatch.GetPixel(0, 5).R > 200 AndAlso Swatch.GetPixel(39, 5).B > 200)
            ' Nothing and an empty GradientBlend both paint white. The pixel checked was red
            ' before, so white shows it was repainted.
            For Each Unset In {Nothing, New GradientBlend}
                Editor.PaintValue(New PaintValueEventArgs(Nothing, Unset, g, Bounds))
                Assert.Equal(Color.White.ToArgb, Swatch.GetPixel(0, 5).ToArgb)
            Next
        End Using
    End Sub

    <Fact>
    Sub EditValueReturnsTheOldBlendWhenNothingChanged()
        Using Form As New HyperAero
            Dim Old = Form.BackgroundGradient
            Dim Context As New Host With {.Component = Form}
            ' With no Edit set nothing changes, so the same instance comes back and the form's
            ' property is left alone.
            Assert.Same(Old, New BlendTypeEditor().EditValue(Context, Context, Old))
            Assert.Same(Old, Form.BackgroundGradient)
        End Using
    End Sub
End Class
