Imports BRIDAVEX.Base
Imports BRIDAVEX.Document
Imports BRIDAVEX.Utilities.Importing
Imports BRIDAVEX.Utilities.Generating
Imports CADTeam.Common

''' <summary>
''' Modal progress window that runs one registration, generation or package install job. The job
''' starts from a timer once the form is visible, and the form closes itself when the job ends.
''' </summary>
Public Class frmProgress
    Private ReadOnly Property MaxGen As Integer
        Get
            Try
                ' This is read on every generated drawing. A missing or non-numeric setting
                ' falls back to 250.
                Return CInt(RegServer.GetMachineTopSetting("CADRestart", "250"))
            Catch ex As Exception
                Return 250
            End Try
        End Get
    End Property

    Private m_Importer As Import
    Private m_gener As GeneratorVis
    Private ErrColl As New Generic.Dictionary(Of String, String)
    Private fls As ICountable
    Private _objs As Collection
    Private _CheckVer As Boolean
    Private _WithLinks As Boolean
    Private _LogText As String
    Private _Cats As CatListID
    Private _Docs As DBDocArray
    Private m_abort As Boolean = False
    Private m_loaded As Boolean = False

    'Used in the log
    Private bLog As Boolean
    Private sLogPath As String

    Private _Multipart As Boolean
    Private _start As Integer = 1

    Private iGener As Integer = 0 'conteggia quanti disegni sono stati generati, si riazzera quando raggiunge il limite
    Public ddbName As String = ""

    Public SmartInstallerResultOK As Boolean = False

    Private Enum PrgState
        STD
        USER
        EXUSER
        GENER
        SMART
        NUMERIC
    End Enum

    Private State As PrgState

    Private WithEvents m_Timer As New System.Windows.Forms.Timer

    Public Sub New(ByVal logText As String, ByVal Log As Boolean, ByVal LogPath As String)
        MyBase.New()

        InitializeComponent()
        btnAbort.Text = Singleton(Of LRS).Instance("strAbort", "#<strAbort>")
        bLog = Log
        sLogPath = LogPath
        ' This keeps the user from closing the window until the job has finished.
        Me.CanClose = False
        _LogText = logText
        Me.Text = _LogText
        m_Timer.Interval = 500
        m_Timer.Start()
    End Sub

#Region "Other"
    'Manages the Abortion of the procedure
    'Button click handler: signals the abort
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        m_abort = True
        btnAbort.Text = Singleton(Of LRS).Instance("strAborting", "#<strAborting>")
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Cursor = Cursors.WaitCursor
        ' The Abort button keeps an arrow cursor so it still looks clickable while the rest of
        ' the window shows the wait cursor.
        btnAbort.Cursor = Cursors.Arrow
        ProgressCTR1.Cursor = Cursors.WaitCursor
    End Sub
    'Sets the max for the main progress bar
    Private Sub SetupMainPRG(ByVal max As Integer)
        ProgressCTR1.prgMain.Maximum = max
        Refresh()
    End Sub
    'Shows current item for the main progress bar
    Private Sub MainShowPrg(ByVal D As String, ByVal i As Integer)
        ProgressCTR1.lblMain.Text = D
        ' The value must lie within the bar's Minimum and Maximum, or ProgressBar throws.
        ' SetupMainPRG has to run first with a large enough count.
        ProgressCTR1.prgMain.Value = i
        Refresh()
    End Sub
    'Sets the max for the sub progress bar
    Private Sub subSetProgress(ByVal i As Integer)
        ProgressCTR1.prgSub.Maximum = i
    End Sub
    'Shows current Progress for the subprogress bar
    Private Sub subShowPrg(ByVal D As String, ByVal i As Integer)
        subSetText(D)
        ' The same range rule applies to the sub bar, whose maximum is set through
        ' subSetProgress.
        ProgressCTR1.prgSub.Value = i
        Refresh()
    End Sub
    'Shows the current item for the subprogress bar
    Private Sub subSetText(ByVal d As String)
        ProgressCTR1.lblSub.Text = d
        Refresh()
    End Sub
    Private Sub OnAbortRequest(ByRef Abort As Boolean)
        ' The long job runs on the UI thread. Pumping messages here is what lets an Abort
        ' click reach btnAbort_Click.
        System.Windows.Forms.Application.DoEvents()
        Abort = m_abort
    End Sub
    Private Sub OnError(ByVal file As String, ByVal mess As String)
        System.Windows.Forms.Application.DoEvents()
        Dim ermsg As String = file & vbTab & mess
        ' The key is file plus tab plus message. The same error for the same file is recorded
        ' only once.
        If Not ErrColl.ContainsKey(ermsg) Then ErrColl.Add(ermsg, ermsg)
    End Sub

    Private Sub onUserError(ByVal file As String, ByVal ermsg As String, ByRef Abort As Boolean)
        Static myResult As DialogResult
        If myResult = DialogResult.Cancel Then Exit Sub
        Application.DoEvents()
        myResult = MessageBox.Show(ermsg, _LogText, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button3)
        Application.DoEvents()
        ' No stops the current operation through Abort and also marks the whole form as
        ' aborted.
        If myResult = DialogResult.No Then
            Abort = True
            m_abort = True
        End If
    End Sub

    'Hides or shows the SubProgress Bar
    <System.ComponentModel.Browsable(True)> _
    Public Property SubProgressVisible() As Boolean
        Get
            Return m_subVis
        End Get
        Set(ByVal Vis As Boolean)
            ' Resizing only on a real change keeps the form height balanced. Each hide removes
            ' 60 and each show adds 60.
            If Vis = m_subVis Then Exit Property
            m_subVis = Vis
            ProgressCTR1.lblSub.Visible = Vis
            ProgressCTR1.prgSub.Visible = Vis
            If Vis Then
                Me.Height = Me.Height + 60
            Else
                Me.Height = Me.Height - 60
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property CanClose() As Boolean
        Get
            Return m_CanClose
        End Get
        Set(ByVal Value As Boolean)
            m_CanClose = Value
        End Set
    End Property

    ''' <summary>
    ''' The sub bar starts visible, so the first hide shrinks the form.
    ''' </summary>
    Private m_subVis As Boolean = True
    Private m_CanClose As Boolean = True

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not Me.CanClose Then
            e.Cancel = True
            Exit Sub
        End If
        ' Any close that is allowed also raises the abort flag, so a job that is still polling
        ' stops.
        m_abort = True
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        ' The job only starts after ShowDialog has made the form visible. It then runs inside
        ' the modal loop, so the progress handlers can paint and pump messages.
        If Not m_loaded Then Exit Sub
        ' The timer is stopped before the job runs because the handlers call DoEvents. A
        ' running timer could fire Tick again and start the job a second time.
        m_Timer.Stop()
        Try
            Select Case State
                Case PrgState.STD
                    m_Importer.Import_STD(fls, _CheckVer, _WithLinks, _LogText, _Multipart, _start)
                Case PrgState.GENER
                    If FileServer.mfm IsNot Nothing Then FileServer.mfm.Init()
                    Dim cm As New Cad.CADClient : cm.CAD_Create_Object(False)
                    Try
                        ' _Cats is only set by Generate_Cats, so Nothing means a document
                        ' generation.
                        If _Cats Is Nothing Then
                            m_gener.Generate(_Docs, cm)
                        Else
                            m_gener.GenerateCats(_Cats, cm)
                        End If
                    Finally
                        cm.Quit()
                    End Try
                Case PrgState.SMART
                    SmartInstallerResultOK = m_Importer.Import_Smart(_objs, True, "SmartInstaller")
            End Select
        Catch ex As Exception
            Dim ermsg = Singleton(Of LRS).Instance("DBA.UnexpectedError", "#<DBA.UnexpectedError>") & vbTab & ex.Message
            ErrColl.Add(ermsg, ermsg)
        End Try

        ' Listeners get the collected errors while the form is still open, before DialogResult
        ' ends ShowDialog.
        If ErrColl.Count > 0 Then RaiseEvent StartErrShowList(ErrColl)

        ' CanClose must be set before DialogResult. Setting DialogResult closes the modal
        ' form, and OnClosing cancels that close while CanClose is False.
        Me.CanClose = True
        Me.DialogResult = IIf(m_abort, DialogResult.Abort, DialogResult.OK)
    End Sub

    Public Event StartErrShowList(ByVal ErrColl As System.Collections.Generic.Dictionary(Of String, String))
    'valorizz il delegate
    Private Sub AddHandlers(ByVal m As Importing.I_MainSubProcess)

        AddHandler m.AbortEnable, New Importing.I_MainSubProcess.AbortEnableEventHandler(AddressOf OnAbortRequest)
        AddHandler m.ErrorOccurred, New Importing.I_MainSubProcess.ErrorOccurredEventHandler(AddressOf OnError)

        AddHandler m.MainCountChange, New Importing.I_MainSubProcess.MainCountChangeEventHandler(AddressOf SetupMainPRG)
        AddHandler m.MainItemChange, New Importing.I_MainSubProcess.MainItemChangeEventHandler(AddressOf MainShowPrg)

        AddHandler m.SubCountChange, New Importing.I_MainSubProcess.SubCountChangeEventHandler(AddressOf subSetProgress)
        AddHandler m.SubItemChange, New Importing.I_MainSubProcess.SubItemChangeEventHandler(AddressOf subShowPrg)
        AddHandler m.SubItemTextChange, New Importing.I_MainSubProcess.SubItemTextChangeEventHandler(AddressOf subSetText)

    End Sub

    Private Sub StartPE(ByRef c As Category, ByVal sPAth As String, ByVal msgText As String)
        RaiseEvent StartPartEditor(c, sPAth, msgText)
    End Sub
    Public Event StartPartEditor(ByRef c As Category, ByVal sPAth As String, ByVal msgText As String)
#End Region
#Region "Registration"
    Public Function Register_SMART(ByVal Multipars As Collection, ByVal log As Boolean, ByVal deliveryDBPath As String) As DialogResult
        ' The log path is used only when both the form and this call have logging enabled.
        m_Importer = New Import(IIf(bLog And log, sLogPath, ""), False)
        _objs = Multipars
        AddHandlers(m_Importer)
        State = PrgState.SMART

        Dim i As Integer = deliveryDBPath.LastIndexOf("\")
        ' The text after the last backslash is appended to the caption. For example,
        ' "C:\db\del.mdb" gives " (del.mdb)". No backslash, or a trailing one, leaves the
        ' caption unchanged.
        If i <> -1 AndAlso i + 1 < deliveryDBPath.Length Then ddbName = " (" & deliveryDBPath.Substring(i + 1) & ")"
        Me.Text = Me.Text & ddbName
        Return Me.ShowDialog
    End Function

    'Use Register_BPA ONLY if you already know that you will add to
    'the CadVisionDB ONLY and NEW files. For generic import use 
    'Register_STD, instead.
    Public Sub Register_BPA(ByVal files As ICountable, ByVal checkVer As Boolean, ByVal scanlinks As Boolean, ByVal log As Boolean, ByVal update As Boolean, ByVal multiPart As Boolean)
        ' An importer created earlier is reused, so its update setting wins over this call's.
        If m_Importer Is Nothing Then m_Importer = New Import(IIf(bLog And log, sLogPath, ""), update)

        'Construction of the Folders List
        Dim lstFolder As New CountableStringCollection
        For Each file As String In files
            lstFolder.Add(FileServer.GetParentFolderName(file))
        Next

        ' Parent folders are saved to the database before any file is registered.
        m_Importer.SavePaths2DB(lstFolder, True)

        ' This registers with version check on, no link scan and update mode, starting at the
        ' first file.
        Register_STD(files, True, False, log, True, multiPart, 1)
    End Sub

    'Use Register_STD if you have to add generic CAD files to the 
    'pre-existing CadVision DB, the files added will be all the 
    'files selected: the ones not already existing and the ones already
    'registered in the DB. Cad files that may be in list will be 
    'considered only if their Extension is in the right format according to
    'the vars stored in Setup.ini (the same ones accepted by CV.exe)
    Public Function Register_STD(ByVal files As ICountable, ByVal checkVer As Boolean, ByVal scanlinks As Boolean, ByVal log As Boolean, ByVal update As Boolean, ByVal multiPart As Boolean, Optional ByVal startIndex As Integer = 1) As DialogResult
        ' Every overload that creates an importer before calling this one has its instance
        ' kept here.
        If m_Importer Is Nothing Then m_Importer = New Import(IIf(bLog And log, sLogPath, ""), update)
        fls = files
        _Multipart = multiPart
        _start = startIndex
        AddHandlers(m_Importer)

        ' The Category is passed ByRef, so a StartPartEditor handler can replace it for the
        ' importer.
        AddHandler m_Importer.PartEditNeeded, AddressOf StartPE
        AddHandler m_Importer.UserError, AddressOf onUserError

        State = PrgState.STD
        _CheckVer = checkVer
        _WithLinks = scanlinks

        Me.Text = Singleton(Of LRS).Instance("strRegistering", "#<strRegistering>")

        Return Me.ShowDialog
    End Function

    'Use Register_STD (stg as string, ...) if you have to add a generic file(and its link) to the 
    'pre-existing CadVision DB, the file added will be only the one selected (with its link if scanlink = true)
    'even if it may be already registered in the DB, previous version will be overwritten.
    Public Function Register_STD(ByVal path As String, ByVal checkVer As Boolean, ByVal scanlinks As Boolean, ByVal log As Boolean, ByVal multiPart As Boolean) As DialogResult
        Dim sc As New Generic.Dictionary(Of String, String)
        sc.Add(path, path)

        Dim lst As New CountableWrapStringDict(New Generic.Dictionary(Of String, String))
        lst.Dictionary.Add(FileServer.GetParentFolderName(path), FileServer.GetParentFolderName(path))
        ' This importer saves the folder and is then reused by the inner Register_STD, with
        ' update off.
        m_Importer = New Import(IIf(bLog And log, sLogPath, ""), False)

        m_Importer.SavePaths2DB(lst, True)
        Return Register_STD(New CountableWrapStringDict(sc), checkVer, scanlinks, log, False, multiPart, 1)
    End Function
    Public Function Register_STD(ByVal regOpts As RegisterStandardOptions) As DialogResult
        ' Because an importer already exists, the inner call keeps this one.
        m_Importer = New Import(IIf(bLog And regOpts.Log, sLogPath, ""), regOpts.Update)
        Return Register_STD(New CountableWrapStringDict(regOpts.Files), regOpts.CheckVer, regOpts.Scanlinks, regOpts.Log, regOpts.Update, regOpts.MultiPart, regOpts.FileStart)
    End Function
    'Use Register_STD(stg as Stringcollection, .....) if you have to add a group of Genericfiles (may be located in different folders) to 
    'the pre-existing CadVision DB: the files added will be all the
    'files selected: the ones not already existing and the ones already
    'registered in the DB. Cad files that may be in list will be 
    'considered only if their Extension is in the right format according to
    'the vars previously stored by frmsetup (the same ones accepted by CV.exe).
    'If extension --> blank, editor will ask for the type of files to upload (Random
    ' (standard and no generic) or no-cad)
    Public Function Register_STD(ByVal paths As ICountable, ByVal WithSubfolder As Boolean, ByVal checkVer As Boolean, ByVal scanlinks As Boolean, ByVal CADExtFilter As String, ByVal log As Boolean, ByVal multiPart As Boolean) As DialogResult
        m_Importer = New Import(IIf(bLog And log, sLogPath, ""), False)
        Dim regOpts As RegisterStandardOptions = New RegisterStandardOptions

        Dim Fs As Generic.Dictionary(Of String, String) = m_Importer.LoadFiles(paths, WithSubfolder, CADExtFilter, ImportMode.STD)

        ' With no files found, this produces an empty array. With 3 files, indices run from 0
        ' to 2.
        ReDim regOpts.Files(Fs.Count - 1)
        Fs.Keys.CopyTo(regOpts.Files, 0)
        regOpts.CheckVer = checkVer
        regOpts.Scanlinks = scanlinks
        regOpts.Log = log
        regOpts.Update = False
        regOpts.MultiPart = multiPart

        regOpts.Write(Nothing)
        Return Register_STD(regOpts)
    End Function
    'for backward compatibility with CadDBManager
    Public Function Register_STD(ByVal xmlRegisterStandardOptions As String) As DialogResult
        Dim regOpts As RegisterStandardOptions = RegisterStandardOptions.Read(xmlRegisterStandardOptions)
        ' Registration resumes from the stored progress position instead of the first file.
        regOpts.FileStart = RegisterStandardOptions.ProgressPosition
        Return Register_STD(regOpts)
    End Function

#End Region
#Region "Generation"
    Private Sub OnDocGenerated(ByVal sFile As String)
        iGener += 1
        ' With the default of 250, the engine restarts after drawings 250, 500 and so on. A
        ' setting of zero or less never matches after the increment, so no restart happens.
        If iGener = MaxGen Then
            ' This restarts the shared CadServer engine, not the client created in the timer
            ' tick.
            Cad.CadServer.CADMan.Quit() : Cad.CadServer.CADMan.CAD_Create_Object(False)
            iGener = 0
        End If
    End Sub

    Public Function Generate_Docs(ByVal DA As DBDocArray) As DialogResult
        m_gener = New GeneratorVis
        iGener = 0
        AddHandlers(m_gener)
        AddHandler m_gener.DocGenerated, New GeneratorVis.DocGeneratedEventHandler(AddressOf OnDocGenerated)
        Text = Singleton(Of LRS).Instance("strGenerating", "#<strGenerating>")
        SubProgressVisible = False
        _Docs = DA
        State = PrgState.GENER

        Return ShowDialog()
    End Function

    Public Function Generate_Cats(ByVal Icat As CatListID) As DialogResult
        m_gener = New GeneratorVis
        iGener = 0
        AddHandlers(m_gener)
        AddHandler m_gener.DocGenerated, New GeneratorVis.DocGeneratedEventHandler(AddressOf OnDocGenerated)
        Text = Singleton(Of LRS).Instance("strGenerating", "#<strGenerating>")
        _Cats = Icat
        State = PrgState.GENER

        Return ShowDialog()
    End Function
    Public Sub NumericProgress(ByVal Caption As String, ByVal Count As Integer, Optional ByVal bAbort As Boolean = False)
        ' The timer is stopped so Tick never starts a job. The caller drives the bar through
        ' ShowProgress.
        m_Timer.Stop()
        Me.Text = Caption
        btnAbort.Visible = bAbort
        SubProgressVisible = False
        SetupMainPRG(Count)
    End Sub
    Public Sub ShowProgress(ByVal Caption As String, ByVal Count As Integer)
        MainShowPrg(Caption, Count)
        If m_abort Then
            Me.DialogResult = DialogResult.Abort

        End If
    End Sub
#End Region

    Private Sub frmProgress_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' This lets the first timer tick after the form is shown start the job.
        If Me.Visible Then m_loaded = True
    End Sub
End Class
