''' <summary>
''' The glow text drawing and measuring that glow labels rest on, with composition off, where
''' they take the TextRenderer path.
''' </summary>
Public Class GlowLabelTests
    ''' <summary>
    ''' xUnit builds the class again for each test, so every glow call here runs with composition
    ''' off and takes the TextRenderer path.
    ''' </summary>
    Public Sub New()
        HyperAero.WindowsAeroEnabled = False
    End Sub

    <Fact>
    Sub ShowLabelOfNothingThrows()
        Using Form As New TestForm
            Assert.Equal("Label", Assert.Throws(Of ArgumentNullException)(Sub() Form.ShowLabel(Nothing)).ParamName)
        End Using
    End Sub

    ''' <summary>
    ''' Which labels the form takes as glow labels, seen through AutoSetLabelsTextAlignToTopLeft: a
    ''' label that ShowLabel takes gets TopLeft, one it passes over keeps its alignment.
    ''' </summary>
    <Fact>
    Sub ShowLabelTakesEachLabelOnceAndNoneThatIsCompletelyHidden()
        Using Form As New TestForm With {.AutoSetLabelsTextAlignToTopLeft = True}
            ' The alignment is reset to BottomRight before each call, so TopLeft afterwards can
            ' only come from this ShowLabel.
            Dim Taken = Function(Label As Label)
                            Label.TextAlign = ContentAlignment.BottomRight
                            Form.ShowLabel(Label)
                            Return Label.TextAlign = ContentAlignment.TopLeft
                        End Function
            Dim Inner As New Label With {.AutoSize = True}
            Dim Box As New Panel
            Box.Controls.Add(Inner)
            Form.Controls.Add(Box)
            Form.ShowAndWait()
            Assert.True(Taken(Inner))
            ' A second ShowLabel of the same label passes it over. HideLabel makes it eligible
            ' again; CompleteHide shuts it out until UnsetCompleteHide.
            Assert.False(Taken(Inner))
            Form.HideLabel(Inner)
            Assert.True(Taken(Inner))
            Form.CompleteHide(Inner)
            Assert.False(Taken(Inner))
            Form.UnsetCompleteHide(Inner)
            Assert.True(Taken(Inner))
            Inner.TextAlign = ContentAlignment.BottomRight
            ' ReShowLabels applies TopLeft again to labels already taken, without a new ShowLabel.
            Form.ReShowLabels()
            Assert.Equal(ContentAlignment.TopLeft, Inner.TextAlign)
        End Using
    End Sub

    ''' <summary>
    ''' Draws on a white 200 x 60 bitmap and returns the smallest rectangle holding every pixel
    ''' whose red is below 128, that is, the ink. It returns Empty when nothing dark was drawn.
    ''' </summary>
    Private Shared Function Inked(ByVal Draw As Action(Of Graphics)) As Rectangle
        Using Surface As New Bitmap(200, 60)
            Using g = Graphics.FromImage(Surface)
                g.Clear(Color.White)
                Draw(g)
            End Using
            Dim Ink = Rectangle.Empty
            For x = 0 To 199
                For y = 0 To 59
                    ' The first dark pixel starts the rectangle. A Union with an Empty rectangle
                    ' would stretch it to the origin, which is why Empty is checked first.
                    If Surface.GetPixel(x, y).R < 128 Then Ink = If(Ink.IsEmpty, New Rectangle(x, y, 1, 1), Rectangle.Union(Ink, New Rectangle(x, y, 1, 1)))
                Next
            Next
            Return Ink
        End Using
    End Function

    <Fact>
    Sub GlowTextIsDrawnByTextRendererWithCompositionOff()
        Dim Font As New Font(FontFamily.GenericSansSerif, 12)
        Dim Bounds As New Rectangle(40, 20, 150, 40)
        Dim Plain = Inked(Sub(g) HyperAero.DrawGlowText(g, "Glow", Font, Bounds, Color.Black, TextFormatFlags.Default, 9))
        ' The plain glow text stays inside the given bounds.
        Assert.True(Bounds.Contains(Plain))
        ' The transparent forms draw 3 px higher.
        Dim Raised = Inked(Sub(g) HyperAero.DrawGlowTextWithTransparenty(g, "Glow", Font, Bounds, Color.Black, TextFormatFlags.Default, 9))
        Assert.Equal(Plain.Y - 3, Raised.Y)
        Dim Options As New Tools.Common.TextOptions With {.Text = "Glow", .Font = Font, .Bounds = Bounds, .ForeColor = Color.Black}
        ' The TextOptions overload must leave the same ink as the overload taking separate
        ' arguments.
        Assert.Equal(Raised, Inked(Sub(g)
                                       Options.Graphics = g
                                       HyperAero.DrawGlowTextWithTransparenty(Options, 9)
                                   End Sub))
        Dim Label As New Label With {.Text = "Glow", .Font = Font, .Bounds = Bounds, .Parent = New Panel With {.Width = 200}}
        Dim OfLabel = Inked(Sub(g) HyperAero.DrawGlowTextWithTransparenty(g, Label, 9))
        ' The label overload draws from the glow bounds, 3 px higher again, with the same inset as
        ' the plain text. With Bounds.Y 20 the glow bounds start at 17, so the text top is 14 plus
        ' that inset.
        Assert.Equal(HyperAero.GetBoundsForGlowText(Bounds).Y - 3, OfLabel.Y - (Plain.Y - Bounds.Y))
    End Sub

    <Fact>
    Sub MeasureThemedTextMeasuresWithTextRendererWithCompositionOff()
        Dim Font As New Font(FontFamily.GenericSansSerif, 12)
        Using Surface As New Bitmap(10, 10), g = Graphics.FromImage(Surface)
            ' With composition off, the size must equal TextRenderer.MeasureText for the same
            ' arguments; the glow size of 9 adds nothing.
            Assert.Equal(TextRenderer.MeasureText("Glow", Font, New Size(300, 100), TextFormatFlags.Default),
                         HyperAero.MeasureThemedText(g, "Glow", Font, New Size(300, 100), TextFormatFlags.Default, 9))
        End Using
    End Sub

    <Fact>
    Sub GetBoundsForGlowTextMakesRoomForTheGlow()
        Dim Bounds As New Rectangle(50, 20, 100, 15)
        ' From (50, 20, 100, 15): X moves right 2 to 52, or left 8 to 42 with RightToLeft.Yes; Y
        ' moves up 3 to 17; width grows by 10 to 110 and height by 20 to 35. Passing False keeps Y
        ' at 20.
        Assert.Equal(New Rectangle(52, 17, 110, 35), HyperAero.GetBoundsForGlowText(Bounds))
        Assert.Equal(New Rectangle(42, 17, 110, 35), HyperAero.GetBoundsForGlowText(Bounds, RightToLeft.Yes))
        Assert.Equal(New Rectangle(52, 20, 110, 35), HyperAero.GetBoundsForGlowText(Bounds, RightToLeft.No, False))
    End Sub

    <Fact>
    Sub DrawAeroTextFillsTheTextPath()
        Dim Font As New Font(FontFamily.GenericSansSerif, 14)
        Dim Ink = Inked(Sub(g) HyperAero.DrawAeroText(g, New Point(30, 5), "Aero", Font, Brushes.Black))
        ' The filled path starts at (30, 5), so no ink lies left of 30, and it must be more than
        ' 20 px wide.
        Assert.True(Ink.Width > 20 AndAlso Ink.X >= 30, Ink.ToString)
    End Sub
End Class
