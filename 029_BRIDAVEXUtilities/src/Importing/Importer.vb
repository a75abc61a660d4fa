Imports BRIDAVEX.Base
Imports CADTeam.Common

Namespace Importing

''' <summary>
''' This class shoud handle all logging for specific Import Plans
''' </summary>
''' <remarks>This class is used only internally and should be protected caller side</remarks>
Friend Class ImpLogger
    Private _aLog As xLog = Nothing
    Private _bLog As Boolean
    Private _logpath As String
    Private _Header As String = Nothing
    Private _owner As Import = Nothing

    Friend Sub New(ByVal log As Boolean, ByVal logPath As String, ByVal header As String)
        _bLog = log
        _logpath = logPath
        _Header = header
    End Sub

    ''' <summary>
    ''' The log file is created lazily by the first Log call. The HTML logger is used only for
    ''' .htm/.html, in any letter case, and it alone gets the header.
    ''' </summary>
    Private Sub CreateLog()
        If (_bLog AndAlso _logpath.Trim() > "") Then
            Dim logType As String = UCase(FileServer.GetExtensionName(_logpath))
            Try
                If logType = "HTML" Or logType = "HTM" Then
                    _aLog = New HTMLLogger(_logpath, _Header)
                Else
                    _aLog = New TXTLog(_logpath)
                End If
            Catch ex As Exception
                Dim msg As String = String.Format(Singleton(Of LRS).Instance("impCannotcreateLog", "#<impCannotcreateLog>"), _logpath, vbCrLf)
                ' Logging is switched off before throwing, so only the first failing call raises
                ' and later calls return silently.
                _bLog = False
                Throw New LogCreationFailedException(msg)
            End Try
        End If
    End Sub

    Friend Sub Log(ByVal what As String)
        If Not _bLog Then Exit Sub
        ' Log operations only after test that if some log must be done
        TestLg()
        If Not _aLog Is Nothing Then
            ' Log the message only if log was succesful created
            _aLog.Log(DateAndTime.Now.ToString + " " + what)
        End If
    End Sub
    Friend Sub Log(ByVal what1 As String, ByVal what2 As String, ByVal Highlight As Boolean)
        If Not _bLog Then Exit Sub
        ' Log operations only after test that if some log must be done
        TestLg()
        If Not _aLog Is Nothing Then
            ' Log the message only if log was succesful created
            _aLog.Log(what1, what2, Highlight)
        End If
    End Sub

    Friend Sub Log()
        If Not _bLog Then Exit Sub
        TestLg()
        If Not _aLog Is Nothing Then
            _aLog.RowSeparator()
        End If
    End Sub

    Private Sub TestLg()
        If _aLog Is Nothing Then CreateLog()
    End Sub

    ''' <summary>
    ''' Dispose on a log that was never created throws and is swallowed. A Log call after Close
    ''' opens the log again.
    ''' </summary>
    Public Sub Close()
        Try
            _aLog.Dispose()
            _aLog = Nothing
        Catch ex As Exception
            _aLog = Nothing
        End Try
    End Sub

End Class

Public Class LogCreationFailedException
    Inherits Exception

    Public Sub New(ByVal s As String)
        MyBase.New(s)
    End Sub

End Class

End Namespace
