' Checks a printer name by assigning it to a new PrintDocument's settings and reading IsValid; an
' empty name or any exception gives False, and the document is always disposed.
Imports System.Drawing.Printing

Public Module PrinterUtils

Public Function PrinterIsValid(printer As String) As Boolean
Dim printDoc As PrintDocument = Nothing

    Try
        Dim valid = False

        If printer = "" Then Return False

        printDoc = New PrintDocument()
        printDoc.PrinterSettings.PrinterName = printer
        valid = printDoc.PrinterSettings.IsValid

        Return valid

    Catch ex As Exception
        Return False
    Finally
        If printDoc IsNot Nothing Then
            printDoc.Dispose()
        End If
    End Try

End Function

End Module
