' String helpers, mostly extension methods, that treat Nothing and empty text alike and return a
' default instead of throwing. Several build on one another: RemoveQuote relies on SafeLength and
' the module's own Left and Right, the ConcatWithSep overloads funnel into the joining one, and
' the short IsSubstring calls the full one. The rest split lists and argument lines, strip
' trailing bracket notes, and turn decimals into fraction or ratio text.
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Public Module StringsUtil

    Public Function IsLike(str1 As String, str2 As String) As Boolean
        Dim b As Boolean

        If str1 Is Nothing Then Return False
        ' Reference equality short-cuts identical instances; otherwise str2 is the Like pattern,
        ' both sides lowercased so wildcards match case-insensitively.
        If str1 Is str2 Then Return True
        b = str1.ToLower Like str2.ToLower
        Return b
    End Function

    Public Function IsItemInList(item As String,
                                 list As String,
                                 sep As Char) As Boolean

        If list = "" Then Return False
        If sep = ControlChars.NullChar Then sep = ","c
        ' Each piece, untrimmed, is compared with VBNetUtility.IsSameString; "a,b,c" with item "b"
        ' gives True.
        Return list.Split(sep).Where(Function(x) VBNetUtility.IsSameString(x, item)).Any()

    End Function

    Public Function SafeSplitAtIndex(list As String, index As Integer, sep As Char) As String
        Dim arr() As String
        Dim idx As Integer

        If list = "" Then Return ""
        If sep = ControlChars.NullChar Then sep = ","c
        arr = list.Split(sep)
        ' UBound is the last index, so "a,b,c" with index 2 returns "c" and index 3 returns "".
        idx = UBound(arr)
        If index <= idx Then
            Return arr(index)
        Else
            Return ""
        End If
    End Function

    Public Function SafeSplitArguments(list As String) As String()
        ' A token must start the text or follow whitespace, and is either a double-quoted run
        ' (quotes dropped, spaces kept) or a run without spaces or quotes.
        Dim pattern = "(?<=^|\s)(?:""(?<quoted>[^""]*)""|(?<word>[^\s""]+))"
        Dim matches As MatchCollection = Regex.Matches(list, pattern)
        Dim words As New List(Of String)()

        For Each match As Match In matches

            ' For the input: run "my file" x the result is run, my file, x.
            If match.Groups("quoted").Success Then
                words.Add(match.Groups("quoted").Value)
            ElseIf match.Groups("word").Success Then
                words.Add(match.Groups("word").Value)
            End If

        Next

        Return words.ToArray()
    End Function


    <Extension()>
    Public Function RemoveQuote(ByVal line As String) As String
        Return line.RemoveQuote(False)
    End Function

    <Extension()>
    Public Function RemoveQuote(ByVal line As String, includingSingleQuote As Boolean) As String
        Dim nameNoQ As String

        ' Nothing, empty and one-character strings come back untouched.
        If Not line.SafeLength > 1 Then Return line
        nameNoQ = line
        ' Right(length - 1) drops the first character; only one quote is removed at each end.
        If nameNoQ.StartsWith("""") Then nameNoQ = nameNoQ.Right(nameNoQ.Length - 1)
        If nameNoQ.EndsWith("""") Then nameNoQ = nameNoQ.Left(nameNoQ.Length - 1)
        ' Single quotes are stripped after double ones, so "'abc'" with the flag set gives abc.
        If includingSingleQuote Then
            If nameNoQ.StartsWith("'") Then nameNoQ = nameNoQ.Right(nameNoQ.Length - 1)
            If nameNoQ.EndsWith("'") Then nameNoQ = nameNoQ.Left(nameNoQ.Length - 1)
        End If

        Return nameNoQ
    End Function

    <Extension()>
    Public Function AddQuote(ByVal line As String) As String
        Dim nameNoQ As String

        ' Nothing or empty yields a pair of double quotes; otherwise only the missing end quotes
        ' are added, so "abc gains one at the end.
        If line = "" Then Return """"""
        nameNoQ = line
        If Not nameNoQ.StartsWith("""") Then nameNoQ = """" & nameNoQ
        If Not nameNoQ.EndsWith("""") Then nameNoQ &= """"

        Return nameNoQ
    End Function

    <Extension()>
    Public Function SubStringToChar(str As String,
                                    toChar As String) As String
        ' An empty start marker makes ExtractStrBetweenChars take text from the beginning up to
        ' toChar.
        Return VBNetUtility.ExtractStrBetweenChars(str, "", toChar)
    End Function

    <Extension()>
    Public Function SubStringFromChar(str As String,
                                      fromChar As String) As String
        ' An empty end marker makes ExtractStrBetweenChars take text after fromChar to the end.
        Return VBNetUtility.ExtractStrBetweenChars(str, fromChar, "")
    End Function

    <Extension()>
    Public Function IsSubstring(longString As String,
                                shortString As String,
                                caseSensitive As Boolean) As Boolean

        If longString = "" OrElse shortString = "" Then Return False
        If caseSensitive Then
            Return longString.IndexOf(shortString) >= 0
        Else
            ' Case-insensitive search uses current-culture rules, unlike Contains below, which
            ' uses ordinal ones.
            Return longString.IndexOf(shortString, StringComparison.CurrentCultureIgnoreCase) >= 0
        End If
    End Function

    <Extension()>
    Public Function IsSubstring(longString As String,
                                shortString As String) As Boolean
        ' The two-argument form is always case-insensitive.
        Return longString.IsSubstring(shortString, False)
    End Function

    <Extension()>
    Public Function Contains(str As String,
                             value As String,
                             CaseInsensitive As Boolean) As Boolean

        ' Unlike String.Contains, an empty value gives False here.
        If str = "" OrElse value = "" Then Return False
        If CaseInsensitive Then
            Return str.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0
        Else
            Return str.Contains(value)
        End If
    End Function

    <Extension()>
    Public Function AppendLine(value As String, newLine As String) As String
        Dim str As String = Nothing

        If value = "" Then
            str = newLine
        Else
            If newLine = "" Then
                str = value
            Else
                ' A newline is inserted only when both parts are non-empty, so an empty side never
                ' leaves a blank line.
                str = value + Environment.NewLine + newLine
            End If

        End If

        Return str
    End Function

    <Extension()>
    Public Function SafeLength(s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Return s.Length
    End Function

    <Extension()>
    Public Function SafeTrim(s As String) As String
        If String.IsNullOrEmpty(s) Then Return s
        Return s.Trim
    End Function

    <Extension()>
    Public Function SafeToLower(s As String) As String
        If String.IsNullOrEmpty(s) Then Return s
        Return s.ToLower
    End Function

    <Extension()>
    Public Function SafeToUpper(s As String) As String
        ' Uses IsNullOrWhiteSpace, so whitespace-only text also returns unchanged.
        If String.IsNullOrWhiteSpace(s) Then Return s
        Return s.ToUpper
    End Function

    <Extension()>
    Public Function Right(ByVal value As String,
                          ByVal length As Integer) As String
        ' In VB, Nothing compares equal to "", so Nothing is returned as is.
        If value = "" Then Return value
        If length <= 0 Then
            Return String.Empty
        ElseIf length >= value.Length Then
            Return value
        Else
            ' Length is clamped: Right("abcdef", 2) gives "ef", and a length of 10 returns the
            ' whole string.
            Return value.Substring(value.Length - length, length)
        End If
    End Function

    <Extension()>
    Public Function Left(ByVal value As String,
                          ByVal length As Integer) As String
        If value = "" Then Return value
        If length <= 0 Then
            Return String.Empty
        ElseIf length >= value.Length Then
            Return value
        Else
            Return value.Substring(0, length)
        End If
    End Function

    <Extension()>
    Public Function SafeSplit(s As String,
                              splitstr As String) As String()
        If String.IsNullOrWhiteSpace(s) Then Return New String() {}
        ' Empty entries are dropped, so "a,,b" split on "," gives a and b.
        Return s.Split(New String() {splitstr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Extension()>
    Public Function ConcatWithSep(s As String,
                                     prevPart As String,
                                     sep As String) As String

        ' Appends s after prevPart: "b".ConcatWithSep("a", "; ") gives "a; b"; an empty side
        ' returns the other unchanged.
        If s = "" Then
            Return prevPart
        ElseIf prevPart <> "" Then
            Return prevPart & sep & s
        Else
            Return s
        End If
    End Function

    <Extension()>
    Public Function ConcatWithSep(s As String,
                                     prevPart As String) As String

        Return s.ConcatWithSep(prevPart, ", ")
    End Function

    <Extension()>
    Public Function ConcatWithSep(items As IEnumerable(Of String),
                                  sep As String) As String
        ' No items returns "" rather than Nothing.
        Return If(items.SafeAny, String.Join(sep, items), "")
    End Function

    <Extension()>
    Public Function ConcatWithSep(Of ItemType)(items As IEnumerable(Of ItemType),
                                               sep As String) As String
        Dim s As String = ""
        If items.SafeAny Then
            ' Each item's ToString is joined through the string overload.
            s = items.Select(Function(x) x.ToString).ConcatWithSep(sep)
        End If
        Return s
    End Function

    Public Function StripEndStringBracketComment(ByVal value As String) As String
        Dim str As String = value
        Dim n As Integer = 0
        ' Openers are tried by type, '(' then '[' then '<', each searched from the end, so "a(b)
        ' [c]" cuts at the '(' and gives "a".
        n = InStrRev(value, "(")
        If n > 0 Then

        Else
            n = InStrRev(value, "[")
            If n > 0 Then

            Else
                n = InStrRev(value, "<")
                If n > 0 Then

                Else
                    Return str
                End If
            End If
        End If

        ' Text not ending in ')', ']' or '>' is returned unchanged.
        If ")]>".IndexOf(Right(value, 1)) < 0 Then Return str
        ' InStrRev is 1-based, so n - 1 keeps everything before the opener: "Name (note)" gives
        ' "Name".
        str = Left(value, n - 1).Trim

        Return str
    End Function

    Public Function StripEndStringBySeparator(str As String,
                                              sep As String) As String
        Dim n As Integer

        ' Cuts at the first occurrence of sep; with no match the string is returned whole.
        n = str.IndexOf(sep)
        If n < 0 Then Return str
        Return str.Substring(0, n)
    End Function

    Public Function Fractionalize(ByVal desiredValue As Double,
                                  ByVal asScale As Boolean) As String
        Dim value, numberOfDigits, numerator, selectedNumerator, selectedNumeratorDecimal As Integer
        Dim bestGuess, currentGuess As Double
        Dim result As String
        Dim sign As Integer

        ' Zero gives "", not "0".
        If desiredValue = 0 Then Return ""
        sign = If(desiredValue < 0, -1, 1)
        desiredValue = Math.Abs(desiredValue)
        value = CInt(Fix(desiredValue))
        desiredValue = desiredValue - value
        value *= sign
        ' A fraction below 0.0001 counts as whole: 3.00001 gives "3", or "3:1" as a scale.
        If desiredValue < 0.0001 Then
            result = value
            If asScale Then result &= ":1"
            Return result
        End If
        numberOfDigits = 10000
        selectedNumerator = CInt(desiredValue * numberOfDigits)
        bestGuess = CType(Math.Abs(desiredValue - (selectedNumerator / numberOfDigits)), Single)

        ' Tries every denominator from 10000 down to 2, rounding the numerator with CInt and
        ' measuring the error as Single.
        For numberOfDigits = 10000 To 2 Step -1
            numerator = CInt(desiredValue * numberOfDigits)
            'Find the decimal value of this rounded
            'ratio, N/Q, and the difference between
            '(the decimal value) and X.
            currentGuess = CType(Math.Abs(desiredValue - (numerator / numberOfDigits)), Single)
            ' Using <= while counting down lets ties go to the smaller denominator; for 0.5,
            ' denominator 2 with numerator 1 wins.
            If (currentGuess <= bestGuess) Then
                bestGuess = currentGuess
                selectedNumerator = numerator
                selectedNumeratorDecimal = numberOfDigits
            End If
        Next

        ' A fraction that rounds to a whole one, such as 0.99999, bumps the integer part by one in
        ' the sign's direction.
        If selectedNumerator = selectedNumeratorDecimal Then
            result = CStr(value + sign)
            If asScale Then result &= ":1"
            Return result
        Else
            If asScale Then
                ' As a scale, 2.5 gives (2 * 2 + 1) over 2, "5:2"; the sign is applied to the
                ' numerator.
                result = (sign * (selectedNumeratorDecimal * Math.Abs(value) + selectedNumerator)).ToString & ":" & selectedNumeratorDecimal.ToString
            Else
                ' Str pads positive numbers with a space, so 2.5 gives "2 1/2"; -0.5 gives "-0
                ' 1/2", since value 0 carries no sign.
                result = If(value = 0 AndAlso sign < 0, "-", "") & value.ToString & Str(selectedNumerator) & "/" & selectedNumeratorDecimal.ToString
            End If
        End If

        Return result
    End Function

    Public Function Rationalize(dValue As Single) As String
        Dim dValue2 As Single
        Dim result As String
        Dim sFormat, sFormat2 As String

        If dValue = 0 Then Return ""
        ' Values below 1 are inverted so the right side grows: 0.25 gives "1:4", while 2.5 gives
        ' "2.5:1".
        If dValue < 1 Then
            dValue2 = 1 / dValue
            dValue = 1
        Else
            dValue2 = 1
        End If

        ' Whole numbers print without decimals; others keep at most two.
        sFormat = If(Int(dValue) = dValue, "#####", "####0.##")
        sFormat2 = If(Int(dValue2) = dValue2, "#####", "####0.##")

        result = Format(dValue, sFormat) & ":" & Format(dValue2, sFormat2)
        Return result
    End Function

    Function AddCharToString(ByVal str As String, ByVal nAddChar As Integer, ByVal chr As Char, Optional ByVal bSinistra As Boolean = True) As String

        ' Zero or negative counts return str unchanged; otherwise chr is repeated on the left when
        ' the flag is True, the default, or on the right.
        If nAddChar <= 0 Then Return str
        If bSinistra Then
            Return New String(chr, nAddChar) & str
        Else
            Return str & New String(chr, nAddChar)
        End If

    End Function

End Module
