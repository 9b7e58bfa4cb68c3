Imports System.Drawing.Drawing2D

''' <summary>
''' The gradient background: what HyperAero paints and how GradientBlend draws.
''' </summary>
Public Class GradientTests
    ''' <summary>
    ''' Three stops at positions 0, 0.5 and 1, so red sits at the start of the blend, lime halfway
    ''' and blue at the end; the form tests and Drawn all paint this one instance.
    ''' </summary>
    Private Shared ReadOnly RedToBlue As New GradientBlend(New Color() {Color.Red, Color.Lime, Color.Blue}, New Single() {0, 0.5F, 1})

    Private Shared Function Near(ByVal Expected As Color, ByVal Actual As Color) As Boolean
        ' Each channel may differ by up to 39. CInt widens the subtraction to Integer, because
        ' Byte minus Byte stays Byte in VB and would throw on a negative result such as 0 - 255.
        Return Math.Abs(CInt(Expected.R) - Actual.R) < 40 AndAlso Math.Abs(CInt(Expected.G) - Actual.G) < 40 AndAlso Math.Abs(CInt(Expected.B) - Actual.B) < 40
    End Function

    <Fact>
    Sub GradientEnabledPaintsTheBlendOverTheClientArea()
        Using Form As New TestForm With {.BackgroundGradient = RedToBlue, .GradientEnabled = True}
            ' Painting before the start animation has finished would sample a form that is still
            ' animating.
            Form.ShowAndWait()
            Using Painted = Form.PaintToBitmap
                ' Radial: the first colour at the edge, the last at the centre.
                Assert.True(Near(Color.Red, Painted.GetPixel(1, 1)))
                Assert.True(Near(Color.Blue, Painted.GetPixel(Painted.Width \ 2, Painted.Height \ 2)))
            End Using
            ' With the gradient off, nothing covers the white that PaintToBitmap clears to, so the
            ' exact ARGB comparison works.
            Form.GradientEnabled = False
            Using Painted = Form.PaintToBitmap
                Assert.Equal(Color.White.ToArgb, Painted.GetPixel(Painted.Width \ 2, Painted.Height \ 2).ToArgb)
            End Using
        End Using
    End Sub

    <Fact>
    Sub WithBackgroundControlsTheBlendFillsOnlyThem()
        Using Form As New TestForm With {.BackgroundGradient = RedToBlue, .GradientEnabled = True}
            ' The panel covers x 100 to 199 and y 50 to 149 of the client area.
            Dim Panel As New Panel With {.Bounds = New Rectangle(100, 50, 100, 100)}
            Form.Controls.Add(Panel)
            Form.BackgroundControl = New Control() {Panel}
            Form.ShowAndWait()
            Using Painted = Form.PaintToBitmap
                ' (20, 20) lies outside the panel, so it keeps the white clear colour.
                Assert.Equal(Color.White.ToArgb, Painted.GetPixel(20, 20).ToArgb)
                ' (101, 51) is one pixel inside the panel's corner, so the blend is laid out over
                ' the panel's bounds with its edge colour there.
                Assert.True(Near(Color.Red, Painted.GetPixel(101, 51)))
            End Using
        End Using
    End Sub

    <Fact>
    Sub TurnGradientEnableTurnsTheAngleFromTheModeOrTheAngle()
        Using Form As New TestForm With {.SpeedOfTurnGradient = 950}
            Form.ShowAndWait()
            Form.GradientMode = LinearGradientMode.Horizontal
            Form.TurnGradientEnable = True
            ' Pump.Until returns False after its 10 s default, which fails the assert rather than
            ' hanging. This first phase checks that turning starts from the Horizontal mode.
            Assert.True(Pump.Until(Function() Form.GradientAngel = 4))
            Form.TurnGradientEnable = False
            ' The second phase starts from an explicit angle. Reaching 120 from 100 with
            ' SpeedOfTurnGradient2 at 10 means the angle must move at least 20 further.
            Form.GradientAngel = 100
            Form.SpeedOfTurnGradient2 = 10
            Form.TurnGradientEnable = True
            Assert.True(Pump.Until(Function() Form.GradientAngel >= 120))
            Form.TurnGradientEnable = False
            ' After turning is disabled, the angle must not change during 200 ms of pumping.
            Dim Stopped = Form.GradientAngel
            Pump.Wait(200)
            Assert.Equal(Stopped, Form.GradientAngel)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the 100×100 blend at (Offset, Offset) on a bitmap just large enough to hold it. The
    ''' caller owns the bitmap and disposes it.
    ''' </summary>
    Private Shared Function Drawn(ByVal Options As GradientOptions, Optional ByVal Offset As Integer = 0) As Bitmap
        Dim Surface As New Bitmap(Offset + 100, Offset + 100)
        Using g = Graphics.FromImage(Surface)
            GradientBlend.DrawGradient(g, RedToBlue, New Rectangle(Offset, Offset, 100, 100), Options)
        End Using
        Return Surface
    End Function

    <Fact>
    Sub DrawGradientLinearFollowsTheModeOrTheAngle()
        ' With UseGradientMode True the mode decides the direction; Horizontal runs red at x = 1
        ' to blue at x = 98 along the middle row.
        Using ByMode = Drawn(New GradientOptions With {.Enabled = True, .UseGradientMode = True, .GradientMode = LinearGradientMode.Horizontal})
            Assert.True(Near(Color.Red, ByMode.GetPixel(1, 50)))
            Assert.True(Near(Color.Blue, ByMode.GetPixel(98, 50)))
        End Using
        ' Without UseGradientMode the angle is used; 90 runs the blend from top to bottom.
        Using ByAngle = Drawn(New GradientOptions With {.Enabled = True, .GradientAngel = 90})
            Assert.True(Near(Color.Red, ByAngle.GetPixel(50, 1)))
            Assert.True(Near(Color.Blue, ByAngle.GetPixel(50, 98)))
        End Using
    End Sub

    <Fact>
    Sub TheDesignerKeepsAGradientModeOrAngleSetAwayFromTheStart()
        Dim Options As New GradientOptions
        Dim Properties = ComponentModel.TypeDescriptor.GetProperties(Options)
        ' ShouldSerializeValue False for both means a fresh GradientOptions leaves neither value
        ' for the designer to write.
        Assert.False(Properties("GradientMode").ShouldSerializeValue(Options) OrElse Properties("GradientAngel").ShouldSerializeValue(Options))
        Options.GradientMode = LinearGradientMode.Vertical
        Options.GradientAngel = 90
        Assert.True(Properties("GradientMode").ShouldSerializeValue(Options) AndAlso Properties("GradientAngel").ShouldSerializeValue(Options))
    End Sub

    <Fact>
    Sub DrawGradientRadialAndItsGreyBlendWhenNotEnabled()
        Using Radial = Drawn(New GradientOptions With {.Enabled = True, .GradientType = GradientType.Radial})
            Assert.True(Near(Color.Red, Radial.GetPixel(1, 1)))
            Assert.True(Near(Color.Blue, Radial.GetPixel(50, 50)))
        End Using
        ' Away from (0,0) the centre follows the bounds.
        Using Moved = Drawn(New GradientOptions With {.Enabled = True, .GradientType = GradientType.Radial}, 100)
            ' With Offset 100 the rectangle spans 100 to 199, so its centre is (150, 150), not
            ' (50, 50).
            Assert.True(Near(Color.Blue, Moved.GetPixel(150, 150)))
        End Using
        Using Grey = Drawn(New GradientOptions With {.Enabled = False, .GradientType = GradientType.Radial})
            Dim Corner = Grey.GetPixel(1, 1)
            ' When not enabled the blend is drawn in grey: the corner has exactly 76 in red and
            ' equal red, green and blue.
            Assert.Equal(76, CInt(Corner.R))
            Assert.True(Corner.R = Corner.G AndAlso Corner.G = Corner.B)
        End Using
    End Sub
End Class
