'Win32 API の宣言（ハンドルは呼び出し側に合わせて Integer）
Public Module WIN32API

    ''' <summary>
    ''' Raster operation for BitBlt that copies source pixels straight to the destination.
    ''' </summary>
    Public Const SRCCOPY As Integer = &HCC0020

    Public Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>
    ''' Layout for FlashWindowEx; cbSize must hold the structure's byte size before the call.
    ''' </summary>
    Public Structure FLASHWINFO
        Public cbSize As Integer
        Public hWnd As Integer
        Public dwFlags As Integer
        Public uCount As Integer
        Public dwTimeout As Integer
    End Structure

    ''' <summary>
    ''' Mirror of the hostent that gethostbyname returns a pointer to; h_name, h_aliases and
    ''' h_addr_list are raw pointers, read through the Integer overload of CopyMemory rather than as
    ''' strings.
    ''' </summary>
    Public Structure HOSTENT
        Public h_name As Integer
        Public h_aliases As Integer
        Public h_addrtype As Short
        Public h_length As Short
        Public h_addr_list As Integer
    End Structure

    'gdi32
    Public Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    ''' <summary>
    ''' Pass the window DC here: a bitmap made from a fresh memory DC is monochrome.
    ''' </summary>
    Public Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Public Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As Integer
    Public Declare Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
    ''' <summary>
    ''' Returns the object previously selected, which must be selected back before the new one can
    ''' be deleted with DeleteObject.
    ''' </summary>
    Public Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Public Declare Function Ellipse Lib "gdi32" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
    Public Declare Function Rectangle Lib "gdi32" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
    Public Declare Function MoveToEx Lib "gdi32" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByRef lpPoint As POINTAPI) As Integer
    Public Declare Function LineTo Lib "gdi32" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
    Public Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    ''' <summary>
    ''' The ANSI alias converts the string; nCount is its length in characters.
    ''' </summary>
    Public Declare Function TextOut Lib "gdi32" Alias "TextOutA" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal lpString As String, ByVal nCount As Integer) As Integer
    ''' <summary>
    ''' Returns a COLORREF, hence UInteger, or &amp;HFFFFFFFF when the point lies outside the
    ''' clipping region.
    ''' </summary>
    Public Declare Function GetPixel Lib "gdi32" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer) As UInteger

    'msimg32
    Public Declare Function TransparentBlt Lib "msimg32" (ByVal hdcDest As Integer, ByVal xDest As Integer, ByVal yDest As Integer, ByVal wDest As Integer, ByVal hDest As Integer, ByVal hdcSrc As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal wSrc As Integer, ByVal hSrc As Integer, ByVal crTransparent As UInteger) As Integer
    ''' <summary>
    ''' blendFunction packs the four BLENDFUNCTION bytes into one Integer: the operation in the
    ''' lowest byte, then the flags, the constant source alpha, and the alpha format in the highest
    ''' byte.
    ''' </summary>
    Public Declare Function AlphaBlend Lib "msimg32" (ByVal hdcDest As Integer, ByVal xDest As Integer, ByVal yDest As Integer, ByVal wDest As Integer, ByVal hDest As Integer, ByVal hdcSrc As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal wSrc As Integer, ByVal hSrc As Integer, ByVal blendFunction As Integer) As Integer

    'user32
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' un1 is the image type, n1 and n2 the wanted width and height, and un2 the load flags.
    ''' </summary>
    Public Declare Function LoadImage Lib "user32" Alias "LoadImageA" (ByVal hInst As Integer, ByVal lpsz As String, ByVal un1 As Integer, ByVal n1 As Integer, ByVal n2 As Integer, ByVal un2 As Integer) As Integer
    ''' <summary>
    ''' Queues the message and returns without waiting for the window to handle it.
    ''' </summary>
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' ByRef passes a pointer to the structure, as the function expects.
    ''' </summary>
    Public Declare Function FlashWindowEx Lib "user32" (ByRef pfwi As FLASHWINFO) As Integer

    'winmm
    Public Declare Function mciSendString Lib "winmm" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    'kernel32
    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer)
    ''' <summary>
    ''' The Byte overload is given the first elements of two arrays; this one reads Length bytes
    ''' from an unmanaged address held in an Integer into an Integer variable.
    ''' </summary>
    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Integer, ByVal Source As Integer, ByVal Length As Integer)

End Module
