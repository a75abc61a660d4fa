Imports BRIDAVEX.Utilities

''' <summary>
''' Opens the progress window as a caller's numeric progress and counts through the steps (first
''' argument, default 5), one step every 0.4 s; each step is also written to the console.
''' </summary>
Module ProgressExample
    Sub Main(ByVal args As String())
        Dim steps As Integer = 5
        If args.Length > 0 Then steps = CInt(args(0))
        Dim f As New frmProgress("Numeric progress", False, "")
        f.NumericProgress("Counting " & steps & " steps", steps, True)
        f.Show()
        For i As Integer = 1 To steps
            f.ShowProgress("Step " & i & " of " & steps, i)
            Console.WriteLine("Step " & i & " of " & steps & " (" & f.Text & ")")
            For t As Integer = 1 To 8
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
            If f.DialogResult = DialogResult.Abort Then
                Console.WriteLine("Aborted.")
                Exit For
            End If
        Next
        f.CanClose = True
        f.Close()
    End Sub
End Module
