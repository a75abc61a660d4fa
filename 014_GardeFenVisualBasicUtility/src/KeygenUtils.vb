Public Module KeygenUtils

	Public Function GenerateUniqueKey(ByVal iKeySize As Short) As String
		'************************************************************************************
		'* Funzione       : GenerateUniqueKey
		'* Commenti       : Genera chiave di ricerca se utente da directory non lo indica
		'************************************************************************************
        Dim sRndGen As String = "0"
		Dim dbLen As Double

		' Draws a number below 10^(iKeySize+1), keeps its rightmost iKeySize digits, and left-pads
		' with zeros. With size 4, 73512.9 gives "3512" and 41.2 gives "0041".
		dbLen = CDbl((10 ^ (iKeySize + 1)) * Rnd())
		sRndGen = Trim(Right(CStr(Int(dbLen)), iKeySize))
		' copio fino a riempire la chiave
		Do While Len(sRndGen) < iKeySize
			sRndGen = "0" & sRndGen
		Loop

		Return sRndGen

	End Function

	''' <summary>
	''' Module-level, so one sequence is shared by every caller in the process.
	''' </summary>
	Private _counter As Integer

	Public Function GenerateCounterValue() As Integer
		Return GenerateCounterValue(Nothing)
    End Function

    ''' <summary>
    ''' Return an autoincremental number at every call.
    ''' In the first call return initialSeedValue or 1 (default)
    ''' </summary>
	Public Function GenerateCounterValue(initialSeedValue As Object) As Integer

		' A seed resets the counter and is itself returned, and the next call without a seed gives
		' seed + 1. With no seed ever given, the first call returns 1.
		If initialSeedValue IsNot Nothing Then
			_counter = VBNetUtility.CSafeInt(initialSeedValue)
		Else
			_counter += 1
		End If
		Return _counter

	End Function

    ''' <summary>
    ''' Create a GUID (Globally Unique Identifier)
    ''' </summary>
	Public Function CreateGUID(shortKey As Boolean) As String
        ' The 16 GUID bytes make 24 Base64 characters ending in "==", so the first 22 keep every
        ' byte. Both "/" and "+" become "-".
        If shortKey Then
            Dim encoded = Convert.ToBase64String(Guid.NewGuid.ToByteArray())
            encoded = encoded.Replace("/"c, "-"c).Replace("+", "-")
            Return encoded.Substring(0, 22)
        Else
            Return Guid.NewGuid.ToString()
        End If
    End Function

End Module
