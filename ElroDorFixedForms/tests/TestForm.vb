''' <summary>
''' A HyperAero form as a program would subclass it, letting a test paint it onto a bitmap, send
''' it a window message and press the mouse on one of its controls.
''' </summary>
Public Class TestForm
    Inherits HyperAero

    Public Function PaintToBitmap() As Bitmap
        Dim Surface As New Bitmap(ClientSize.Width, ClientSize.Height)
        Using g = Graphics.FromImage(Surface)
            g.Clear(Color.White)
            OnPaint(New PaintEventArgs(g, ClientRectangle))
        End Using
        Return Surface
    End Function

    Public Function Send(ByVal Msg As Integer, ByVal WParam As IntPtr) As Message
        Dim m = Message.Create(Handle, Msg, WParam, IntPtr.Zero)
        WndProc(m)
        Return m
    End Function

    ''' <summary>
    ''' The thread that last reset the glass.
    ''' </summary>
    Public ResetThread As Threading.Thread

    Public Overrides Sub ResetAeroBackground()
        ResetThread = Threading.Thread.CurrentThread
        MyBase.ResetAeroBackground()
    End Sub

    Public Shared Sub Press(ByVal Control As Control)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Control, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>
    ''' Shows the form and waits for its start animation.
    ''' </summary>
    Public Sub ShowAndWait()
        Dim Finished = False
        AddHandler AfterStartAnimationFinish, Sub(s) Finished = True
        StartAnimationMode = AnimationMode.None
        Show()
        Assert.True(Pump.Until(Function() Finished))
        ' Lets the glass reset that each show schedules 300 ms on pass first.
        Pump.Wait(400)
    End Sub
End Class
