' Fixes the root and node names of a process response XML document, and builds its file name and
' search pattern from the private extension.
Namespace XMLConst
Public Class IOProcessResponse


    Private Const FILE_EXT As String = "prcresponse"

    ''' <summary>
    ''' prcresponse
    ''' </summary>
    Public Const ROOT_PROCESSRESPONSE As String = "PROCESSRESPONSE"

    Public Const NODE_CTXHOST As String = "CTXHOST"

    Public Const NODE_CTXID As String = "CTXID"

    Public Const NODE_USER As String = "USER"

    Public Const NODE_DATE As String = "DATE"

    Public Const NODE_EXECRETNUMBER As String = "EXECRETNUMBER"

    Public Const NODE_EXECRETDESCRIPTION As String = "EXECRETDESCRIPTION"

    Public Const NODE_ERRORPAGE As String = "ERRORPAGE"

    Public Const NODE_EXITPAGE As String = "EXITPAGE"

    ''' <summary>
    ''' parametri di output
    ''' </summary>
    Public Const NODE_OUTPUTPARAMETERS As String = "OUTPUTPARAMETERS"

    ''' <summary>
    ''' Appends a dot and the extension: "job1" gives "job1.prcresponse". A name that already has an
    ''' extension gets a second one.
    ''' </summary>
    Public Shared Function GetFileName(fileNameWithoutExtension As String) As String
        Return fileNameWithoutExtension & "." & FILE_EXT
    End Function

    ''' <summary>
    ''' Returns "*.prcresponse", a pattern for listing response files in a folder.
    ''' </summary>
    Public Shared Function GetFilter() As String
        Return "*." & FILE_EXT
    End Function

End Class
End Namespace
