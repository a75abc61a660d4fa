' Base class that runs a subclass's OnStart on its own thread. The thread's COM apartment is fixed
' at construction and is STA unless another state is given. Callers construct, call Start, then
' Join or poll Done. SafeRetryIfRPCCallRejected retries calls that COM rejects as busy.
Imports System.Threading

Public MustInherit Class ThreadWrapperBase

    Public Parameters As Object = Nothing

    Public ReadOnly Thread As Thread

    Private m_Done As Boolean

    Protected MustOverride Sub OnStart()

    Public Sub New()
        Me.New(ApartmentState.STA)
    End Sub

    Public Sub New(state As ApartmentState)
        Me.Thread = New Thread(New ThreadStart(AddressOf Me.RunThread))
        Me.Thread.SetApartmentState(state)
    End Sub

    Public Sub New(state As ApartmentState, param As Object)
        Me.Thread = New Thread(New ThreadStart(AddressOf Me.RunThread))
        Me.Thread.SetApartmentState(state)

        Me.Parameters = param
    End Sub

    Public Overridable Sub Start()
        Me.Thread.Start()
    End Sub

    Public Overridable Sub Join()
        If (Me.Thread Is Nothing) Then Return
        Thread.Join()
    End Sub

    Private Sub RunThread()
        Me.m_Done = False
        Me.OnStart()
        ' Skipped when OnStart throws, leaving Done False.
        Me.m_Done = True
    End Sub

    Public ReadOnly Property Done() As Boolean
        Get
            Return Me.m_Done
        End Get
    End Property

    Public Function SafeRetryIfRPCCallRejected(Of T)(fn As Func(Of T)) As T

        Const RPC_E_CALL_REJECTED As Integer = &H80010001

        ' 61 attempts with 50 ms pauses, about three seconds; other exceptions leave at once, and
        ' exhaustion throws an Exception whose message is the constant's name.
        For i = 0 To 60
            Try
                Return fn.Invoke()
            Catch ex As System.Runtime.InteropServices.COMException When ex.ErrorCode = RPC_E_CALL_REJECTED
                System.Threading.Thread.Sleep(50)
            End Try
        Next

        Throw New Exception(NameOf(RPC_E_CALL_REJECTED))

    End Function

End Class
