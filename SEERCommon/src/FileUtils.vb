Imports System.Drawing
Imports System.IO

''' <summary>
''' File-name and screen helpers of the SEER calculators.
''' </summary>
Public Module FileUtils

    Private mDpiX As Single = 0

    '***************************************************************************
    ' Scales a width or position given for 96 dpi to the screen's horizontal dpi.
    '***************************************************************************
    Public Function SEDPIHelperScalePixelsX(ByVal Pixels As Integer) As Integer
        If mDpiX = 0 Then
            Try
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    mDpiX = g.DpiX
                End Using
            Catch ex As Exception
                mDpiX = 96
            End Try
            If mDpiX <= 0 Then mDpiX = 96
        End If
        Return CInt(Math.Round(Pixels * mDpiX / 96.0F))
    End Function

    '***************************************************************************
    ' The file a design's partner part is kept in: the saved name when that file
    ' is there, else the saved file name in the folder of the given document.
    '***************************************************************************
    Public Function GetEditFileName(ByVal DocumentFileName As String, ByVal SavedFileName As String) As String
        If SavedFileName Is Nothing OrElse SavedFileName.Trim() = "" Then Return ""
        If File.Exists(LocalPath(SavedFileName)) Then Return SavedFileName
        Dim lFolder As String = ""
        If DocumentFileName IsNot Nothing Then
            Dim lCut As Integer = DocumentFileName.LastIndexOfAny(New Char() {"\"c, "/"c})
            If lCut >= 0 Then lFolder = DocumentFileName.Substring(0, lCut + 1)
        End If
        Dim lName As String = SavedFileName.Substring(SavedFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        Return lFolder & lName
    End Function

    '***************************************************************************
    ' A document path as the other workstations see it. Without mapped network
    ' drives (as here) the path is already that and is returned unchanged.
    '***************************************************************************
    Public Function MakeUNCPathIfNeeded(ByVal FileName As String) As String
        Return FileName
    End Function

    ''' <summary>A path written with "\" (as the callers join them) in this system's form.</summary>
    Friend Function LocalPath(ByVal FileName As String) As String
        If FileName Is Nothing Then Return ""
        If Path.DirectorySeparatorChar = "\"c Then Return FileName
        Return FileName.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

End Module
