' Turns a window handle into DWM blur-behind settings, and runs a delegate once after a delay
' using a timer. Each BlurBehind setter builds a fresh DWM_BLURBEHIND that names only the setting
' it changes in dwFlags, sends it with DwmEnableBlurBehindWindow, and then stores the value in its
' backing field. When the AeroEnabled check is false, the setters return before sending anything,
' so the fields keep the last value that was applied. RectRegion turns a rectangle into a GDI
' region and applies it through HRegion, which turns blur on and sets the region in one call.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports ElroDor.Fixed.Forms.AeroAPIs

Friend Class BlurBehind

    ''' <summary>
    ''' Holds the last rectangle set through RectRegion; while no region handle exists, it is
    ''' refilled from the client area.
    ''' </summary>
    Private m_rcBlur As RECT
    Private m_hwnd As IntPtr
    ''' <summary>
    ''' Holds the region handle last sent to DWM; IntPtr.Zero means none has been set, and the
    ''' RectRegion getter relies on that.
    ''' </summary>
    Private m_hRgn As IntPtr
    Private m_fEnabled As Boolean
    Private m_fTrans As Boolean

    Public Sub New(hwnd As IntPtr)
        If hwnd = IntPtr.Zero Then Throw New ArgumentNullException("hwnd")
        m_hwnd = hwnd
    End Sub
    Friend Sub New(form As Form)
        If form Is Nothing Then Throw New ArgumentNullException("form")
        ' Reading form.Handle creates the window handle if the form does not have one yet.
        m_hwnd = form.Handle

    End Sub
    Public ReadOnly Property Handle As IntPtr
        Get
            Return m_hwnd
        End Get
    End Property
    Public Property Enabled As Boolean
        Get
            Return m_fEnabled
        End Get
        Set(value As Boolean)
            If Not AeroEnabled Then Return
            ' Nothing zeroes every field, and DWM reads only the members that dwFlags names.
            Dim bb As DWM_BLURBEHIND = Nothing
            bb.dwFlags = BlurBehindFlags.Enable

            bb.fEnable = value
            DwmEnableBlurBehindWindow(m_hwnd, bb)

            ' The value is recorded only after the call, and only when the Aero check passed.
            m_fEnabled = value
        End Set
    End Property
    Public Property RectRegion As RECT
        Get
            ' With no region set, each read follows the current client area; after RectRegion is
            ' set to (0,0,200,100), the getter keeps returning that rectangle even if the window
            ' is resized.
            If m_hRgn = IntPtr.Zero Then GetClientRect(m_hwnd, m_rcBlur)
            Return m_rcBlur
        End Get
        Set(value As RECT)
            ' m_rcBlur is updated even when the Aero check makes HRegion skip its DWM call.
            HRegion = CreateRectRgn(value.Left, value.Top, value.Right, value.Bottom)
            m_rcBlur = value
        End Set
    End Property

    Public Property HRegion As IntPtr
        Get
            Return m_hRgn
        End Get
        Set(value As IntPtr)
            If Not AeroEnabled Then Return
            Dim bb As DWM_BLURBEHIND = Nothing
            ' Both flags let one call enable blur and set the region, so setting a region turns
            ' blur on in DWM without changing m_fEnabled.
            bb.dwFlags = BlurBehindFlags.Enable Or BlurBehindFlags.BlurRegion
            bb.fEnable = True
            bb.hRgnBlur = value
            DwmEnableBlurBehindWindow(m_hwnd, bb)
            m_hRgn = value
        End Set
    End Property
    Public Property TransitionOnMaximized As Boolean
        Get
            Return m_fTrans
        End Get
        Set(value As Boolean)
            If Not AeroEnabled Then Return
            Dim bb As DWM_BLURBEHIND = Nothing
            ' Only this flag is sent, so the enable state and the region stay as DWM already has
            ' them.
            bb.dwFlags = BlurBehindFlags.TransitionOnMaximized
            bb.fTransitionOnMaximized = value
            DwmEnableBlurBehindWindow(m_hwnd, bb)
            m_fTrans = value

        End Set
    End Property
    Friend ReadOnly Property AeroEnabled As Boolean
        Get
            Return HyperAero.WindowsAeroEnabled
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' Braces are doubled to escape them, giving output such as "{Enabled = True, Region =
        ' 0x0}" when no region is set.
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{{Enabled = {0}, Region = 0x{1}}}", Enabled, HRegion.ToString("X"))
    End Function

    <DllImport("Gdi32", EntryPoint:="CreateRectRgn")>
    Public Shared Function CreateRectRgn(nLeftRect As Int32, nTopRect As Int32, nRightRect As Int32, nBottomRect As Int32) As IntPtr
    End Function
    <DllImport("User32", EntryPoint:="GetClientRect")>
    Public Shared Function GetClientRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Integer
    End Function

End Class

Public Class CallAfter
    Inherits Timer
    'this class was written so I didn't have to use the non GUI safe Timer from the Ancient "Timers" nameSpace
    Public Sub AfterThat(Wait As Integer, Action As [Delegate], ParamArray Args As Object())
        ' Each call adds a Tick handler that removes itself when it runs, so each action runs
        ' once. A second AfterThat before the tick runs both actions on that tick.
        Dim Handler As EventHandler = Nothing
        Handler = Sub(sender, e)
                      RemoveHandler Tick, Handler
                      ' DynamicInvoke binds Args to the delegate's parameters only when the tick
                      ' fires, so a count or type mismatch throws then and not inside AfterThat.
                      Action.DynamicInvoke(Args)
                      Enabled = False
                  End Sub
        AddHandler Tick, Handler
        Interval = Wait
        Enabled = True

    End Sub

End Class
