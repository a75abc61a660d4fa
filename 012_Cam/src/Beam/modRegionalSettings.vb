Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Beam
Module modRegionalSettings
	Private Declare Function GetThreadLocale Lib "kernel32" () As Integer
	Private Declare Function GetSystemDefaultLCID Lib "kernel32" () As Integer
	Private Declare Function GetLocaleInfo Lib "kernel32"  Alias "GetLocaleInfoA"(ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
	
	'The following code returns the numeric format as defined by
	'the user. It returns only presentational format.
	
	Private Const LOCALE_SDECIMAL As Integer = &HE 'decimal separator
	Private Const LOCALE_STHOUSAND As Integer = &HF 'thousand separator
	Private Const LOCALE_IDIGITS As Integer = &H11 ' number of fractional digits
	Private Const LOCALE_ILZERO As Integer = &H12 ' if leading zeros in decimal

    Private Const LOCALE_INEGNUMBER As Integer = &H1010 ' select negative number format
    Private Const LOCALE_SNATIVEDIGITS As Integer = &H13 ' native digits for 0-9
    Private Const LOCALE_SPOSITIVESIGN As Integer = &H50 ' positive sign
    Private Const LOCALE_SNEGATIVESIGN As Integer = &H51 ' Negative sign
    ''' <summary>
    ''' Turns text typed with the user's regional settings into a Double, then rounds it by size:
    ''' 0.123456 gives 0.1235, 5.12345 gives 5.123, 12.345 gives 12.35, 123.456 gives 123.5. A
    ''' negative value is rounded by its magnitude.
    ''' </summary>
    Public Function GetDecimalValue(ByVal OriginalNumber As String, ByVal NewValue As String, Optional ByVal UnitAssigned As String = "") As Double
        Dim FinalDecimalNumber As String
        Dim DefaultSign As String
        Dim CurrentSign As String
        Dim CurrentSignValue As String
        Dim RegionalNumber As String
        Dim DecimalValue As Double

        FinalDecimalNumber = regionalObj.Get_ValidLocalValue(OriginalNumber, NewValue, UnitAssigned)
        DefaultSign = Get_UserLocaleInfo(0, LOCALE_SNEGATIVESIGN)
        RegionalNumber = FinalDecimalNumber
        ' The first character decides the sign. An empty string throws here, and with no handler
        ' the exception reaches the caller.
        CurrentSignValue = RegionalNumber.Substring(0, 1)
        CurrentSign = RegionalNumber.Substring(0, 1)
        If CurrentSignValue = DefaultSign Then
            CurrentSignValue = "-"
        End If

        RegionalNumber = RegionalNumber.Substring(1)
        CurrentSignValue = CurrentSignValue & RegionalNumber
        ' A plain "-" is taken as well as the locale's negative sign; the text after it is
        ' converted and negated.
        If CurrentSign = DefaultSign Or CurrentSign = "-" Then
            DecimalValue = -(CDbl(RegionalNumber))
        Else
            DecimalValue = CDbl(FinalDecimalNumber)
        End If

        If Math.Abs(DecimalValue) < 1 Then
            DecimalValue = CDbl(Format(DecimalValue, "0.0000"))
        ElseIf Math.Abs(DecimalValue) >= 1 And Math.Abs(DecimalValue) < 10 Then
            DecimalValue = CDbl(Format(DecimalValue, "0.000"))
        ElseIf Math.Abs(DecimalValue) >= 10 And Math.Abs(DecimalValue) < 100 Then
            DecimalValue = CDbl(Format(DecimalValue, "0.00"))
        ElseIf Math.Abs(DecimalValue) >= 100 And Math.Abs(DecimalValue) < 1000 Then
            DecimalValue = CDbl(Format(DecimalValue, "0.0"))
        ElseIf Math.Abs(DecimalValue) >= 1000 Then
            DecimalValue = CDbl(Format(DecimalValue, "0.0"))
        End If

        GetDecimalValue = DecimalValue
    End Function
    Public Function GetStringForDecimalNumber(ByVal OriginalNumber As String) As String
        Dim FinalDecimalNumber As String
        Dim DefaultSign As String

        FinalDecimalNumber = ""

        DefaultSign = Get_UserLocaleInfo(0, LOCALE_SNEGATIVESIGN)
        ' Only a leading locale negative sign is swapped for "-". All other characters pass
        ' through unchanged, and empty input throws.
        If OriginalNumber.Substring(0, 1) = DefaultSign Then
            FinalDecimalNumber = "-" & OriginalNumber.Substring(1)
        Else
            FinalDecimalNumber = OriginalNumber.Substring(0)
        End If

        GetStringForDecimalNumber = FinalDecimalNumber
    End Function

    Private Function Get_UserLocaleInfo(ByVal dwLocaleID As Integer, ByVal dwLCType As Integer) As String

        Dim buffer As String
        Dim n As Integer
        ' The first call passes an empty buffer of length 0, so GetLocaleInfo only returns the
        ' size needed, including the terminating null. Where kernel32 is missing (Mono), the signs
        ' and separators come from the current culture.
        Try
            n = GetLocaleInfo(dwLocaleID, dwLCType, buffer, VB.Len(buffer))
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
        If n > 0 Then
            buffer = VB.Space(n)
            n = GetLocaleInfo(dwLocaleID, dwLCType, buffer, VB.Len(buffer))
	
            If n > 0 Then
                ' n counts the terminating null, so it is dropped. If either call returns 0 the
                ' function returns Nothing.
                Get_UserLocaleInfo = VB.Left(buffer, n - 1)
            End If
        End If

    End Function

End Module
End Namespace
