''' <summary>
''' Takes pictures of windows from the screen.
''' </summary>
Friend Class ScreenCapture
    ''' <summary>
    ''' A Bitmap of the window with this handle, frame included, as it is on the screen now.
    ''' </summary>
    Public Function CaptureWindow(ByVal handle As IntPtr) As Bitmap
        Dim Window As Control = Control.FromHandle(handle)
        Dim Bounds As Rectangle = If(Window.Parent Is Nothing, Window.Bounds, Window.Parent.RectangleToScreen(Window.Bounds))
        Dim Shot As New Bitmap(Bounds.Width, Bounds.Height)
        Using g As Graphics = Graphics.FromImage(Shot)
            g.CopyFromScreen(Bounds.Location, Point.Empty, Bounds.Size)
        End Using
        Return Shot
    End Function
End Class
