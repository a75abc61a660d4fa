' Runs a user-chosen EXE or BAT tool on a document's organizer data and carries a set of source
' and destination status, revision and version strings for one function type.
' ExtProgramLoadDataAndExecute checks the tool path and calls SaveToClipboard to push the
' OrganizerReader data out. It then runs the tool and waits for it, reads the data back with
' LoadFromClipboard, and judges the tool's answer in ExecuteExtProgResult. ExtProgramSaveData is a
' separate later call that writes the reader back to the file. The constructor seeds the six
' strings, the Source setters derive Destination values, and CreateCML joins them into one line.
Imports BRIDAVEX.Document
Imports BRIDAVEX.Base
Imports System.Data
Imports System.Windows.Forms
Imports CADTeam.Common

'external program communication class
Public Class ExtProgram
    ''' <summary>
    ''' Default revision and version text; the status defaults hold the same word wrapped in double
    ''' quotes, so statuses stay quoted tokens in the CreateCML line.
    ''' </summary>
    Private Const sNone As String = "None"
    ''' <summary>
    ''' None is returned only when the tool is not used; RunSuccessfulyWithoutOrg means the tool ran
    ''' but SaveToClipboard returned DataMissing.
    ''' </summary>
    Public Enum ExternalProgramResults As Integer
        None
        RunSuccessfuly
        RunSuccessfulyWithoutOrg
        RunUnsuccessfuly
    End Enum
    ''' <summary>
    ''' DataLoaded and DataMissing both allow the tool to run; only DataError stops it.
    ''' </summary>
    Private Enum SaveToClpbResults As Integer
        DataLoaded
        DataMissing
        DataError
    End Enum
    'characteristic variables
    Private eFce As FunctionTypes
    ''' <summary>
    ''' Prefix S holds source values and D holds destination values; the SourceRevision and
    ''' SourceVersion setters can overwrite the D fields.
    ''' </summary>
    Private sSStatus As String
    Private sSRevision As String
    Private sSVersion As String
    Private sDStatus As String
    Private sDRevision As String
    Private sDVersion As String
    'creator
    Public Sub New(ByVal eFunction As FunctionTypes)
        eFce = eFunction
        sSStatus = """None"""
        sDStatus = """None"""
        sSRevision = sNone
        sDRevision = sNone
        sSVersion = sNone
        sDVersion = sNone
        ' Function types with no case here keep "None" everywhere; for example, CreateFromSource
        ' gets destination revision "0" and version "0".
        Select Case eFunction
            Case FunctionTypes.CreateFromSource, FunctionTypes.CreateDrawingTempl
                sDStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_IN_EOF) & """"
                sDRevision = "0"
                sDVersion = "0"
            Case FunctionTypes.UpdateSource
                sSStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_INPUT) & """"
                sDStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_WAIT_4_DR) & """"
            Case FunctionTypes.ChangeLibrary, FunctionTypes.CreateDrawing
                sSStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_INPUT) & """"
                sDStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_IN_EOF) & """"
            Case FunctionTypes.ReplaceWithNew
                sSStatus = """" & BRIDAVEX.Document.StatusResolver.GetStatus(STATUS.ST_INPUT) & """"
        End Select
    End Sub
    'function runs external pogram
    Public Function ExtProgramLoadDataAndExecute(ByRef pFileDoc As FileDocument, _
                                                 ByVal bUseExtProgram As Boolean, _
                                                 ByVal sExtProgram As String, _
                                                 ByRef pOrgConfig As OrganizerReader, _
                                                 ByVal bCheckOrgConfig As Boolean, _
                                                 Optional ByVal sCommand As String = "") _
                                                 As ExternalProgramResults
        Dim sMessagesCaption As String = Application.ProductName
        Dim bExtProgramResults As SaveToClpbResults
        ' Stays None only when bUseExtProgram is False; nothing else runs then.
        ExtProgramLoadDataAndExecute = ExternalProgramResults.None
        'run customization
        If (bUseExtProgram) Then
            ' Every branch below that does not set a success value returns RunUnsuccessfuly.
            ExtProgramLoadDataAndExecute = ExternalProgramResults.RunUnsuccessfuly
            'init of config file
            If pOrgConfig Is Nothing Then
                'using for finding config file
                pOrgConfig = New OrganizerReader()
            End If
            'if specified by user accordingly
            If UCase$(FileServer.GetExtensionName(sExtProgram)) = "EXE" Or _
                                                UCase$(FileServer.GetExtensionName(sExtProgram)) = "BAT" Then
                'if the program are pointed to
                If FileServer.FileExists(sExtProgram) Then
                    'save the data to clipboard
                    bExtProgramResults = Me.SaveToClipboard(pFileDoc, pOrgConfig, bCheckOrgConfig)
                    ' DataMissing still launches the tool, with only the file path passed through
                    ' SaveToClpb.
                    If bExtProgramResults <> SaveToClpbResults.DataError Then
                        'run the external program
                        Me.RunExternalProgram(sExtProgram, sCommand)
                        'load the configuration back
                        Me.LoadFromClipboard(pOrgConfig)
                        'compare and take action if some info is not going to be transfered
                        If pOrgConfig.ItemsCountSecond <> 0 Then
                            ' A False result (ERROR or CANCEL) leaves RunUnsuccessfuly and skips
                            ' CompareBuffers.
                            If Me.ExecuteExtProgResult(pOrgConfig, sMessagesCaption) Then
                                pOrgConfig.CompareBuffers(False, False, False)
                                ' DataLoaded maps to RunSuccessfuly and DataMissing maps to
                                ' RunSuccessfulyWithoutOrg; IIf returns Object, which is converted
                                ' to the enum.
                                ExtProgramLoadDataAndExecute = _
                                    IIf(bExtProgramResults = SaveToClpbResults.DataLoaded, _
                                    ExternalProgramResults.RunSuccessfuly, _
                                    ExternalProgramResults.RunSuccessfulyWithoutOrg)
                            End If
                        Else
                            ExtProgramLoadDataAndExecute = _
                                IIf(bExtProgramResults = SaveToClpbResults.DataLoaded, _
                                ExternalProgramResults.RunSuccessfuly, _
                                ExternalProgramResults.RunSuccessfulyWithoutOrg)
                        End If
                    Else
                        ' Reached on DataError, so the tool is never started.
                        MessageBox.Show( _
                                    Singleton(Of LRS).Instance("strCCNoConfig", "#<strCCNoConfig>") & " " & _
                                    Singleton(Of LRS).Instance("strCCExtProgNotBeLaunch", "#<strCCExtProgNotBeLaunch>"), _
                                    sMessagesCaption, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    End If
                Else
                    ' The tool path is placed between two localized text pieces.
                    MessageBox.Show( _
                            Singleton(Of LRS).Instance("strOrgExtProgNotExist1", "#<strOrgExtProgNotExist1>") & _
                            sExtProgram & _
                            Singleton(Of LRS).Instance("strOrgExtProgNotExist2", "#<strOrgExtProgNotExist2>"), _
                            sMessagesCaption, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show( _
                            Singleton(Of LRS).Instance("strOrgIsNotEXEBAT", "#<strOrgIsNotEXEBAT>"), _
                            sMessagesCaption, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            End If
        End If
    End Function
    'function saves data and does some activities 
    Public Sub ExtProgramSaveData(ByRef pFileDoc As FileDocument, _
                                  ByRef pOrgConfig As OrganizerReader, _
                                  Optional ByVal bForceSave As Boolean = False, _
                                  Optional ByVal bWriteOutOfDateFlag As Boolean = False)
        Dim sMessagesCaption As String = Application.ProductName
        ' Writes only when forced or when IsClpbChanged is true. The order SaveToBuffer,
        ' CodeBuffer, SaveToFile is kept, and a failed save only shows a message to the caller.
        If bForceSave = True OrElse pOrgConfig.IsClpbChanged Then
            pOrgConfig.SaveToBuffer(False)
            pOrgConfig.CodeBuffer()
            If Not pOrgConfig.SaveToFile(pFileDoc, True, bWriteOutOfDateFlag) Then
                MessageBox.Show( _
                    Singleton(Of LRS).Instance("strErrorResult", "#<strErrorResult>"), _
                    sMessagesCaption, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
    'execute result of external programs
    Private Function ExecuteExtProgResult(ByVal pOrgConfig As OrganizerReader, _
                                          ByVal sMessagesCaption As String) As Boolean
        ' Reads a copy of the first row of DrawingHeaderSecond: column 1 is a keyword and column 2
        ' is the text to show. ERROR shows an error and returns False, MSG shows a warning and
        ' keeps True, CANCEL returns False silently, and any other keyword returns True. The table
        ' needs at least one row with three columns.
        Dim bOrgResult As Boolean = True
        Dim pDtTable As DataTable
        pDtTable = pOrgConfig.DrawingHeaderSecond.Copy
        If UCase$(pDtTable.Rows(0).Item(1)) = "ERROR" Then
            MessageBox.Show( _
                        pDtTable.Rows(0).Item(2), _
                        sMessagesCaption, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            bOrgResult = False
        End If
        If UCase$(pDtTable.Rows(0).Item(1)) = "MSG" Then
            MessageBox.Show( _
                        pDtTable.Rows(0).Item(2), _
                        sMessagesCaption, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
        End If
        If UCase$(pDtTable.Rows(0).Item(1)) = "CANCEL" Then
            bOrgResult = False
        End If
        pDtTable = Nothing
        Return bOrgResult
    End Function
    'save data to clipboard
    Private Function SaveToClipboard(ByRef pFileDoc As FileDocument, _
                                     ByRef pOrgConfig As OrganizerReader, _
                                     ByVal bCheckOrgData As Boolean) As SaveToClpbResults
        ' OrElse and AndAlso short-circuit, so an already loaded and decoded config skips
        ' LoadFromFile, and DecodeBuffer runs only after LoadFromFile succeeds.
        Dim eExtProgramResults As SaveToClpbResults = _
                SaveToClpbResults.DataError
        'string parc file name
        If pOrgConfig.ConfigIsLoadedDecoded(False) OrElse _
            (pOrgConfig.LoadFromFile(pFileDoc, False) AndAlso _
             pOrgConfig.DecodeBuffer(False)) Then
            'load the data into memory
            pOrgConfig.LoadFromBuffer(False)
            'copy to second items
            pOrgConfig.CopyBufferToSecondOne()
            'save full data
            pOrgConfig.LoadFromBuffer(True)
            'save it to the clipboard
            pOrgConfig.SaveToClpb(pFileDoc.FilePath)
            eExtProgramResults = SaveToClpbResults.DataLoaded
            bCheckOrgData = True
        Else
            ' Without a usable config, the check flag decides the outcome: False still sends the
            ' file path and returns DataMissing, and True returns DataError.
            If Not bCheckOrgData Then
                'empty file without configuration was found
                'save basic data - drawing and file attributes
                pOrgConfig.SaveToClpb(pFileDoc.FilePath)
                eExtProgramResults = SaveToClpbResults.DataMissing
            Else
                eExtProgramResults = SaveToClpbResults.DataError
            End If
        End If
        Return eExtProgramResults
    End Function
    'load configuration file
    Private Sub LoadFromClipboard(ByRef pOrgConfig As OrganizerReader)
        pOrgConfig.LoadFromClpb()
    End Sub
    'run external program
    Private Sub RunExternalProgram(ByVal sExtProgram As String, ByVal sCommand As String)
        ' A space is put before a non-blank command only; for example, "tool.exe" with "-x" gives
        ' "tool.exe -x", and a blank command gives the bare path.
        If Trim(sCommand) <> "" Then
            sCommand = " " + sCommand
        End If
        ' Wait is True, so the call blocks until the tool exits; this is why LoadFromClipboard
        ' afterwards sees the tool's output.
        Shell(sExtProgram & sCommand, AppWinStyle.NormalFocus, True)
    End Sub
    'characteristic methods - properties
    Property SourceStatus() As String
        Get
            Return sSStatus
        End Get
        Set(ByVal Value As String)
            sSStatus = Value
        End Set
    End Property
    Property SourceRevision() As String
        Get
            Return sSRevision
        End Get
        Set(ByVal Value As String)
            sSRevision = Value
            ' Copy, move and ChangeLibrary copy the revision to the destination, while
            ' UpdateSource and CreateDrawing add one. For example, "3" gives "4", and non-numeric
            ' text such as "None" gives Val 0, so "1".
            Select Case eFce
                Case FunctionTypes.CopySource, FunctionTypes.MoveSource, FunctionTypes.ChangeLibrary
                    sDRevision = Value
                Case FunctionTypes.UpdateSource, FunctionTypes.CreateDrawing
                    sDRevision = Val(Value) + 1
            End Select
        End Set
    End Property
    Property SourceVersion() As String
        Get
            Return sSVersion
        End Get
        Set(ByVal Value As String)
            sSVersion = Value
            ' Copy and move copy the version, UpdateSource and CreateDrawing reset it to "0", and
            ' ChangeLibrary adds one, for example "2" gives "3". Setting a Destination property
            ' after this overrides the derived value.
            Select Case eFce
                Case FunctionTypes.CopySource, FunctionTypes.MoveSource
                    sDVersion = Value
                Case FunctionTypes.UpdateSource, FunctionTypes.CreateDrawing
                    sDVersion = "0"
                Case FunctionTypes.ChangeLibrary
                    sDVersion = Val(Value) + 1
            End Select
        End Set
    End Property
    Property DestinationStatus() As String
        Get
            Return sDStatus
        End Get
        Set(ByVal Value As String)
            sDStatus = Value
        End Set
    End Property
    Property DestinationRevision() As String
        Get
            Return sDRevision
        End Get
        Set(ByVal Value As String)
            sDRevision = Value
        End Set
    End Property
    Property DestinationVersion() As String
        Get
            Return sDVersion
        End Get
        Set(ByVal Value As String)
            sDVersion = Value
        End Set
    End Property
    'create command line of characteristics
    Public Function CreateCML() As String

        ' The order is source status, destination status, source revision, destination revision,
        ' source version, destination version. For example, a function type without a constructor
        ' case gives "None" "None" None None None None, with the two statuses quoted.
        CreateCML = sSStatus & " " & sDStatus & " " _
                    & sSRevision & " " & sDRevision & " " & sSVersion & " " & sDVersion
    End Function
    Public Function CreateXML() As String
        Return String.Empty
    End Function
End Class
