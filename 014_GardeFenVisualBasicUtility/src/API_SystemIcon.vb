' Looks up a file's shell icon and type name, and converts bitmaps to icons. SHGetFileInfo fills a
' SHFILEINFO structure, and the icon lookups copy its icon handle into a managed Bitmap before
' destroying that handle. ToIco copies a Bitmap's temporary icon handle into a managed Icon in the
' same way. The three lookups swallow exceptions and return Nothing or an empty string.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Module API_SystemIcon
    Public Const SHGFI_USEFILEATTRIBUTES = &H10
    Public Const SHGFI_SYSICONINDEX = &H4000
    Public Const SHGFI_TYPENAME As Integer = &H400
    Public Const SHGFI_ICON As Int16 = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1
    Public Const SHGFI_LARGEICON As Integer = &H0
    Public Const ILD_TRANSPARENT = 1

    Friend Declare Auto Function SHGetFileInfo Lib "shell32" Alias "SHGetFileInfo" _
     (ByVal pszPath As String, _
      ByVal dwFileAttributes As Int32, _
      ByRef psfi As SHFILEINFO, _
      ByVal cbFileInfo As Int32, _
      ByVal uFlags As Int32) As Int32

    ''' <summary>
    ''' Field order and the fixed sizes 260 and 80 follow the native layout. Marshal.SizeOf of this
    ''' structure is passed as cbFileInfo, so changing a field changes what the shell may write.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Friend Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Int32
        Public dwAttributes As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Public Declare Auto Function DestroyIcon Lib "user32.dll" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Int32

    ''' <summary>Where user32 is missing (Mono), the handle that GetHicon gave is left to the runtime.</summary>
    Private Sub DestroyHicon(ByVal hIcon As IntPtr)
        Try
            DestroyIcon(hIcon)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
        End Try
    End Sub

    ''' <summary>
    ''' Image 转换成 Icon
    ''' </summary>
    ''' <param name="bmp">Bitmap</param>
    ''' <returns>Icon</returns>
    Public Function ToIco(ByVal bmp As Bitmap) As Icon
        If bmp Is Nothing Then Return Nothing
        Dim ip As IntPtr = bmp.GetHicon()
        Try
            ' Icon.FromHandle does not own the handle, so Clone makes an independent icon that
            ' survives DestroyHicon in the Finally block.
            Return CType(Icon.FromHandle(ip).Clone(), Icon)
        Finally
            DestroyHicon(ip)
        End Try
    End Function

    Public Function ToIco(ByVal img As Image) As Icon
        If img Is Nothing Then Return Nothing
        ' Only Bitmap instances can be converted; any other Image, such as a Metafile, yields
        ' Nothing.
        If TypeOf img Is Bitmap Then
            Dim bmp As Bitmap = CType(img, Bitmap)
            Dim ip As IntPtr = bmp.GetHicon()
            Try
                Return CType(Icon.FromHandle(ip).Clone(), Icon)
            Finally
                DestroyHicon(ip)
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 获取小系统图标
    ''' </summary>
    ''' <param name="fileName">文件名</param>
    ''' <returns>bitmap</returns>
    Public Function GetSmallSysFileIco(ByVal fileName As String) As Bitmap
        Dim bmp As Bitmap = Nothing
        Dim icon As Icon = Nothing
        Try
            Dim uFlags As Integer
            uFlags = SHGFI_SMALLICON Or SHGFI_ICON
            Dim shinfo As New SHFILEINFO
            ' Without SHGFI_USEFILEATTRIBUTES the shell inspects the path itself, so fileName
            ' should name an existing file or folder.
            Dim ret As Int32 = SHGetFileInfo(fileName, 0, shinfo, Marshal.SizeOf(shinfo), uFlags)
            If shinfo.hIcon = IntPtr.Zero Then Return Nothing
            icon = icon.FromHandle(shinfo.hIcon)
            ' ToBitmap copies the pixels, so the bitmap stays valid after the icon handle is
            ' destroyed in Finally.
            If Not icon Is Nothing Then bmp = icon.ToBitmap()
        Catch ex As Exception
        Finally
            ' The handle returned with SHGFI_ICON belongs to the caller, and it is destroyed here
            ' even when ToBitmap throws. On the early return for a zero handle, icon is still
            ' Nothing, so nothing is destroyed.
            If icon Is Nothing = False Then
                API_SystemIcon.DestroyIcon(icon.Handle)
            End If
        End Try

        Return bmp
    End Function

    ''' <summary>
    ''' 获取系统文件类型
    ''' </summary>
    ''' <param name="fileName">文件名</param>
    Public Function GetSysFileType(ByVal fileName As String) As String
        Try
            Dim uFlags As Integer
            uFlags = SHGFI_TYPENAME
            Dim shinfo As New SHFILEINFO
            Dim ret As Int32 = SHGetFileInfo(fileName, 0, shinfo, Marshal.SizeOf(shinfo), uFlags)
            ' The return value is not consulted; the result is whatever text the shell left in the
            ' fixed-size type name field.
            Return shinfo.szTypeName
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 获取大系统图标
    ''' </summary>
    ''' <param name="fileName">文件名</param>
    ''' <returns>bitmap</returns>
    Public Function GetLargeSysFileIco(ByVal fileName As String) As Bitmap
        Dim bmp As Bitmap = Nothing
        Dim icon As Icon = Nothing
        Try
            Dim uFlags As Integer
            ' SHGFI_LARGEICON is zero, so leaving out SHGFI_SMALLICON selects the large icon: the
            ' flags are &H100 here against &H101 for the small one.
            uFlags = SHGFI_ICON
            Dim shinfo As New SHFILEINFO
            Dim ret As Int32 = SHGetFileInfo(fileName, 0, shinfo, Marshal.SizeOf(shinfo), uFlags)
            If shinfo.hIcon = IntPtr.Zero Then Return Nothing
            icon = icon.FromHandle(shinfo.hIcon)
            If Not icon Is Nothing Then bmp = icon.ToBitmap()
        Catch ex As Exception
        Finally
            If icon Is Nothing = False Then
                API_SystemIcon.DestroyIcon(icon.Handle)
            End If
        End Try

        Return bmp
    End Function
End Module
