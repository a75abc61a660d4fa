''' <summary>
''' Splits a prog id into DLL and class names, using ':' if present, else '.': "Lib:Cls" gives "Lib"
''' and "Cls", and a name with no extension per File2Ext gets ".dll" appended.
''' </summary>
Public Module DLLutils

	Public Function SplitDLLprogId(
                            progId As String,
                            ByRef dllName As String,
                            ByRef className As String
                        ) As Boolean

		Dim res = False

		dllName = ""
		className = ""
		If progId = "" Then Return False
        Dim sep As Char = "."

        If progId.Contains(":") Then
            sep = ":"
        ElseIf progId.Contains(".") Then
            sep = "."
        End If

        Dim arr = progId.Split(sep)

        dllName = arr(0)
		' True only when a second part exists; further parts are ignored, and dllName is still set
		' when False.
		If arr.Length > 1 Then
			className = arr(1)
			res = True
		End If
		If String.IsNullOrWhiteSpace(VBNetUtility.File2Ext(dllName)) Then
			dllName &= ".dll"
		End If

		Return res

	End Function

End Module
