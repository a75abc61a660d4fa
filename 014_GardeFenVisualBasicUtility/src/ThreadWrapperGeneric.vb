''' <summary>
''' Runs a Func(Of T) on an STA thread and keeps its value, retrying while COM rejects the call as
''' busy. Exceptions stop in OnStart and their text goes to ErrorMsg. So Done turns True even after
''' a failure, and callers should check ErrorMsg after Join.
''' </summary>
Public Class ThreadWrapperGeneric(Of T)
    Inherits ThreadWrapperBase

    Private _funcToExecute As Func(Of T) = Nothing
    Private _executionResult As T
    Private _errorMsg As String = Nothing

    Public Sub New(funcToExecute As Func(Of T))
        MyBase.New()

        Me._funcToExecute = funcToExecute
    End Sub

    Public ReadOnly Property ExecutionResult As T
        Get
            Return Me._executionResult
        End Get
    End Property

    Public ReadOnly Property ErrorMsg As String
        Get
            Return Me._errorMsg
        End Get
    End Property

    Protected Overrides Sub OnStart()

        Try

            If (Me._funcToExecute IsNot Nothing) Then
                Me._executionResult = Me.SafeRetryIfRPCCallRejected(Me._funcToExecute)
            End If

        Catch ex As Exception
            Me._errorMsg = ex.ToString
        End Try

    End Sub

End Class
