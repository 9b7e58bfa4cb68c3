Imports ElroDor.Fixed.Forms
Imports ElroDor.Tools.AnimationMaker
Imports ElroDor.Tools.Common

''' <summary>
''' The example's main form: a HyperAero form, so it opens with the start animation and closes
''' with the end animation. Its button runs an animation of the animation maker on a panel, and a
''' picture shows the disabled copy the common tools make of an image drawn here.
''' </summary>
Public Class MainForm
    Inherits HyperAero

    Private ReadOnly Swatch As New Panel With {.Location = New Point(20, 60), .Size = New Size(240, 60), .BackColor = Color.SteelBlue}
    Private ReadOnly Animate As New Button With {.Location = New Point(20, 130), .Size = New Size(240, 30), .Text = "Animate the panel's colour"}
    Private ReadOnly Disabled As New PictureBox With {.Location = New Point(20, 170), .Size = New Size(64, 64)}
    Private ReadOnly Animation As New Animation

    Public Sub New()
        Text = "ElroDor libraries"
        Controls.Add(New Label With {.Location = New Point(20, 20), .AutoSize = True, .Text = "HyperAero form, animation maker and common tools"})
        Controls.AddRange(New Control() {Swatch, Animate, Disabled})
        Using Drawn As New Bitmap(64, 64)
            Using g = Graphics.FromImage(Drawn)
                g.FillEllipse(Brushes.OrangeRed, 4, 4, 56, 56)
            End Using
            Disabled.Image = CType(CommonTools.GetDisabledImage(Drawn), Image)
        End Using
        AddHandler Animate.Click, Sub() Animation.BackgroundColorAnimation(Swatch, "BackColor", If(Swatch.BackColor.R = Color.SteelBlue.R, Color.Gold, Color.SteelBlue), 800, 5)
    End Sub
End Class

Module Program
    Sub Main()
        Application.Run(New MainForm)
    End Sub
End Module
