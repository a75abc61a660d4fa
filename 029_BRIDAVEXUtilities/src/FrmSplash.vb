' Shows one shared splash window while processes start, and closes it once each registered process
' has shown a window with its caption, has exited or has timed out. The Start overloads feed
' StartCore, which creates the form and pools the processes by caption. The designer timer
' tmSplash then polls every caption and disposes the form when the pool is empty.
Option Explicit
Option Strict

Imports System.Threading
Imports System.Diagnostics
Imports System.Drawing.Size
Imports System.IO
Imports System.Windows.Forms.Form

Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.FileServer

Public Class FrmSplash

#Region " Fenster-Setup "

    Private Shared fSplash As FrmSplash    'Fenster
    ''' <summary>
    ''' Counts timer ticks since the last registration. AddProcUnsafe resets it, so each new entry
    ''' restarts the timeout for every entry.
    ''' </summary>
    Private count As Integer = 0
    Private timeOut As Integer = 600
    ''' <summary>
    ''' Stays open for the image's lifetime, as Image.FromStream requires. StartCore treats Nothing
    ''' as no image and then never shows the form.
    ''' </summary>
    Protected imgStream As Stream
    Protected procPool As New Dictionary(Of String, Process)    'Eigener Prozess und Prozesse, die Splash blockieren.
#End Region

#Region " Konstruktoren / Destruktoren "

    Sub New()
        Me.InitializeComponent()
        Dim imgFile As String = FileServer.BuildPath(Application.StartupPath, "STDPSplash.jpg")
        If FileServer.FileExists(imgFile) Then
            imgStream = New ReadFileStream(imgFile, FileMode.Open)
            Me.BackgroundImage = Image.FromStream(imgStream)
            Me.Size = Me.BackgroundImage.Size
        End If
    End Sub

#End Region

#Region " Methoden "

    Protected Sub AddProcUnsafe(ByVal wndCaption As String, ByVal proc As Process)
        procPool.Add(wndCaption, proc)
        count = 0
        tmSplash.Enabled = True
    End Sub

#End Region

#Region " Statische Methoden "

    Public Shared Sub Start(ByVal wndCaption As String)
        Start(Process.GetCurrentProcess, wndCaption, False)
    End Sub
    Public Shared Sub Start(ByVal proc As Process, ByVal wndCaption As String, ByVal synchronized As Boolean)
        StartCore(proc, "", wndCaption, synchronized)
    End Sub
    Public Shared Sub Start(ByVal newProcName As String, ByVal wndCaption As String, ByVal synchronized As Boolean)
        StartCore(Nothing, newProcName, wndCaption, synchronized)
    End Sub

    Protected Shared Sub StartCore(ByVal proc As Process, ByVal newProcName As String, ByVal wndCaption As String, ByVal synchronized As Boolean)
        Dim isFirstInstance As Boolean = fSplash Is Nothing
        Dim windowHandle As IntPtr = Core.FindWindow(wndCaption)
        ' A window with this caption already exists, so message 2048 is sent to it at once and
        ' nothing is registered.
        If Not IntPtr.Zero.Equals(windowHandle) Then  'SplashScreen wird durch anderen Prozess beendet
            Core.SendMessage(windowHandle, 2048, 0, 0, synchronized)
        ElseIf isFirstInstance OrElse Not fSplash.procPool.ContainsKey(wndCaption) Then
            ' Only the first call creates and shows the form. Later calls with a new caption just
            ' join the existing pool.
            If isFirstInstance Then fSplash = New FrmSplash()
            If proc Is Nothing Then proc = System.Diagnostics.Process.Start(newProcName)
            fSplash.AddProcUnsafe(wndCaption, proc)
            If isFirstInstance AndAlso (fSplash.imgStream IsNot Nothing) Then
                ' ShowDialog blocks the caller until the tick handler disposes the form. Show
                ' returns at once, and the timer then needs a running message loop.
                If synchronized Then
                    fSplash.ShowDialog()
                Else
                    fSplash.Show()
                End If
            End If
        End If
    End Sub

#End Region

#Region " Eventhandler "

    Private Sub tmSplash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmSplash.Tick
        count += 1
        ' Iterates over a copy of the keys, because removing entries while enumerating Keys would
        ' throw.
        For Each wndCaption As String In New List(Of String)(procPool.Keys)
            Dim windowHandle As IntPtr = Core.FindWindow(wndCaption)
            Dim proc As Process = procPool(wndCaption)
            If (Not IntPtr.Zero.Equals(windowHandle)) OrElse (count >= timeOut) OrElse ((proc IsNot Nothing) AndAlso proc.HasExited) Then
                procPool.Remove(wndCaption)
            End If
            If Not IntPtr.Zero.Equals(windowHandle) Then
                Core.SendMessage(windowHandle, 2048, 0, 0, False)
            End If
        Next
        ' Once the last entry is gone the splash ends. Clearing fSplash lets a later Start build a
        ' fresh form.
        If procPool.Count = 0 Then
            tmSplash.Stop()
            Me.Dispose()
            fSplash = Nothing
        End If
    End Sub

#End Region

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)

        Me.Size = Me.BackgroundImage.Size

    End Sub

End Class
