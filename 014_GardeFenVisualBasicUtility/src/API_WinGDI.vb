' Declares GDI and user32 calls for drawing through device contexts. A memory context from
' CreateCompatibleDC takes a bitmap from CreateCompatibleBitmap through SelectObject, pens and
' brushes draw or fill on it, and BitBlt or TransparentBlt copies the result to a context from
' GetDC.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Public Module API_WinGDI

    '-------------------------------------------------------------------------------------
    'These flags define the type of pen to create. See CreatePen and CreatePenIndirect.
    Public Enum PenStyle
        SOLID = 0
        DASH = 1
        DOT = 2
        DASHDOT = 3
        DASHDOTDOT = 4
        [NULL] = 5
        INSIDEFRAME = 6
        USERSTYLE = 7
        ALTERNATE = 8
        ''' <summary>
        ''' Not a style of its own: ANDing a value with &amp;HF keeps the low four bits that hold
        ''' the style, so 0 to 8 pass through unchanged.
        ''' </summary>
        STYLE_MASK = &HF
    End Enum


    '--------------------------------------------
    Public Declare Ansi Function BitBlt Lib "gdi32" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    ''' <summary>
    ''' Source pixels of exactly the crTransparent colour are not copied, and the nSrcWidth by
    ''' nSrcHeight source is stretched to nWidth by nHeight.
    ''' </summary>
    Public Declare Ansi Function TransparentBlt Lib "msimg32.dll" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal crTransparent As Integer) As Integer
    'Deletes a logical pen,brush,font,bitmap,region or palette;freeing all system resources associated with the object.
    Public Declare Ansi Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Integer
    Public Declare Ansi Function GetDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' A context from GetDC is returned here with the same window handle, while a context from
    ''' CreateCompatibleDC goes to DeleteDC.
    ''' </summary>
    Public Declare Ansi Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Public Declare Ansi Function RestoreDC Lib "gdi32" (ByVal hdc As IntPtr, ByVal SavedDC As IntPtr) As Integer
    Public Declare Ansi Function SaveDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Ansi Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Ansi Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
    ''' <summary>
    ''' Returns the object that was selected before, which is selected back so that the new object
    ''' can be deleted.
    ''' </summary>
    Public Declare Ansi Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Public Declare Ansi Function DeleteDC Lib "gdi32" (ByVal hdc As IntPtr) As Integer
    Public Declare Ansi Function FillRect Lib "user32" (ByVal hdc As IntPtr, ByRef lpRect As API_Win.RECTAPI, ByVal hBrush As IntPtr) As Integer
    Public Declare Ansi Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As IntPtr
    Public Declare Ansi Function CreatePen Lib "gdi32" (ByVal nPenStyle As PenStyle, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
    Public Declare Ansi Function GetPixel Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
    Public Declare Ansi Function MoveToEx Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal lpPoint As API_Win.POINTAPI) As Integer
    Public Declare Ansi Function LineTo Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
    Public Declare Ansi Function SetROP2 Lib "gdi32" (ByVal hdc As IntPtr, ByVal nDrawMode As Integer) As Integer

    Public Declare Ansi Function GetStockObject Lib "gdi32" (ByVal nIndex As Integer) As IntPtr
    ''' <summary>
    ''' Both declarations use the DrawStateA entry point: this one passes lParam as a handle, the
    ''' next passes text as a ByRef ANSI string, and the argument type decides which applies.
    ''' </summary>
    Public Declare Ansi Function DrawState Lib "User32" Alias "DrawStateA" (ByVal hdc As IntPtr, ByVal hBrush As Integer, ByVal lpDrawStateProc As Integer, ByVal lParam As IntPtr, ByVal wParam As Short, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal ct As Integer, ByVal Flag As Integer) As Boolean
    Public Declare Ansi Function DrawState Lib "User32" Alias "DrawStateA" (ByVal hdc As IntPtr, ByVal hBrush As Integer, ByVal lpDrawStateProc As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Text As String, ByVal wParam As Short, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal ct As Integer, ByVal Flag As Integer) As Boolean

End Module
