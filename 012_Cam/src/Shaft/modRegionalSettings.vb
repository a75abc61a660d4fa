Option Strict On

Namespace Shaft
Module modRegionalSettings
   
	Private Declare Function GetThreadLocale Lib "kernel32" _
		() As Integer

	Private Declare Function GetSystemDefaultLCID Lib "kernel32" _
		() As Integer

	Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" _
		(ByVal Locale As Integer, ByVal LCType As Integer, _
		ByVal lpLCData As String, ByVal cchData As Integer) As Integer

	' Locale Types (from the Platform SDK file "winnls.h")
	Const LOCALE_SDECIMAL As Integer = &HE 'Decimal separator
	Const LOCALE_STHOUSAND As Integer = &HF 'Thousand separator
	Const LOCALE_IDIGITS As Integer = &H11 'Number of digits after the decimal separator
	Const LOCALE_ILZERO As Integer = &H12 'Leading zeroes for decimal values < 1: 0=no 1=yes
	Const LOCALE_INEGNUMBER As Integer = &H1010 'Format of negative numbers
	Const LOCALE_SNATIVEDIGITS As Integer = &H13
	Const LOCALE_SPOSITIVESIGN As Integer = 80
	Const LOCALE_SNEGATIVESIGN As Integer = 81

	''' <summary>
	''' Validates the text, turns a leading local minus sign into a negation, then rounds by
	''' magnitude.
	''' </summary>
	Public Function GetDecimalValue(ByVal OriginalNumber As String, ByVal NewValue As String, Optional ByVal UnitAssigned As String = "") As Double

		Dim strCheckNewValue As String = regionalObj.Get_ValidLocalValue(OriginalNumber, NewValue, UnitAssigned)
		Dim sLocale As String
		Dim lngLocale As Integer

		sLocale = Get_UserLocaleInfo(lngLocale, LOCALE_SNEGATIVESIGN)

		Dim strNumberPart As String = strCheckNewValue
		' An empty validated string makes Substring throw.
		Dim strCheckNewValuePart1 As String = strNumberPart.Substring(0, 1)
		Dim strCheckNewValuePart2 As String = strNumberPart.Substring(0, 1)

		If (strCheckNewValuePart1 = sLocale) Then
			strCheckNewValuePart1 = "-"
		End If
		strNumberPart = strNumberPart.Substring(1) 'IN CASE OF A CULTURE WHOSE MINUS SIGN DIFFERS, CONVERTING THE STRING VALUE TO A DOUBLE VALUE FAILS
		strCheckNewValuePart1 = strCheckNewValuePart1 & strNumberPart

		Dim dblkNewValue As Double
		' The remainder is parsed with CDbl in the current culture, so with a comma decimal
		' culture a local minus followed by "12,5" gives -12.5.
		If ((strCheckNewValuePart2 = sLocale Or strCheckNewValuePart2 = "-")) Then
			dblkNewValue = -CDbl(strNumberPart)
		Else
			dblkNewValue = CDbl(strCheckNewValue)
		End If

		' Negative values are rounded by their magnitude. Examples: 5.12345
		' -> 5.123, 12.345 -> 12.35, 123.456 -> 123.5, 1234.56 -> 1234.6.
		If Math.Abs(dblkNewValue) < 1 Then
			dblkNewValue = CDbl(Format(dblkNewValue, "0.0000"))
		ElseIf Math.Abs(dblkNewValue) >= 1 And Math.Abs(dblkNewValue) < 10 Then
			dblkNewValue = CDbl(Format(dblkNewValue, "0.000"))
		ElseIf Math.Abs(dblkNewValue) >= 10 And Math.Abs(dblkNewValue) < 100 Then
			dblkNewValue = CDbl(Format(dblkNewValue, "0.00"))
		ElseIf Math.Abs(dblkNewValue) >= 100 And Math.Abs(dblkNewValue) < 1000 Then
			dblkNewValue = CDbl(Format(dblkNewValue, "0.0"))
    ElseIf Math.Abs(dblkNewValue) >= 1000 Then
      dblkNewValue = CDbl(Format(dblkNewValue, "0.0"))
    End If

		Return dblkNewValue
	End Function

	''' <summary>
	''' Replaces only a leading local minus sign with "-"; an empty input makes Substring throw.
	''' </summary>
	Public Function GetStringForDecimalNumber(ByVal OriginalNumber As String) As String

		Dim NewNumberAsString As String = ""
		Dim sLocale As String
		Dim lngLocale As Integer

		sLocale = Get_UserLocaleInfo(lngLocale, LOCALE_SNEGATIVESIGN)

		If OriginalNumber.Substring(0, 1) = sLocale Then
			NewNumberAsString = "-" + OriginalNumber.Substring(1)
		Else
			NewNumberAsString = OriginalNumber.Substring(0)
		End If

		Return NewNumberAsString

	End Function

	''' <summary>
	''' The first call, with a zero-length buffer, returns the size needed including the terminating
	''' null. The second call fills the buffer, and the trailing null is dropped. If either call
	''' returns 0, the result is Nothing. Where kernel32 is missing (Mono), the signs and separators
	''' come from the current culture.
	''' </summary>
	Private Function Get_UserLocaleInfo(ByVal dwLocaleID As Integer, ByVal dwLCType As Integer) As String
		Dim ReturnStr As String = Nothing : Dim intReturnV As Integer
		Try
			intReturnV = GetLocaleInfo(dwLocaleID, dwLCType, ReturnStr, Len(ReturnStr))
		Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
			Dim nf As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
			Select Case dwLCType
				Case LOCALE_SNEGATIVESIGN : Return nf.NegativeSign
				Case LOCALE_SPOSITIVESIGN : Return nf.PositiveSign
				Case LOCALE_SDECIMAL : Return nf.NumberDecimalSeparator
				Case LOCALE_STHOUSAND : Return nf.NumberGroupSeparator
			End Select
			Return Nothing
		End Try
		If intReturnV > 0 Then
			ReturnStr = Space(intReturnV)
			intReturnV = GetLocaleInfo(dwLocaleID, dwLCType, ReturnStr, Len(ReturnStr))
			If intReturnV > 0 Then
				Get_UserLocaleInfo = Left(ReturnStr, intReturnV - 1)
			End If
		End If
	End Function


End Module
End Namespace
