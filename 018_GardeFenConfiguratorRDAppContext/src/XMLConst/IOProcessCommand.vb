Namespace XMLConst
Public Class IOProcessCommand


    Private Const FILE_EXT As String = "prccommand"

    ''' <summary>
    ''' prccommand
    ''' </summary>
    Public Const ROOT_PROCESSCOMMAND As String = "PROCESSCOMMAND"


    ''' <summary>
    ''' CTXHOST and CTXID are the same element names as in IOProcessResponse.
    ''' </summary>
    Public Const NODE_CTXHOST As String = "CTXHOST"

    Public Const NODE_CTXID As String = "CTXID"


    Public Const NODE_PROCESSTITLE As String = "PROCESSTITLE"

    Public Const NODE_PROCESSDESC As String = "PROCESSDESC"


    Public Const NODE_PROCESSFILENAME As String = "PROCESSFILENAME"

    Public Const NODE_PROCESSFULLFILENAME As String = "PROCESSFULLFILENAME"

    ''' <summary>
    ''' url parameters
    ''' </summary>
    Public Const NODE_URLPAR As String = "URLPAR"

    ''' <summary>
    ''' User
    ''' </summary>
    Public Const NODE_USER As String = "USER"

    ''' <summary>
    ''' Data
    ''' </summary>
    Public Const NODE_DATE As String = "DATE"

    ''' <summary>
    ''' All client info ipandport... etc...
    ''' </summary>
    Public Const NODE_CLIENT As String = "CLIENT"

    ''' <summary>
    ''' input parameters dataset xml
    ''' </summary>
    Public Const NODE_INPUTPARAMETERS As String = "INPUTPARAMETERS"

    ''' <summary>
    ''' input parameters dataset xml
    ''' </summary>
    Public Const NODE_IODATA As String = "IODATA"

    ''' <summary>
    ''' input dataset xml file name
    ''' </summary>
    Public Const NODE_INPUTPARAMETERSFILENAME As String = "INPUTPARAMETERSFILENAME"

    ''' <summary>
    ''' The member name says TRACECALLER but the element written is REMOTEURL; match on the value.
    ''' </summary>
    Public Const NODE_TRACECALLER As String = "REMOTEURL"

    Public Const NODE_TRACEBROWSER As String = "BROWSERINFO"

    ''' <summary>
    ''' Appends the fixed extension without checking the input. "job" gives "job.prccommand", and a
    ''' name already ending in .prccommand gets the extension twice.
    ''' </summary>
    Public Shared Function GetFileName(fileNameWithoutExtension As String) As String
        Return fileNameWithoutExtension & "." & FILE_EXT
    End Function

    ''' <summary>
    ''' Returns "*.prccommand", a bare wildcard with no description|pattern pair like those in
    ''' FileDialogFilters.
    ''' </summary>
    Public Shared Function GetFilter() As String
        Return "*." & FILE_EXT
    End Function


End Class
End Namespace
