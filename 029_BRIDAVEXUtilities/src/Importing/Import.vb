' Registers files with the database in three ways: standard catalog files, which are read into a
' Document.Category and synchronized; smart-installer multipart files, which are synchronized with
' GUIDs supplied by the caller; and existing non-standard files, optionally with their file links.
' The public entry points Import_STD, Import_Smart and Import_EXIST loop over paths and raise
' MainCountChange and MainItemChange for the outer progress. They hand each path to RegisterCat,
' RegisterCatSmart or Import_EXIST_file. While a catalog is read, its events are wired to handlers
' that raise the Sub* progress events. The shared _AbortReg flag, passed by reference to handlers
' and reading calls, ends the loops, and _Update decides whether missing files are marked and
' known entries resynchronized. LoadFiles gathers paths from folders, and the paths are recorded
' through DB.Administrative.Add_Path.
#Region "Imports"

Imports BRIDAVEX.Base.ConnectionStringKey
Imports BRIDAVEX.Base
Imports BRIDAVEX.FileDialog
Imports BRIDAVEX.Document
Imports System.IO
Imports BRIDAVEX.GUIDS
Imports AlleVia.Common
Imports AlleVia.Common.Streams


#End Region ' Imports

Namespace Importing

    ''' <summary>
    ''' Class for importing files to the BRIDAVEX-database
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Import
        Implements I_MainSubProcess


#Region "Variables"

        ''' <summary>
        ''' Set by every constructor; it is a disabled logger when no log file is given. Import_STD,
        ''' the collection overload of Import_Smart and the collection overload of Import_EXIST
        ''' close it at the end of their run.
        ''' </summary>
        Private _Logger As ImpLogger

        ''' <summary>
        ''' Abort flag shared by all loops. It is handed ByRef to AbortEnable and UserError
        ''' handlers, to ReadSmapInfo, Synchronize and File_ReadAllLinks, so any of them can set it.
        ''' Within this class it goes back to False only through the _cancelNextAbortReg check in
        ''' Import_STD.
        ''' </summary>
        Private _AbortReg As Boolean
        ''' <summary>
        ''' Object has canceled the next abort-registration event.
        ''' </summary>
        Private _cancelNextAbortReg As Boolean

        ''' <summary>
        ''' Also steers ImportNCF, Import_EXIST_file, e_RegFileLink and e_getSynchrUserDoc. When
        ''' True, files that are gone are marked MISSING by path or resynchronized, and documents
        ''' already known by path are synchronized again.
        ''' </summary>
        Private _Update As Boolean 'for option registerSTD -true if files have to added or updated , false if only files missing in db have to be added
#End Region

#Region "lng"

        ''' <summary>
        ''' Each text is fetched once, when the type is first used, through Singleton(Of
        ''' LRS).Instance with its key and a "#&lt;key&gt;" fallback, then reused by every instance
        ''' and call.
        ''' </summary>
        Private Shared lng_dbaReadChars As String = Singleton(Of LRS).Instance("dbaReadChars", "#<dbaReadChars>")
        Private Shared lng_dbaReadStruct As String = Singleton(Of LRS).Instance("dbaReadStruct", "#<dbaReadStruct>")
        Private Shared lng_strReadFileStruct As String = Singleton(Of LRS).Instance("strReadFileStruct", "#<strReadFileStruct>")
        Private Shared lng_strExecPartEdit As String = Singleton(Of LRS).Instance("strExecPartEdit", "#<strExecPartEdit>")
        Private Shared lng_dbaMissingLink As String = Singleton(Of LRS).Instance("dbaMissingLink", "#<dbaMissingLink>")
        Private Shared lng_strIMMissingLinks As String = Singleton(Of LRS).Instance("strIMMissingLinks", "#<strIMMissingLinks>")
        Private Shared lng_strImpFile As String = Singleton(Of LRS).Instance("strImpFile", "#<strImpFile>")
        Private Shared lng_strReadingFiles As String = Singleton(Of LRS).Instance("strReadingFiles", "#<strReadingFiles>")
        Private Shared lng_strWriteLinks As String = Singleton(Of LRS).Instance("strWriteLinks", "#<strWriteLinks>")
        ''' <summary>
        ''' Lowercased once at load time, unlike the other texts.
        ''' </summary>
        Private Shared lng_strFiles As String = Singleton(Of LRS).Instance("strFiles", "#<strFiles>").ToLower()
        Private Shared lng_strOK As String = Singleton(Of LRS).Instance("strOK", "#<strOK>")
        Private Shared lng_impLinkAdded As String = Singleton(Of LRS).Instance("impLinkAdded", "#<impLinkAdded>")
        Private Shared lng_impLinkNotinSTDfolder As String = Singleton(Of LRS).Instance("impLinkNotinSTDfolder", "#<impLinkNotinSTDfolder>")
        Private Shared lng_impFileNotinSTDfolder As String = Singleton(Of LRS).Instance("impFileNotinSTDfolder", "#<impFileNotinSTDfolder>")
        Private Shared lng_strChooseSTD As String = Singleton(Of LRS).Instance("strChooseSTD", "#<strChooseSTD>")
        Private Shared lng_dbaAddUCannotAddfolder As String = Singleton(Of LRS).Instance("dbaAddUCannotAddfolder", "#<dbaAddUCannotAddfolder>")

#End Region

#Region "constructor"
        ''' <summary>
        ''' Constructor without paths. paths can be obtained with the page function LoadFiles
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(update As Boolean)
            ' No log file: the logger is created disabled with empty path and header.
            _Logger = New ImpLogger(False, "", "")
            _Update = update
        End Sub
        ''' <summary>
        ''' Constructor to initalize settings
        ''' </summary>
        ''' <param name="logfile">path and file if logile is ised</param>
        ''' <remarks></remarks>
        Sub New(logfile As String, update As Boolean)
            ' An empty logfile turns logging off; otherwise the log gets the application's product
            ' name as header.
            If logfile = "" Then
                _Logger = New ImpLogger(False, "", "")
            Else
                _Logger = New ImpLogger(True, logfile, Application.ProductName)
            End If
            _Update = update
        End Sub
        ''' <summary>
        ''' Same as the previous constructor, except the log header is chosen by the caller.
        ''' </summary>
        Sub New(ByVal logfile As String, ByVal newLogHeader As String, update As Boolean)
            If logfile = "" Then
                _Logger = New ImpLogger(False, "", "")
            Else
                _Logger = New ImpLogger(True, logfile, newLogHeader)
            End If
            _Update = update
        End Sub


#End Region

#Region "Events"
        ''' <summary>
        ''' Event for disabling the cancal control
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub OnAbortEnable() ' | AbortEnable
            ' The field itself is passed by reference, so a handler that sets Abort to True
            ' changes _AbortReg directly. Callers such as ForAbort and the Import_EXIST loops read
            ' it right after raising.
            RaiseEvent AbortEnable(_AbortReg)
        End Sub
        ''' <summary>
        ''' Handlers receive the live abort flag; setting it True ends the running loop at its next
        ''' check.
        ''' </summary>
        Public Event AbortEnable(ByRef Abort As Boolean) Implements I_MainSubProcess.AbortEnable
        ''' <summary>
        ''' Notification about an error
        ''' </summary>
        ''' <param name="file">display name of the corresponding object</param>
        ''' <param name="message">error message</param>
        ''' <remarks></remarks>
        Protected Sub OnErrorOccurred(ByVal [file] As String, message As String) ' | ErrorOccurred
            RaiseEvent ErrorOccurred([file], message)
        End Sub
        Public Event ErrorOccurred(ByVal [file] As String, message As String) Implements I_MainSubProcess.ErrorOccurred
        ''' <summary>
        ''' Notification for the number of primary files
        ''' </summary>
        ''' <param name="count"></param>
        ''' <remarks></remarks>
        Protected Sub OnMainCountChange(count As Integer) ' | MainCountChange
            RaiseEvent MainCountChange(count)
        End Sub
        Public Event MainCountChange(count As Integer) Implements I_MainSubProcess.MainCountChange
        ''' <summary>
        ''' Notification for the current primary file
        ''' </summary>
        ''' <param name="descrip">descrip of the item</param>
        ''' <param name="index">index of the item</param>
        ''' <remarks></remarks>
        Protected Sub OnMainItemChange(ByVal descrip As String, index As Integer) ' | MainItemChange
            RaiseEvent MainItemChange(descrip, index)
        End Sub
        Public Event MainItemChange(ByVal descrip As String, index As Integer) Implements I_MainSubProcess.MainItemChange
        ''' <summary>
        ''' Indicates the number of secondary files
        ''' </summary>
        ''' <param name="count"></param>
        ''' <remarks></remarks>
        Protected Sub OnSubCountChange(count As Integer) ' | SubCountChange
            RaiseEvent SubCountChange(count)
        End Sub
        Public Event SubCountChange(count As Integer) Implements I_MainSubProcess.SubCountChange
        ''' <summary>
        ''' Notification for the current secondary file
        ''' </summary>
        ''' <param name="descrip">descrip of the item</param>
        ''' <param name="index">index of the item</param>
        ''' <remarks></remarks>
        Protected Sub OnSubItemChange(ByVal descrip As String, index As Integer) ' | SubItemChange
            RaiseEvent SubItemChange(descrip, index)
        End Sub
        Public Event SubItemChange(ByVal descrip As String, index As Integer) Implements I_MainSubProcess.SubItemChange
        ''' <summary>
        ''' Notification for user information which are not shown elsewhere
        ''' </summary>
        ''' <param name="descrip">actual user information</param>
        ''' <remarks></remarks>
        Protected Sub OnSubItemTextChange(ByVal descrip As String) ' | SubItemTextChange
            RaiseEvent SubItemTextChange(descrip)
        End Sub
        Public Event SubItemTextChange(ByVal descrip As String) Implements I_MainSubProcess.SubItemTextChange

        ''' <summary>
        ''' Decides if a part should be editable (2. modified or 3.copied)
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub OnPartEditNeeded(ByRef c As Document.Category, sPAth As String, msgText As String) ' | 2. modified PartEditNeeded
            ' c is passed ByRef, so a handler may hand back a catalog. RegisterCat and
            ' RegisterCatSmart test c for Nothing afterwards to choose between an error entry and
            ' an OK entry in the log.
            RaiseEvent PartEditNeeded(c, sPAth, msgText)
        End Sub
        ''' <summary>
        ''' Needed to decide what to do when a part is about to change
        ''' </summary>
        ''' <remarks></remarks>
        Public Event PartEditNeeded(ByRef c As Document.Category, sPAth As String, msgText As String) ' | 2. modified PartEditNeeded

        ''' <summary>
        ''' The abort flag is passed by reference so the handler of the missing-link dialog can stop
        ''' the run.
        ''' </summary>
        Protected Sub OnMissingLink(D As I_Document, miss As String, ByRef Abort As Boolean)
            RaiseEvent MissingLink(D, miss, Abort)
        End Sub

        ''' <summary>
        ''' Raised when the log header cannot be written. _AbortReg is handed over by reference, so
        ''' the handler can cancel the whole run before its first file.
        ''' </summary>
        Protected Sub onUSERErrorOccured(filename As String, text As String, ByRef Abort As Boolean)
            RaiseEvent UserError(filename, text, Abort)
        End Sub
        ''' <summary>
        ''' for handling of file-dialog "missing link"
        ''' </summary>
        ''' <remarks></remarks>
        Public Event MissingLink(ByVal d As I_Document, ByVal missFIle As String, ByRef Abort As Boolean)

        Public Event UserError(filename As String, errtext As String, ByRef Abort As Boolean)
#End Region


#Region "STD"

        ''' <summary>
        ''' Wraps the single path in a one-entry dictionary keyed and valued by that path. It
        ''' records the path as a standard path (STD True) before registration, then runs the
        ''' collection overload with startIndex 1 and its link, version and multipart settings.
        ''' </summary>
        Public Sub Import_STD(ByVal path As String, ByVal bCheckVersion As Boolean, ByVal bWithLInks As Boolean, logtext As String, multipart As Boolean)

            Dim paths As CountableWrapStringDict = New CountableWrapStringDict(New Dictionary(Of String, String))
            paths.Dictionary.Add(path, path)

            Me.SavePaths2DB(paths, True)
            Me.Import_STD(paths, bCheckVersion, bWithLInks, logtext, multipart)
        End Sub


        ''' <summary>
        ''' Main procedure for importing STDfILEs  =====> s$+=@sepa$+sType$+@sepa$+sVersion$+@sepa$+sGUID$ 
        ''' </summary>
        ''' <param name="filePaths"></param>
        ''' <param name="bCheckVersion"></param>
        ''' <param name="bWithLInks"></param>
        ''' <param name="startIndex">only update if registered CAD-compiled multipar's STDlist has more elemts, else start from 1</param>
        ''' <remarks>Update from Teamcenter</remarks>
        Public Sub Import_STD(ByVal filePaths As ICountable, ByVal bCheckVersion As Boolean, ByVal bWithLInks As Boolean, logtext As String, ByVal MULTIpart As Boolean, Optional ByVal startIndex As Integer = 1)
            ' index counts every enumerated path, including those skipped before startIndex. With
            ' startIndex 3, the first two paths only raise MainItemChange with indexes 1 and 2,
            ' and registration starts at the third.
            Dim index As Integer = 0

            Dim D As Document.Category
            Dim path As String
            ' A LogCreationFailedException is reported through UserError and the run continues;
            ' the handler may set _AbortReg, which stops the loop at its first check.
            Try
                _Logger.Log(logtext)
            Catch ex As LogCreationFailedException
                onUSERErrorOccured("", ex.Message, _AbortReg)
            End Try
            _Logger.Log()
            ' RaiseEvents on DB.DBCat stays False for the whole loop and is set back to True after
            ' it.
            DB.DBCat.RaiseEvents = False

            OnMainCountChange(filePaths.Count)
            For Each path In filePaths

                index = index + 1

                OnMainItemChange(path, index)

                ' Checked before the abort test: a CancelNextAbortReg raised by a catalog while
                ' the previous path was handled clears an abort set during that path. The next
                ' path is therefore still processed, and the request is used up after one
                ' iteration.
                If _cancelNextAbortReg Then
                    _AbortReg = False
                    _cancelNextAbortReg = False
                End If

                If _AbortReg Then Exit For

                If index >= startIndex Then

                    ' RegisterCat returns Nothing when the file or its DAT file is missing, on
                    ' abort, or when reading failed without a handler-supplied catalog; only a
                    ' returned catalog gets link handling, progress and Clear.
                    D = RegisterCat(path, bCheckVersion, True, MULTIpart)

                    If D IsNot Nothing Then
                        If bWithLInks Then
                            ' The catalog entry at index -2 is the document whose links are read;
                            ' links are handled only when that entry exists and its status is OK.
                            If D(-2) IsNot Nothing Then
                                If D(-2).StatusID = STATUS.OK Then
                                    OnSubItemTextChange(lng_strReadingFiles)
                                    Dim d_main As DBDocument = DirectCast(D(-2), DBDocument)
                                    'read filelinks of dmain
                                    Dim colNewIFiles As New STDDocArray
                                    Dim rslt_IFiles As New Specialized.StringCollection
                                    ' Fills colNewIFiles with one DBDocument per link and
                                    ' rslt_IFiles with strings; the abort flag is passed by
                                    ' reference so reading can stop the run.
                                    d_main.File_ReadAllLinks(colNewIFiles, rslt_IFiles, _AbortReg, False, False)

                                    OnSubCountChange(colNewIFiles.Count)

                                    Dim counter As Integer = 0
                                    ' Each link that exists and lies in a standard folder is
                                    ' registered as its own catalog, without log lines and without
                                    ' the multipart rule, and then takes the main document's ID. A
                                    ' link outside the standard folders is logged and reported; a
                                    ' link that does not exist is only reported. counter starts at
                                    ' 0, so sub progress runs from 0 to Count-1.
                                    For Each [iF] As DictionaryEntry In colNewIFiles
                                        Dim dLink As DBDocument = DirectCast([iF].Value, DBDocument)
                                        If FileServer.FileExists(dLink.FilePath) Then
                                            If Core.IsStdFolder(dLink.FilePath) Then
                                                RegisterCat(dLink.FilePath, bCheckVersion, False, False)
                                                dLink.ID = d_main.ID
                                                _Logger.Log(String.Format(lng_impLinkAdded, dLink.FilePath))
                                            Else
                                                Dim tx As String = String.Format(lng_impLinkNotinSTDfolder, dLink.FilePath)
                                                _Logger.Log(tx)
                                                OnErrorOccurred(dLink.FilePath, tx)
                                            End If
                                        Else
                                            OnErrorOccurred(dLink.FilePath, Singleton(Of LRS).Instance("impLinkDoesnotExist", "#<impLinkDoesnotExist>"))
                                        End If

                                        OnSubItemChange(dLink.FilePath, counter)
                                        counter += 1
                                    Next
                                    ' Runs only after every link has been registered, so
                                    ' DB_UpdateMainLinks sees all link entries, first for each
                                    ' link and then for the main document.
                                    For Each [iF] As DictionaryEntry In colNewIFiles
                                        Dim Value As DBDocument = DirectCast([iF].Value, DBDocument)
                                        'synchro links
                                        Value.DB_UpdateMainLinks()
                                    Next
                                    'synchro links
                                    d_main.DB_UpdateMainLinks()
                                End If
                            End If
                        End If
                        ' Updated only for paths that produced a catalog.
                        RegisterStandardOptions.ProgressPosition = index
                        ' On abort the loop ends without clearing the current catalog; otherwise
                        ' the catalog is emptied before the next path.
                        If _AbortReg Then
                            Exit For
                        Else
                            D.Clear()
                        End If
                    End If
                End If
            Next

            ' After the loop, events are re-enabled, the log is closed and a collection is forced.
            ' DeleteDefaultFiles runs only when the run finished without an abort.
            DB.DBCat.RaiseEvents = True
            _Logger.Close()
            GC.Collect()
            If Not _AbortReg Then RegisterStandardOptions.DeleteDefaultFiles()


        End Sub


#End Region

#Region "Importing EDS .Smart-installer files"
        ''' <summary>
        ''' 
        ''' </summary>
        ''' <returns>succesful</returns>
        ''' <remarks></remarks>
        Public Function Import_Smart(Multipars As Collection, bCheckVersion As Boolean, logtext As String) As Boolean
            ' Returns True when every multipart name lies in a standard folder, and also when the
            ' collection is empty. Any name outside the standard folders is logged and turns the
            ' result False but does not stop the loop. The result says nothing about whether
            ' registration itself succeeded.
            Dim status As Boolean
            Try
                _Logger.Log(logtext)
            Catch ex As LogCreationFailedException
                onUSERErrorOccured("", ex.Message, _AbortReg)
            End Try
            _Logger.Log()
            status = True
            OnMainCountChange(Multipars.Count)
            Dim index As Integer = 1
            Dim multipar As SMARTINSTALLER.Multipar
            For Each multipar In Multipars
                ' Checked before each item, so an abort set while the previous multipart was
                ' registered skips all remaining ones.
                If _AbortReg Then Exit For

                OnMainItemChange(multipar.Name, index)
                index += 1

                If Core.IsStdFolder(multipar.Name) Then

                    Import_Smart(multipar.Name, multipar.GUIDs, bCheckVersion)
                Else
                    status = False
                    Dim tx As String = String.Format(lng_impFileNotinSTDfolder, multipar.Name)
                    _Logger.Log(tx)
                End If
            Next
            _Logger.Close()
            GC.Collect()
            Return status
        End Function

        ''' <summary>
        ''' Registers the multipart with its GUID dictionary and log lines turned on, then records
        ''' the multipart's parent folder, not the file, as a standard path. Catalog events on
        ''' DB.DBCat are off only for this call.
        ''' </summary>
        Public Sub Import_Smart(Multipar As String, Guids As Dictionary(Of String, String), bCheckVersion As Boolean)
            DB.DBCat.RaiseEvents = False

            RegisterCatSmart(Multipar, Guids, bCheckVersion, True)

            Dim paths As New CountableWrapStringDict(New Dictionary(Of String, String))
            paths.Dictionary.Add(FileServer.GetParentFolderName(Multipar), FileServer.GetParentFolderName(Multipar))
            Me.SavePaths2DB(paths, True)

            DB.DBCat.RaiseEvents = True
        End Sub


#End Region 'multipar

#Region "registration of nc files"

#Region "public events/handlers for catalog-module"
        ''' <summary>
        ''' eventhandler for catalog: update progressbar
        ''' </summary>
        ''' <param name="D">displayname of the actual document</param>
        ''' <param name="ABORT">can the test canceled</param>
        ''' <param name="i">current position</param>
        ''' <remarks></remarks>
        Private Sub catShowPrg(ByRef D As String, ByRef ABORT As Boolean, ByVal i As Integer)
            ' Handler for DBSynchroDone: it raises AbortEnable so the UI can set the flag, copies
            ' the flag into the catalog's ByRef parameter so synchronization can stop, then
            ' reports the document and position as sub progress.
            OnAbortEnable()
            ABORT = _AbortReg
            OnSubItemChange(D, i)
        End Sub
        ''' <summary>
        ''' Provides a common interface to the abort-enable eventhandler
        ''' </summary>
        ''' <param name="Abort">can the test canceled</param>
        ''' <remarks></remarks>
        Private Sub ForAbort(ByRef Abort As Boolean)
            ' Handler for SIReadComplete: it asks AbortEnable handlers for an abort and passes the
            ' answer back to the catalog.
            OnAbortEnable()
            Abort = _AbortReg
        End Sub
        ''' <summary>
        ''' eventhandler to run the abort precedure,set progress label
        ''' </summary>
        ''' <param name="Abort">can the test canceled</param>
        ''' <remarks></remarks>
        Private Sub catPropsBeginLoad(ByRef Abort As Boolean)
            ' Handler for PropsBeginLoad: it does the same abort exchange and shows the text for
            ' reading characteristics.
            OnAbortEnable()
            Abort = _AbortReg
            OnSubItemTextChange(lng_dbaReadChars)
        End Sub
        ''' <summary>
        ''' The notification to stop the next abort-registration is triggered.
        ''' </summary>
        Private Sub CancelNextAbortReg()
            ' Only records the request; Import_STD consumes it at the start of its next iteration,
            ' and no other loop in this class reads it.
            _cancelNextAbortReg = True
        End Sub

        ''' <summary>
        ''' eventhandler to run the abort precedure, set progress label
        ''' </summary>
        ''' <param name="Abort">can the test canceled</param>
        ''' <remarks></remarks>
        Private Sub catDocBeginLoad(ByRef Abort As Boolean)
            ' Handler for DocBeginLoad: it does the same abort exchange and shows the text for
            ' reading the structure.
            OnAbortEnable()
            Abort = _AbortReg
            OnSubItemTextChange(lng_dbaReadStruct)
        End Sub


#End Region

        ''' <summary>
        ''' Adding events to string catalog for event-driven progress bar
        ''' </summary>
        ''' <param name="c"></param>
        ''' <remarks></remarks>
        Private Sub AddCatHAndlers(ByVal c As Document.Category)
            ' Must be paired with RemoveCatHandlers on the same instance; RegisterCat and
            ' RegisterCatSmart remove them before returning, so a returned catalog no longer calls
            ' back into this object.
            If c Is Nothing Then Exit Sub
            AddHandler c.DBMaxSynchroCount, AddressOf OnSubCountChange
            AddHandler c.DBSynchroDone, AddressOf catShowPrg
            AddHandler c.SIReadComplete, AddressOf ForAbort
            AddHandler c.DocBeginLoad, AddressOf catDocBeginLoad
            AddHandler c.PropsBeginLoad, AddressOf catPropsBeginLoad
            AddHandler c.CancelNextAbortReg, AddressOf CancelNextAbortReg
            AddHandler c.DBError, AddressOf OnErrorOccurred
        End Sub
        ''' <summary>
        ''' Removing events to string catalog for event-driven progress bar
        ''' </summary>
        ''' <param name="c"></param>
        ''' <remarks></remarks>
        Private Sub RemoveCatHandlers(ByVal c As Document.Category)
            ' Detaches exactly the seven handlers AddCatHAndlers attaches; a Nothing catalog is
            ' ignored.
            If c Is Nothing Then Exit Sub
            RemoveHandler c.DBMaxSynchroCount, AddressOf OnSubCountChange
            RemoveHandler c.DBSynchroDone, AddressOf catShowPrg
            RemoveHandler c.SIReadComplete, AddressOf ForAbort
            RemoveHandler c.DocBeginLoad, AddressOf catDocBeginLoad
            RemoveHandler c.PropsBeginLoad, AddressOf catPropsBeginLoad
            RemoveHandler c.CancelNextAbortReg, AddressOf CancelNextAbortReg
            RemoveHandler c.DBError, AddressOf OnErrorOccurred
        End Sub


        ''' <summary>
        ''' Registration of a catalog from file
        ''' </summary>
        ''' <param name="sPath">file</param>
        ''' <returns>filled catalog</returns>
        ''' <remarks></remarks>
        Private Function RegisterCat(ByVal sPath As String, ByVal checkVer As Boolean, log As Boolean, MULTIpart As Boolean) As Document.Category
            ' Returns a synchronized catalog, Nothing, or a catalog supplied by a PartEditNeeded
            ' handler. The test uses And, so both FileExists and DAT_fileExists are always
            ' evaluated. When either file is missing, the stored document is loaded by path and
            ' synchronized, except when _Update and MULTIpart are both True; then nothing is done.
            ' That branch always returns Nothing.
            Dim c As Document.Category
            If Not (FileServer.FileExists(sPath) And FileServer.DAT_fileExists(sPath)) Then
                If _Update = False OrElse MULTIpart = False Then

                    Dim D As New StdDocument(sPath)
                    Try

                        DB.DBDoc.GetDoc(sPath, D, Core.DocAll)

                    Catch ex As FileDocument.NCFCannotResolveException
                        _Logger.Log(ex.Message)
                    End Try

                    D.Synchronize()
                End If
                Return Nothing
            Else

                ' Handlers are attached before reading so that ReadSmapInfo and Synchronize report
                ' progress and can be aborted; the sub counter is reset to 0 first.
                c = New Document.Category()
                c.CheckVersion = checkVer

                AddCatHAndlers(c)

                OnSubCountChange(0)

                OnSubItemTextChange(lng_strReadFileStruct)

                Dim proceed As Boolean = True

                Try
                    ' On the two platform settings checked here, the managed path is resolved and
                    ' checked before reading; a FilenameExistsInDB raised anywhere in this Try
                    ' ends in its own catch below.
                    If Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTER Or Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTERandEdS Then
                        Dim mngPath As String = FileServer.GetManagedPath(sPath, False)
                        FileServer.CheckExistingManaged(mngPath)
                    End If

                    ' Fills the catalog from the file; the abort flag is passed by reference.
                    c.ReadSmapInfo(sPath, _AbortReg, False, False, True)
                    ' Without update, on those platforms, each catalog document is checked against
                    ' the database by file name without extension (any result other than "#"
                    ' counts as a match) and by path. A document found by path conflicts when its
                    ' file names differ and a name match exists; when neither status is OK, source
                    ' paths are compared instead. A document not found by path (ID -1) conflicts
                    ' whenever its name matches.
                    If Not _Update Then
                        If Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTER Or Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTERandEdS Then

                            'if overwrite, delete doc with same unic file in db (TCEDS)
                            Dim Dblames As New Hashtable
                            For Each kvpdoc As DictionaryEntry In c
                                Dim docSTD As StdDocument = DirectCast(kvpdoc.Value, StdDocument)
                                'check if file already exist in db by name with another guid or if same guid with different name
                                Dim idByFilename As String = DB.DBDoc.GetDocByFilename(FileServer.GetFileNameWithoutExtension(docSTD.FilePath))
                                Dim docDbact As New DBDocument

                                DB.DBDoc.GetDoc(docSTD.FilePath, docDbact, Core.DocAll)

                                If docDbact IsNot Nothing AndAlso docDbact.ID <> -1 Then
                                    'file evtl mit anderem name aber gleicher guid in db

                                    If docSTD.StatusID = STATUS.OK Or docDbact.StatusID = STATUS.OK Then
                                        If Not FileServer.CompareFileNames(docSTD.FilePath, docDbact.FilePath) AndAlso idByFilename <> "#" Then
                                            Dblames.Add(docSTD, idByFilename)
                                        End If
                                    Else
                                        If Not FileServer.CompareFileNames(docSTD.SourceFP, docDbact.SourceFP) AndAlso idByFilename <> "#" Then
                                            Dblames.Add(docSTD, idByFilename)
                                        End If
                                    End If
                                Else

                                    If idByFilename <> "#" Then
                                        Dblames.Add(docSTD, idByFilename)
                                    End If
                                End If
                            Next

                            ' Each conflicting document is reported with a key of the form
                            ' "file!displayname", logged, and removed from the catalog by its ID.
                            ' When nothing is left, synchronization is skipped.
                            For Each d As StdDocument In Dblames.Keys

                                Dim tx As String = Singleton(Of LRS).Instance("tcSameFilenameNotSupported", "#<tcSameFilenameNotSupported>")
                                ' IIf picks the first platform label only for the single-platform
                                ' setting and the second one otherwise. The conflicting entry's
                                ' local path is appended in square brackets.
                                tx = String.Format(tx, IIf(Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTER, "Teamcenter", "Solid Edge SP")) _
                                                & " [" & FileServer.GetLocalPath(CType(Dblames.Item(d), String)) & "]"
                                OnErrorOccurred(sPath & "!" & d.DisplayFileName, tx)

                                _Logger.Log(sPath & "!" & d.DisplayFileName, tx, True)
                                c.Delete(d.ID)
                            Next


                            If c.Count = 0 Then
                                proceed = False
                            End If
                        End If
                    End If
                Catch ex As FileDocument.NCFCannotResolveException

                    ' A read that cannot be resolved is reported and logged, and the method
                    ' returns Nothing.
                    OnErrorOccurred(sPath, ex.Message)
                    _Logger.Log(sPath, ex.Message, True)
                    proceed = False
                    c = Nothing

                Catch ex As FilenameExistsInDB
                    ' Reported like the duplicate-name case above, but without a path suffix; the
                    ' method returns Nothing.
                    Dim tx As String = Singleton(Of LRS).Instance("tcSameFilenameNotSupported", "#<tcSameFilenameNotSupported>")
                    tx = String.Format(tx, IIf(Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTER, "Teamcenter", "Solid Edge SP"))
                    OnErrorOccurred(sPath, tx)
                    _Logger.Log(sPath, tx, True)
                    proceed = False
                    c = Nothing

                Catch ex As MultiLangException
                    ' Handlers are detached and the catalog emptied first. On those platforms, a
                    ' path containing the standard folder name (case-insensitive) is dropped
                    ' silently. Otherwise PartEditNeeded may supply a catalog: with none, an error
                    ' is reported; with one, " [1] OK" is logged. proceed stays False, so a
                    ' supplied catalog is returned without synchronizing.
                    RemoveCatHandlers(c)
                    c.Clear()
                    c = Nothing

                    If (Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTER Or Settings.TargetPlatform = Settings.eTargetPlatform.TEAMCENTERandEdS) _
                    And sPath.ToLower.LastIndexOf(Settings.StandardFolder.ToLower) <> -1 Then

                    Else
                        OnPartEditNeeded(c, sPath, ex.Message)

                        If c Is Nothing Then
                            OnErrorOccurred(sPath, ex.Message)
                            _Logger.Log(sPath, ex.Message, True)
                        Else
                            If log Then _Logger.Log(sPath, " [1] " & lng_strOK, False)
                        End If
                    End If

                    proceed = False
                Catch ex As Exception
                    ' Any other failure is only logged, not raised as ErrorOccurred, and yields
                    ' Nothing.
                    _Logger.Log(sPath, ex.Message, True)
                    c = Nothing
                    proceed = False
                End Try

                ' An abort during reading returns Nothing even when the catalog was filled.
                If _AbortReg Then
                    Return Nothing
                Else
                    If proceed Then

                        'syncrhonisieren los
                        Try
                            ' A failure here is reported and log is set False, so no OK line
                            ' follows; the catalog is still returned. On success the log shows the
                            ' document count, e.g. " [12] OK" for 12 documents, or the aborted
                            ' text when the flag was set during synchronization.
                            c.Synchronize(_AbortReg) 'EVENT = MAINCAtocount chagne SUBCOUNTCHANGE
                        Catch ex As Exception
                            OnErrorOccurred(sPath, ex.Message)
                            _Logger.Log(sPath, ex.Message, True)
                            log = False
                        End Try

                        If log Then
                            If _AbortReg Then
                                _Logger.Log(sPath, Singleton(Of LRS).Instance("lp.qpm.Aborted", "#<lp.qpm.Aborted>"), False)
                            Else
                                _Logger.Log(sPath, " [" & c.Count & "] " & lng_strOK, False)
                            End If
                        End If

                    End If
                    RemoveCatHandlers(c)
                    ' Nothing only when the catalog was neither synchronized nor supplied by a
                    ' handler.
                    If Not proceed And c Is Nothing Then
                        Return Nothing
                    Else
                        Return c
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Same flow as RegisterCat, with these differences: the missing-file branch depends only
        ''' on _Update and synchronizes a new StdDocument(-1) carrying the path; there is no
        ''' platform or duplicate-name check; every MultiLangException goes to PartEditNeeded; and
        ''' Synchronize receives the caller's GUID dictionary.
        ''' </summary>
        Private Function RegisterCatSmart(ByVal sPath As String, Guids As Dictionary(Of String, String), checkVer As Boolean, log As Boolean) As Document.Category
            Dim c As Document.Category
            If Not (FileServer.FileExists(sPath) And FileServer.DAT_fileExists(sPath)) Then
                If _Update = False Then
                    Dim d As StdDocument
                    Try
                        d = New StdDocument(-1)
                        d.FilePath = sPath
                    Catch ex As FileDocument.NCFCannotResolveException
                        _Logger.Log(ex.Message)
                    End Try
                    d.Synchronize()
                End If
                Return Nothing
            Else
                c = New Document.Category()
                c.CheckVersion = checkVer

                AddCatHAndlers(c)

                OnSubCountChange(0)
                OnSubItemTextChange(lng_strReadFileStruct)

                Dim proceed As Boolean = True

                Try
                    c.ReadSmapInfo(sPath, _AbortReg, False, False, True)

                Catch ex As FileDocument.NCFCannotResolveException
                    OnErrorOccurred(sPath, ex.Message)
                    _Logger.Log(sPath, ex.Message, True)
                    proceed = False
                    c = Nothing
                Catch ex As MultiLangException
                    RemoveCatHandlers(c)
                    c.Clear()
                    c = Nothing
                    OnPartEditNeeded(c, sPath, ex.Message)

                    If c Is Nothing Then
                        OnErrorOccurred(sPath, ex.Message)
                        _Logger.Log(sPath, ex.Message, True)
                    Else
                        If log Then _Logger.Log(sPath, " [1] " & lng_strOK, False)
                    End If

                    proceed = False
                Catch ex As Exception
                    _Logger.Log(sPath, ex.Message, True)
                    c = Nothing
                    proceed = False
                End Try

                If _AbortReg Then
                    Return Nothing
                Else
                    If proceed Then

                        'syncrhonisieren los
                        Try
                            c.Synchronize(_AbortReg, Guids) 'EVENT = MAINCAtocount chagne SUBCOUNTCHANGE
                        Catch ex As Exception
                            OnErrorOccurred(sPath, ex.Message)
                            _Logger.Log(sPath, ex.Message, True)
                            log = False
                        End Try

                        If log Then
                            If _AbortReg Then
                                _Logger.Log(sPath, Singleton(Of LRS).Instance("lp.qpm.Aborted", "#<lp.qpm.Aborted>"), False)
                            Else
                                _Logger.Log(sPath, " [" & c.Count & "] " & lng_strOK, False)
                            End If
                        End If

                    End If
                    RemoveCatHandlers(c)
                    If Not proceed And c Is Nothing Then
                        Return Nothing
                    Else
                        Return c
                    End If
                End If
            End If
        End Function

#End Region

#Region "nc import-files"

        ''' <summary>
        ''' Wraps the single file in a one-entry dictionary and runs the collection overload.
        ''' </summary>
        Public Sub Import_EXIST(ByVal file As String, Logtext As String, scanlinks As Boolean)

            Dim paths As CountableWrapStringDict = New CountableWrapStringDict(New Dictionary(Of String, String))
            paths.Dictionary.Add(file, file)

            Me.Import_EXIST(paths, Logtext, scanlinks)
        End Sub


        ''' <summary>
        ''' Unlike Import_STD, this does not switch DB.DBCat events off and does not record paths.
        ''' Each file is processed first, then AbortEnable is raised, so an abort takes effect after
        ''' the current file. index is 1-based.
        ''' </summary>
        Public Sub Import_EXIST(ByVal filePaths As ICountable, Logtext As String, scanlinks As Boolean)
            Dim path As String
            Try
                _Logger.Log(Logtext)
            Catch ex As LogCreationFailedException
                onUSERErrorOccured("", ex.Message, _AbortReg)
            End Try


            _Logger.Log()

            OnMainCountChange(filePaths.Count)

            Dim index As Integer = 1
            For Each path In filePaths

                OnMainItemChange(path, index)

                Import_EXIST_file(path, scanlinks)

                OnAbortEnable()
                If _AbortReg Then Exit For

                index += 1
            Next

            'logger
            _Logger.Close()
            GC.Collect()

        End Sub

        ''' <summary>
        ''' Returns the database ID of a registered file, or -1. When the file or its DAT file is
        ''' missing and _Update is True, the ID found by path is marked MISSING when positive and is
        ''' returned as is; with _Update False the result is -1.
        ''' </summary>
        Private Function ImportNCF(ByVal sPath As String) As Integer

            'rename Lnk=== smp
            If Not (FileServer.FileExists(sPath) And FileServer.DAT_fileExists(sPath)) Then
                If _Update Then
                    Dim id As Integer = DB.DBDoc.Get_DocID_By_FilePath(sPath)
                    If id > 0 Then
                        DB.DBDoc.UpdateStatus(id, STATUS.MISSING)
                    End If
                    Return id
                Else
                    Return -1
                End If
            End If

            Dim dat As String

            ' A file without the smp extension is replaced by an smp copy. Left drops as many
            ' trailing characters as the extension has and appends "smp", so C:\x\LNK_a.abc
            ' becomes C:\x\LNK_a.smp when the extension comes without its dot. The attributes are
            ' read before the original is deleted and are then put on the copy.
            If UCase(FileServer.GetExtensionName(sPath)) = "smp".ToUpper() Then
                dat = sPath
            Else
                Dim ext As String = FileServer.GetExtensionName(sPath)
                dat = Left(sPath, Len(sPath) - Len(ext))
                dat += "smp"

                FileServer.Copy(sPath, dat, True)
                Dim fileAttrib As FileServer.FILE_ATTRIBUTE = FileServer.GetFileAttribute(sPath)
                FileServer.DeleteFile(sPath, True)
                FileServer.SetFileAttribute(dat, fileAttrib)
            End If

            ' -1 also results when e_getSynchrUserDoc returns Nothing because the file name equals
            ' the LNK template.
            Dim D As DBDocument = e_getSynchrUserDoc(dat)
            If D IsNot Nothing Then
                Return D.ID
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Filters run in order: standard folder, utility folder, extensions excluded by CADMan,
        ''' then names starting with DAT_. Names starting with LNK_ go to ImportNCF. A file whose
        ''' DAT file is missing is resynchronized only with _Update and without an ID lookup.
        ''' Supported files are synchronized, and with scanlinks their links are registered too.
        ''' </summary>
        Private Sub Import_EXIST_file(spath As String, scanlinks As Boolean)

            'relevante unter std-obejkte ausschließen 
            If Core.IsStdFolder(spath) Then Exit Sub
            If Core.IsInUtilFolder(spath) Then Exit Sub

            ' nc-files
            If Cad.CadServer.CADMan.IsExtNotToImport(FileServer.GetExtensionName(spath)) Then Exit Sub

            'DAT-files
            If Left(FileServer.GetFileNameWithoutExtension(spath), 4) = "DAT_" Then Exit Sub

            'lnk
            If Left(FileServer.GetFileNameWithoutExtension(spath), 4) = "LNK_" Then
                ImportNCF(spath)
                Exit Sub
            End If

            ' nc-files
            If Not (FileServer.FileExists(spath) And FileServer.DAT_fileExists(spath)) Then

                If _Update Then
                    Dim D As DBDocument

                    Try
                        D = e_GetDocINst(spath)
                        D.FilePath = spath
                    Catch ex As FileDocument.NCFCannotResolveException
                        _Logger.Log(ex.Message)
                    End Try

                    D.Synchronize()
                    Exit Sub
                Else
                    Exit Sub
                End If
            End If

            If Cad.CadServer.CADMan.IsExtensionSupported(FileServer.GetExtensionName(spath)) Then
                Dim d As DBDocument = Me.e_getSynchrUserDoc(spath)

                ' And is not short-circuited, but both operands are plain values here. i continues
                ' from the file links into the inter-part links, so with 3 and 2 links progress
                ' runs 1 to 5 against a count of 5.
                If d IsNot Nothing And scanlinks Then
                    Cad.CadServer.CADMan.rvmGetMainLinks(d)
                    OnSubCountChange(d.Links.Count + d.InterPLinks.Count)

                    Dim i As Integer
                    For Each linkDoc As DBDocument In CType(d.Links, LinkArray)
                        i = i + 1
                        e_RegFileLink(d.ID, linkDoc, i, LinkType.File)

                        OnAbortEnable()
                        If _AbortReg Then Exit For
                    Next

                    For Each intDoc As DBDocument In CType(d.InterPLinks, LinkArray)
                        i = i + 1
                        e_RegFileLink(d.ID, intDoc, i, LinkType.InterFile)

                        OnAbortEnable()
                        If _AbortReg Then Exit For
                    Next
                End If
            End If

        End Sub

        'IMPORTFILES= methods needed
        Private Sub e_RegFileLink(ByVal id_master As Integer, ByVal d As DBDocument, ByVal i As Integer, linkT As LinkType)

            Dim p As String = d.FilePath
            Dim sDispPath As String = d.DisplayPath()

            OnSubItemChange(lng_strImpFile & " " & sDispPath, i)

            If Not (FileServer.FileExists(p) And FileServer.FileExists(sDispPath)) Then
                If _Update Then
                    Dim id As Integer = DB.DBDoc.Get_DocID_By_FilePath(p)
                    If id > 0 Then
                        DB.DBDoc.UpdateStatus(id, STATUS.MISSING)
                    End If
                Else
                    Exit Sub
                End If
            Else

                d.ID = DB.DBDoc.Get_DocID_By_FilePath(p)

                If d.ID > 0 Then
                    DB.DBDoc.AddLink(id_master, d.ID, linkT)
                    Exit Sub
                End If

                Dim m As SMAPInfo
                Dim b As Boolean
                ' A file in a standard folder is read as SMAP info and gets GUIDs; only a PART
                ' stream is looked up by part GUID and version and linked. A read failure sets b
                ' False and skips the link.
                If Core.IsStdFolder(sDispPath) Then

                    Try
                        m.Dispose()
                    Catch
                    End Try
                    m = New SMAPInfo
                    Try
                        m.Read(FileServer.DownloadForRead(p), False, False, False)
                        DataGuide.dg.AssignGUIDs(m, New EmptyLogMan(False), False)
                        b = True
                    Catch
                        b = False
                    End Try

                    If b AndAlso m.nStreamType = STREAM_TYPE.PART Then

                        d.ID = DB.DBDoc.Get_DocID_By_GUIDVer(m.ss.SD.guidPart, m.ss.SH.PartVersion)
                        If d.ID > 0 Then
                            DB.DBDoc.AddLink(id_master, d.ID, linkT)
                        End If
                    End If
                ElseIf Core.IsInUtilFolder(sDispPath) Then
                    'Ignore

                ElseIf Not Cad.CadServer.CADMan.IsExtensionSupported(d.DisplayExtension) Then
                    If Left(FileServer.GetFileNameWithoutExtension(sDispPath), 4) = "DAT_" Then
                        Dim datPath As String = FileServer.GetDataPath(sDispPath)
                        If FileServer.FileExists(datPath) AndAlso LCase(FileServer.GetExtensionName(datPath)) = "smp" Then
                            Dim idDat As Integer = ImportNCF(datPath)
                            If idDat > 0 Then
                                DB.DBDoc.AddLink(id_master, idDat, linkT)
                            End If
                        End If
                    End If
                Else
                    ' A supported file is synchronized or looked up by path, then linked when it
                    ' ends with a positive ID.
                    Me.e_getSynchrUserDoc(d)
                    If d.ID > 0 Then
                        DB.DBDoc.AddLink(id_master, d.ID, linkT)
                    End If
                End If

                ' Errors from disposing the SMAP info are ignored.
                Try
                    If m IsNot Nothing Then m.Dispose()
                Catch
                End Try
            End If
        End Sub

#Region "nc-related"
        ''' <summary>
        ''' Always returns a new empty DBDocument; the path is not used.
        ''' </summary>
        Private Function e_GetDocINst(ByVal path As String) As DBDocument
            Return New DBDocument
        End Function

        ''' <summary>
        ''' Returns Nothing for the LNK template file, so it is never registered; any other file is
        ''' looked up or synchronized and returned with its ID.
        ''' </summary>
        Private Function e_getSynchrUserDoc(ByVal path As String) As DBDocument
            Dim Doc As DBDocument = e_GetDocINst(path)
            Doc.FilePath = path
            If FileServer.CompareFileNames(Doc.FileName, Cad.CadServer.CADMan.LNKTemplate) Then
                Return Nothing
            Else
                e_getSynchrUserDoc(Doc)
                Return Doc
            End If
        End Function

        ''' <summary>
        ''' Sets D.ID from the path. It synchronizes when the file is unknown (ID below 0) or when
        ''' _Update is set, and logs OK or the error message; exceptions are logged, not rethrown.
        ''' With _Update False and an existing ID such as 17, D keeps 17 and nothing is written.
        ''' </summary>
        Private Sub e_getSynchrUserDoc(ByVal D As DBDocument)
            D.ID = DB.DBDoc.Get_DocID_By_FilePath(D.FilePath)
            If D.ID < 0 Or _Update Then
                Try
                    D.Synchronize()
                    _Logger.Log(D.DisplayPath, lng_strOK, False)
                Catch ex As MultiLangException
                    _Logger.Log(D.DisplayPath, ex.Message, True)
                Catch ex As Exception
                    _Logger.Log(D.DisplayPath, ex.Message, True)
                End Try
            End If
        End Sub

#End Region

#End Region

#Region "Shared methods"

#Region "importfolder"

        ''' <summary>
        ''' Collects the files of all folders into one dictionary; each folder is checked, listed
        ''' and recorded on its own, and a rejected folder does not stop the others.
        ''' </summary>
        Public Function LoadFiles(paths As ICountable, WithSubfolder As Boolean, ByVal CADExtfilter As String, ByVal mode As ImportMode) As Dictionary(Of String, String)
            Dim files As New Dictionary(Of String, String)

            For Each path As String In paths
                Me.LoadFiles(files, path, WithSubfolder, CADExtfilter, mode)
            Next

            Return files
        End Function


        ''' <summary>
        ''' Single-folder form; returns a new dictionary.
        ''' </summary>
        Public Function LoadFiles(path As String, WithSubfolder As Boolean, ByVal CADExtfilter As String, ByVal mode As ImportMode) As Dictionary(Of String, String)
            Dim files As New Dictionary(Of String, String)
            Me.LoadFiles(files, path, WithSubfolder, CADExtfilter, mode)
            Return files
        End Function

        ''' <summary>
        ''' Rejects a folder that does not fit the mode: STD needs a standard folder, USER must lie
        ''' outside the SMAP folders, and EXUSER outside the utility and standard folders. A valid
        ''' folder is turned into a UNC path and listed into fls with the extension filter. A
        ''' non-empty result from RecurseTree is an error, and the folder is not recorded.
        ''' </summary>
        Public Sub LoadFiles(fls As Dictionary(Of String, String), path As String, WithSubfolder As Boolean, ByVal CADExtfilter As String, ByVal mode As ImportMode)


            Dim sError As String = ""

            Select Case mode
                Case ImportMode.STD
                    If Not Core.IsStdFolder(path) Then
                        sError = lng_strChooseSTD
                    End If
                Case ImportMode.USER
                    If Core.IsInSMAPflds(path) Then
                        sError = lng_dbaAddUCannotAddfolder
                    End If
                Case ImportMode.EXUSER
                    If Core.IsInUtilFolder(path) Or Core.IsStdFolder(path) Then
                        sError = lng_dbaAddUCannotAddfolder
                    End If
            End Select

            If sError = "" Then

                Dim unc As String = FileServer.GetUNC(path)
                Dim sRes As String = ""
                sRes = FileLoader.RecurseTree(unc, True, WithSubfolder, fls, CADExtfilter)
                If sRes <> "" Then
                    OnErrorOccurred(path, sRes)
                    _Logger.Log(path, sRes, True)

                Else
                    ' The folder is recorded with the STD flag False for USER and EXUSER and True
                    ' for every other mode, e.g. True for ImportMode.STD.
                    DB.Administrative.Add_Path(unc, Not (mode = ImportMode.USER Or mode = ImportMode.EXUSER))

                End If
            Else
                OnErrorOccurred(path, sError)
                _Logger.Log(path, sError, True)
            End If

        End Sub


        ''' <summary>
        ''' Each path is turned into its UNC form before being recorded with the given STD flag.
        ''' </summary>
        Public Sub SavePaths2DB(paths As ICountable, STD As Boolean)
            For Each pat As String In paths
                DB.Administrative.Add_Path(FileServer.GetUNC(pat), STD)
            Next
        End Sub

#End Region


        ''' <summary>
        ''' Registers one file as standard, with update on, no log file, empty log text, no links
        ''' and no multipart rule. Because MULTIpart is False, a file whose DAT file is missing is
        ''' still synchronized from its stored document. Always returns True, whatever the outcome.
        ''' </summary>
        Public Shared Function EDSRegisterDocAppDB(ByVal localPath As String) As Boolean

            Dim ObjStdImport As New Import(True)
            Dim ImportMessage As String = ""

            ObjStdImport.Import_STD(localPath, True, False, ImportMessage, False)

            Return True

        End Function


#End Region

    End Class

End Namespace
