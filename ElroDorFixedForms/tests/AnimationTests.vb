Imports System.ComponentModel

''' <summary>
''' A HyperAero form shown for real: its start and end animations, start location and hiding.
''' </summary>
Public Class AnimationTests
    ''' <summary>
    ''' Shows the form and pumps messages until AfterStartAnimationFinish has fired. It then pumps
    ''' 200 ms more so a second raise would also be counted, and returns the count, which the tests
    ''' expect to be 1.
    ''' </summary>
    Private Shared Function ShowAndWait(ByVal Form As HyperAero) As Integer
        Dim Finished = 0
        AddHandler Form.AfterStartAnimationFinish, Sub(s) Finished += 1
        Form.Show()
        Assert.True(Pump.Until(Function() Finished > 0))
        Pump.Wait(200)
        Return Finished
    End Function

    <Theory>
    <InlineData(HyperAero.AnimationMode.None)>
    <InlineData(HyperAero.AnimationMode.ShortSlideFade)>
    <InlineData(HyperAero.AnimationMode.LongSlideFade)>
    <InlineData(HyperAero.AnimationMode.Slide)>
    <InlineData(HyperAero.AnimationMode.Fade)>
    Sub EachStartAnimationEndsAtRealOpacityAndTopOnce(ByVal Mode As HyperAero.AnimationMode)
        ' Every mode, None included, must end at RealOpacity 0.9 and at RealTop, with the finish
        ' event raised once.
        Using Form As New HyperAero With {.StartAnimationMode = Mode, .RealOpacity = 0.9}
            Assert.Equal(1, ShowAndWait(Form))
            ' Precision 1 compares to one decimal place, so a small difference from 0.9 in the
            ' opacity the form reports still passes.
            Assert.Equal(0.9, Form.Opacity, 1)
            Assert.Equal(Form.RealTop, Form.Top)
        End Using
    End Sub

    <Theory>
    <InlineData(HyperAero.LocationMode.Left)>
    <InlineData(HyperAero.LocationMode.Center)>
    <InlineData(HyperAero.LocationMode.Right)>
    Sub StartLocationPlacesTheForm(ByVal Mode As HyperAero.LocationMode)
        Using Form As New HyperAero With {.StartLocation = Mode, .StartAnimationMode = HyperAero.AnimationMode.None}
            ShowAndWait(Form)
            Dim ScreenWidth = My.Computer.Screen.Bounds.Width
            ' Expected left: 50 for Left; ScreenWidth - (Width + 50) for Right, 50 px from the
            ' right edge; for Center, ScreenWidth / 2 - (Width / 2 + 50). With a 1920 px screen
            ' and a 300 px form, Center gives 960 - 200 = 760, which is 50 px left of true centre.
            Dim Expected = If(Mode = HyperAero.LocationMode.Left, 50,
                              If(Mode = HyperAero.LocationMode.Right, ScreenWidth - (Form.Width + 50), CInt(ScreenWidth / 2 - (Form.Width / 2 + 50))))
            Assert.Equal(Expected, Form.Left)
        End Using
    End Sub

    <Fact>
    Sub CenterParentCentresTheFormOnItsOwner()
        ' A top-level form with no owner keeps its RealTop.
        Using Form As New HyperAero With {.StartPosition = FormStartPosition.CenterParent, .StartAnimationMode = HyperAero.AnimationMode.None}
            ' RealTop is read before Show, so the check compares against the value the form had
            ' before it was placed.
            Dim RealTop = Form.RealTop
            ShowAndWait(Form)
            Assert.Equal(RealTop, Form.Top)
        End Using
        ' Expected Top is the owner's vertical centre less half the form's height. For example, an
        ' owner at 100 that is 600 tall, with a 300 px form, gives 100 + 300 - 150 = 250.
        Using Owner As New Form With {.Height = 600}, Form As New HyperAero With {.StartPosition = FormStartPosition.CenterParent, .StartAnimationMode = HyperAero.AnimationMode.None}
            Owner.Show()
            Form.Owner = Owner
            ShowAndWait(Form)
            Assert.Equal(CInt(Owner.Top + Owner.Height / 2 - Form.Height / 2), Form.Top)
        End Using
    End Sub

    <Theory>
    <InlineData(HyperAero.AnimationMode.Fade)>
    <InlineData(HyperAero.AnimationMode.Slide)>
    <InlineData(HyperAero.AnimationMode.ShortSlideFade)>
    Sub ClosingPlaysTheEndAnimationAfterBeforeFormClosingLetsIt(ByVal Mode As HyperAero.AnimationMode)
        ' There is no Using here because a completed Close disposes the form, and the test waits
        ' for that. SpeedOfSlide2 also enters the bound checked at the end.
        Dim Form As New HyperAero With {.EndAnimationMode = Mode, .StartAnimationMode = HyperAero.AnimationMode.None, .SpeedOfSlide2 = 40}
        ShowAndWait(Form)
        Dim Cancel = True, RealClosings = 0
        ' The handler reads Cancel at the moment it runs, so setting the variable to False later
        ' changes the answer for the second Close.
        AddHandler Form.BeforeFormClosing, Sub(s, e) e.Cancel = Cancel
        AddHandler Form.RealClosing, Sub(s, ByRef e) RealClosings += 1
        ' While BeforeFormClosing cancels, the form is still visible and fully opaque 300 ms
        ' later, so no end animation has started.
        Form.Close()
        Pump.Wait(300)
        Assert.True(Form.Visible)
        Assert.Equal(1.0, Form.Opacity, 2)

        Cancel = False
        Dim StartTop = Form.Top, MaxTop = Form.Top
        Dim Played = False
        ' Any Move during the closing counts as the slide having played, and MaxTop keeps the
        ' lowest position reached.
        AddHandler Form.Move, Sub(s, e)
                                  Played = True
                                  MaxTop = Math.Max(MaxTop, Form.Top)
                              End Sub
        ' A fade never moves the form, so opacity below 1 at FormClosed also counts as the
        ' animation having played.
        AddHandler Form.FormClosed, Sub(s, e) Played = Played Or Form.Opacity < 1
        Form.Close()
        Assert.True(Pump.Until(Function() Form.IsDisposed))
        Assert.True(Played)
        ' A slide stops at the foot of the screen, even while the fade goes on.
        Assert.True(MaxTop < My.Computer.Screen.Bounds.Height - 2 + Form.SpeedOfSlide2, MaxTop.ToString)
        ' RealClosing fires only for the closing that went through, not for the cancelled one.
        Assert.Equal(1, RealClosings)
    End Sub

    <Fact>
    Sub VisibleFalsePlaysTheEndAnimationAndHidesThenShowStartsAgain()
        Using Form As New HyperAero With {.StartAnimationMode = HyperAero.AnimationMode.Fade}
            ShowAndWait(Form)
            Dim Closed = False
            AddHandler Form.FormClosed, Sub(s, e) Closed = True
            ' Setting Visible to False starts the end animation instead of hiding the form at
            ' once, so Visible still reads True right afterwards.
            Form.Visible = False
            Assert.True(Form.Visible)
            ' Once hidden, the form has faded to 0 opacity but is neither closed nor disposed, so
            ' it can be shown again.
            Assert.True(Pump.Until(Function() Not Form.Visible))
            Assert.True(Form.Opacity <= 0)
            Assert.False(Form.IsDisposed)
            Assert.False(Closed)

            ' Showing it again replays the start animation: the finish event fires once more and
            ' opacity returns to full.
            Assert.Equal(1, ShowAndWait(Form))
            Assert.True(Form.Visible)
            Assert.Equal(1.0, Form.Opacity, 2)
        End Using
    End Sub
End Class
