Imports System.Runtime.InteropServices
Imports System.Threading

Public Module InteropUtility

    Private Const RPC_E_CALL_REJECTED As Integer = &H80010001
    Private Const RPC_E_SERVERCALL_RETRYLATER As Integer = &H8001010A

    ''' <summary>
    ''' Collects and finalizes, so that released COM wrappers let go of their objects.
    ''' </summary>
    Public Sub GarbageCollect()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Two collections: wrappers freed by the finalizers of the first are collected by the second.
    ''' </summary>
    Public Sub GarbageCollect2()
        GarbageCollect()
        GarbageCollect()
    End Sub

    ''' <summary>
    ''' Releases a COM object and clears the reference; a managed object is only cleared.
    ''' </summary>
    Public Sub SafeReleaseComObject(Of T As Class)(ByRef obj As T)
        Try
            ReleaseComObject(obj)
        Catch ex As Exception
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Releases a COM object; Nothing and managed objects are skipped.
    ''' </summary>
    Public Sub ReleaseComObject(Of T As Class)(ByVal obj As T)
        If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then
            Marshal.ReleaseComObject(obj)
        End If
    End Sub

    ''' <summary>
    ''' Calls func, calling it again while the COM server rejects the call as busy.
    ''' maxRetries 0 means the default of 20 tries, 250 ms apart.
    ''' </summary>
    Public Function RetryIfRPCCallRejected(Of T)(ByVal func As Func(Of T), ByVal maxRetries As Integer) As T
        If maxRetries <= 0 Then maxRetries = 20
        Dim tries As Integer = 0
        Do
            Try
                Return func()
            Catch ex As COMException When ex.ErrorCode = RPC_E_CALL_REJECTED OrElse ex.ErrorCode = RPC_E_SERVERCALL_RETRYLATER
                tries += 1
                If tries >= maxRetries Then Throw
                Thread.Sleep(250)
            End Try
        Loop
    End Function

End Module
