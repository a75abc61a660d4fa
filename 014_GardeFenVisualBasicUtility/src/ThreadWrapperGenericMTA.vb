' Runs a Func(Of T) once on an MTA thread, without the busy-call retry of the STA variant. The
' result goes to ExecutionResult and any exception's text to ErrorMsg. OnStart catches everything,
' so Done becomes True even after a failure.
Imports System.Threading

Public Class ThreadWrapperGenericMTA(Of T)
    Inherits ThreadWrapperBase

    Private _funcToExecute As Func(Of T) = Nothing
    Private _executionResult As T
    Private _errorMsg As String = Nothing

    Public Sub New(funcToExecute As Func(Of T))
        MyBase.New(ApartmentState.MTA)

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
                Me._executionResult = Me._funcToExecute.Invoke()
            End If

        Catch ex As Exception
            Me._errorMsg = ex.ToString
        End Try

    End Sub

End Class
