Imports System.Globalization
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' Evaluates one expression with the given variables: sets up a semantic and a runtime
''' environment, prints the type from EL.SemanticCheck and the value from EL.EvalDirect, or the
''' error with its position.
'''   ExprDemo "EXPRESSION" [name=value ...]
''' A value is taken as integer, double (invariant culture), True/False or else text.
''' </summary>
Public Module ExprDemo

    ''' <summary>
    ''' Returns the process exit code: 2 for a usage error (no expression or a malformed pair), 1
    ''' when the check finds an error or any exception is caught, and 0 when a type and value are
    ''' printed.
    ''' </summary>
    Public Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: ExprDemo ""EXPRESSION"" [name=value ...]")
            Return 2
        End If

        ' The semantic environment holds each variable's declared type and the runtime environment
        ' holds its value; AddVariable fills both, so they stay in step.
        Dim semEnv As New FMSemanticEnv()
        Dim runEnv As New FMRuntimeEnv()
        ' When the runtime environment asks for its semantic environment, it is handed this same
        ' instance, so type lookups during evaluation see the variables declared below.
        AddHandler runEnv.SemanticEnvRequest, Sub(ByRef env As FMSemanticEnv) env = semEnv
        ' Evaluates a script the runtime environment passes up, against both environments,
        ' ignoring the direct flag; an exception becomes the errors text instead of propagating.
        AddHandler runEnv.EvalRequest,
            Sub(script As String, direct As Boolean, ByRef value As FMValue, ByRef errors As String)
                Try
                    value = EL.EvalDirect(script, semEnv, runEnv)
                Catch ex As Exception
                    errors = ex.Message
                End Try
            End Sub

        ' Starts at 1 because args(0) is the expression.
        For i As Integer = 1 To args.Length - 1
            Dim p As Integer = args(i).IndexOf("="c)
            ' Rejects both a missing "=" (-1) and an empty name ("=5" gives 0); only the first "="
            ' splits, so "a=b=c" gives name a and value "b=c".
            If p <= 0 Then
                Console.WriteLine("not a name=value pair: " & args(i))
                Return 2
            End If
            AddVariable(semEnv, runEnv, args(i).Substring(0, p).Trim(), args(i).Substring(p + 1))
        Next

        Dim expr As String = args(0)
        Try
            Dim oEL As New EL()
            Dim errMgr As New ELErrorManager()
            Dim ast As Object = Nothing
            ' Errors are read from errMgr afterwards, so an expression that fails the check is
            ' never evaluated.
            Dim oType As FMType = oEL.SemanticCheck(expr, semEnv, False, False, errMgr, ast)
            If errMgr.ELError IsNot Nothing Then
                Dim e As ELError = errMgr.ELError
                Console.WriteLine("Error: " & e.Message & " (line " & e.Line & ", col " & e.Col & ", length " & e.ErrLength & ")")
                Return 1
            End If
            Dim oValue As FMValue = EL.EvalDirect(expr, semEnv, runEnv)
            Console.WriteLine("Type:  " & oType.Name)
            Console.WriteLine("Value: " & If(oValue Is Nothing, "(nothing)", oValue.ToString()))
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Sub AddVariable(ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByVal name As String, ByVal text As String)
        Dim i As Integer
        Dim d As Double
        Dim b As Boolean
        ' The order decides the type: "5" is integer, "5.0" or "1e3" double, "3000000000"
        ' overflows Integer and becomes double, "true" boolean (case-insensitive), and "1,000" or
        ' "" string, since Float allows no group separators.
        If Integer.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, i) Then
            semEnv.AddVar(New FMVar(name, "integer"))
            runEnv.AddVar(name, FMValue.NewInteger(i))
        ElseIf Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
            semEnv.AddVar(New FMVar(name, "double"))
            runEnv.AddVar(name, FMValue.NewDouble(d))
        ElseIf Boolean.TryParse(text, b) Then
            semEnv.AddVar(New FMVar(name, "boolean"))
            runEnv.AddVar(name, FMValue.NewBoolean(b))
        Else
            semEnv.AddVar(New FMVar(name, "string"))
            runEnv.AddVar(name, FMValue.NewString(text))
        End If
    End Sub

End Module
