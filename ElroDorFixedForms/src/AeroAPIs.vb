Imports System.Runtime.InteropServices

''' <summary>
''' The Windows API of the desktop window manager (dwmapi), user32, gdi32 and uxtheme that the
''' forms call, laid out as Windows defines it.
''' </summary>
Public Class AeroAPIs

    ''' <summary>
    ''' Sequential layout keeps the four Int32 edges in Left, Top, Right, Bottom order.
    ''' GetClientRect, GetThemeTextExtent and DrawThemeTextEx read and write the structure in that
    ''' order by reference.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer

        ''' <summary>
        ''' The fields are edges, not a size. A box at (10,20) that is 100 wide and 15 high is
        ''' stored as 10, 20, 110, 35.
        ''' </summary>
        Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
            Me.Left = Left
            Me.Top = Top
            Me.Right = Right
            Me.Bottom = Bottom
        End Sub
        ''' <summary>
        ''' Rectangle.Right and Bottom are X + Width and Y + Height. So Rectangle(10,20,100,15)
        ''' becomes the edges 10, 20, 110, 35.
        ''' </summary>
        Public Sub New(ByVal Rectangle As Rectangle)
            Me.New(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
        End Sub
        ''' <summary>
        ''' FromLTRB turns the edges back into a width and height, so ToRectangle(New RECT(r)) gives
        ''' r again.
        ''' </summary>
        Public Function ToRectangle() As Rectangle
            Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
        End Function
    End Structure

    ''' <summary>
    ''' How far the glass frame reaches into the client area from each edge. -1 on every side
    ''' turns the whole client area into glass.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure MARGINS
        ''' <summary>
        ''' The field order Left, Right, Top, Bottom differs from RECT and matches the native
        ''' MARGINS layout that DwmExtendFrameIntoClientArea reads. Reordering these fields would
        ''' swap the horizontal and vertical margins.
        ''' </summary>
        Public Left As Integer
        Public Right As Integer
        Public Top As Integer
        Public Bottom As Integer

        ''' <summary>
        ''' The glass bands of Form in client coordinates: the whole client area when every
        ''' margin is -1, else one band for each margin that is above 0.
        ''' </summary>
        Public Function ToRectangles(ByVal Form As Form) As Rectangle()
            Dim Client As Rectangle = Form.ClientRectangle
            ' Only all four at -1 count as full-sheet glass. A mix such as Left = -1 with Top = 20
            ' yields just the top band, because negative sides add nothing below.
            If Left = -1 AndAlso Right = -1 AndAlso Top = -1 AndAlso Bottom = -1 Then Return New Rectangle() {Client}
            Dim Bands As New List(Of Rectangle)
            ' The bands are computed against the current ClientRectangle. On a 284×262 client,
            ' Left 23 gives (0,0,23,262) and Right 87 gives (197,0,87,262). Side bands and top or
            ' bottom bands overlap at the corners.
            If Left > 0 Then Bands.Add(New Rectangle(0, 0, Left, Client.Height))
            If Right > 0 Then Bands.Add(New Rectangle(Client.Width - Right, 0, Right, Client.Height))
            If Top > 0 Then Bands.Add(New Rectangle(0, 0, Client.Width, Top))
            If Bottom > 0 Then Bands.Add(New Rectangle(0, Client.Height - Bottom, Client.Width, Bottom))
            ' All margins at 0 give an empty array, so callers that fill or invalidate these bands
            ' do nothing.
            Return Bands.ToArray
        End Function
        ''' <summary>
        ''' The glass area of Form as one Region.
        ''' </summary>
        Default Public ReadOnly Property Area(ByVal Form As Form) As Region
            Get
                ' Starting from an empty region means no bands leave the region empty. Each read
                ' builds a new Region that the caller holds.
                Dim Glass As New Region(Rectangle.Empty)
                For Each Band In ToRectangles(Form)
                    Glass.Union(Band)
                Next
                Return Glass
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' dwFlags tells DWM which of the following fields to read. BlurBehind sets only the bit for
    ''' the field it changes, so the other fields are left as they were.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure DWM_BLURBEHIND
        Public dwFlags As BlurBehindFlags
        ''' <summary>
        ''' A Boolean field marshals as a 4-byte Win32 BOOL by default, which keeps this layout the
        ''' same size as the native structure.
        ''' </summary>
        Public fEnable As Boolean
        Public hRgnBlur As IntPtr
        Public fTransitionOnMaximized As Boolean
    End Structure

    ''' <summary>
    ''' HyperAero reads this whole structure through ordinal 127, changes one field, and writes it
    ''' back through ordinal 131. The other fields therefore keep the values DWM reported.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure DWM_COLORIZATION_PARAMS
        ''' <summary>
        ''' HyperAero fills this field from bytes in B, G, R, A order, read as one little-endian
        ''' 0xAARRGGBB value.
        ''' </summary>
        Public Color1 As UInteger
        Public Color2 As UInteger
        Public Intensity As UInteger
        Public AfterGlowBalance As UInteger
        Public BlurBalance As UInteger
        Public GlassReflectionIntensity As UInteger
        Public Opaque As UInteger
    End Structure

    ''' <summary>
    ''' biSize must be set to Marshal.SizeOf of this structure, 40 bytes: nine Int32 fields and two
    ''' Short fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure BITMAPINFOHEADER
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As Integer
        Public biSizeImage As Integer
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure

    ''' <summary>
    ''' The header is followed by a single Integer slot for the colour table. HyperAero creates only
    ''' 32-bit DIBs.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER
        Public bmiColors As Integer
    End Structure

    ''' <summary>
    ''' dwSize must equal Marshal.SizeOf(S_DTTOPTS). dwFlags selects which later fields
    ''' DrawThemeTextEx uses; HyperAero fills crText and iGlowSize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure S_DTTOPTS
        Public dwSize As Integer
        Public dwFlags As Integer
        Public crText As Integer
        Public crBorder As Integer
        Public crShadow As Integer
        Public iTextShadowType As Integer
        ''' <summary>
        ''' Point is two Int32 values, the same layout as a native POINT.
        ''' </summary>
        Public ptShadowOffset As Point
        Public iBorderSize As Integer
        Public iFontPropId As Integer
        Public iColorPropId As Integer
        Public iStateId As Integer
        Public fApplyOverlay As Boolean
        Public iGlowSize As Integer
        Public pfnDrawTextCallback As IntPtr
        Public lParam As IntPtr
    End Structure

    ''' <summary>
    ''' dwMask chooses which bits of dwFlags apply. SetWindowThemeAttributes passes VALIDBITS, so
    ''' each of the four flags is set or cleared by dwFlags.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure WTA_OPTIONS
        Public dwFlags As WTNCA
        Public dwMask As WTNCA
    End Structure

    Public Enum CompositionEnable As UInteger
        Disable = 0
        Enable = 1
    End Enum

    ''' <summary>
    ''' What the non-client area leaves out.
    ''' </summary>
    <Flags()>
    Public Enum WTNCA As UInteger
        NODRAWCAPTION = &H1
        NODRAWICON = &H2
        NOSYSMENU = &H4
        NOMIRRORHELP = &H8
        ''' <summary>
        ''' The four flags combined, &amp;HF.
        ''' </summary>
        VALIDBITS = NODRAWCAPTION Or NODRAWICON Or NOSYSMENU Or NOMIRRORHELP
    End Enum

    Public Enum WINDOWTHEMEATTRIBUTETYPE As UInteger
        WTA_NONCLIENT = 1
    End Enum

    ''' <summary>
    ''' The dwmapi functions return an HRESULT as Integer, 0 on success.
    ''' </summary>
    <DllImport("dwmapi")>
    Public Shared Function DwmIsCompositionEnabled(ByRef pfEnabled As Boolean) As Integer
    End Function
    <DllImport("dwmapi")>
    Public Shared Function DwmEnableComposition(ByVal uCompositionAction As CompositionEnable) As Integer
    End Function
    ''' <summary>
    ''' ByRef passes a pointer to the MARGINS, as the native call expects. All four at -1 extends
    ''' glass over the whole client area.
    ''' </summary>
    <DllImport("dwmapi")>
    Public Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef pMarInset As MARGINS) As Integer
    End Function
    <DllImport("dwmapi")>
    Public Shared Function DwmEnableBlurBehindWindow(ByVal hWnd As IntPtr, ByRef pBlurBehind As DWM_BLURBEHIND) As Integer
    End Function
    ''' <summary>
    ''' Exported by dwmapi only by its ordinal, 127.
    ''' </summary>
    <DllImport("dwmapi", EntryPoint:="#127")>
    Public Shared Function DwmGetColorizationParameters(ByRef parameters As DWM_COLORIZATION_PARAMS) As Integer
    End Function
    ''' <summary>
    ''' Exported by dwmapi only by its ordinal, 131.
    ''' </summary>
    <DllImport("dwmapi", EntryPoint:="#131")>
    Public Shared Function DwmSetColorizationParameters(ByRef parameters As DWM_COLORIZATION_PARAMS, ByVal unknown As UInteger) As Integer
    End Function

    <DllImport("user32", EntryPoint:="SendMessageW")>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' The handle comes back as Long, so InvalidateNonClientArea wraps it in IntPtr. The DC covers
    ''' the whole window, frame included, and is released through ReleaseDC.
    ''' </summary>
    <DllImport("user32")>
    Public Shared Function GetWindowDC(ByVal hWnd As IntPtr) As Long
    End Function
    <DllImport("user32")>
    Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' SelectObject returns the object previously selected. The glow-text routines keep it and
    ''' select it back before deleting their bitmap and font.
    ''' </summary>
    <DllImport("gdi32")>
    Public Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hgdiobj As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32")>
    Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' The memory DC is freed with DeleteDC once its bitmap and font are deselected.
    ''' </summary>
    <DllImport("gdi32")>
    Public Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' ppvBits is passed by value as 0, so no pointer to the pixels comes back; only the bitmap
    ''' handle is used. An iUsage of 0 means the colour table holds RGB values.
    ''' </summary>
    <DllImport("gdi32")>
    Public Shared Function CreateDIBSection(ByVal hdc As IntPtr, ByRef pbmi As BITMAPINFO, ByVal iUsage As UInteger, ByVal ppvBits As IntPtr, ByVal hSection As IntPtr, ByVal dwOffset As UInteger) As IntPtr
    End Function
    ''' <summary>
    ''' rop chooses how the source pixels combine with the destination.
    ''' </summary>
    <DllImport("gdi32")>
    Public Shared Function BitBlt(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal hdcSrc As IntPtr, ByVal x1 As Integer, ByVal y1 As Integer, ByVal rop As UInteger) As Boolean
    End Function
    <DllImport("gdi32")>
    Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Unicode marshals pszText as UTF-16. A count of -1, as HyperAero passes, makes the function
    ''' measure up to the terminating null.
    ''' </summary>
    <DllImport("uxtheme", CharSet:=CharSet.Unicode)>
    Public Shared Function GetThemeTextExtent(ByVal hTheme As IntPtr, ByVal hdc As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal pszText As String, ByVal cchCharCount As Integer, ByVal dwTextFlags As TextFormatFlags, ByRef pBoundingRect As RECT, ByRef pExtentRect As RECT) As Integer
    End Function
    <DllImport("uxtheme", CharSet:=CharSet.Unicode)>
    Public Shared Function DrawThemeTextEx(ByVal hTheme As IntPtr, ByVal hdc As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal pszText As String, ByVal cchText As Integer, ByVal dwTextFlags As TextFormatFlags, ByRef pRect As RECT, ByRef pOptions As S_DTTOPTS) As Integer
    End Function
    ''' <summary>
    ''' cbAttribute must be the byte size of WTA_OPTIONS, which is two UInteger fields, or 8 bytes.
    ''' </summary>
    <DllImport("uxtheme")>
    Public Shared Function SetWindowThemeAttribute(ByVal hWnd As IntPtr, ByVal eAttribute As WINDOWTHEMEATTRIBUTETYPE, ByRef pvAttribute As WTA_OPTIONS, ByVal cbAttribute As UInteger) As Integer
    End Function
End Class
