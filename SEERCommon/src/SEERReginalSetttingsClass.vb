Imports System.Globalization

''' <summary>
''' Number text of the user's regional settings. The calculators show and read numbers in the
''' current culture (decimal sign, negative sign) and write them into SQL, host variables and
''' stored inputs in the invariant form ("." decimal point, "-" minus). The name keeps the spelling
''' its callers use.
''' </summary>
Public Class SEERReginalSetttingsClass

    Private mDataBaseName As String

    ' The callers pass the password here; it is kept as given.
    Public Sub New(ByVal DataBaseName As String)
        mDataBaseName = DataBaseName
    End Sub

    Private Shared ReadOnly Property LocalFormat() As NumberFormatInfo
        Get
            Return CultureInfo.CurrentCulture.NumberFormat
        End Get
    End Property

    '***************************************************************************
    ' Formats a number in the current culture. An empty format keeps up to four
    ' decimals; very small numbers keep four significant digits.
    '***************************************************************************
    Public Function FormatNumber(ByVal Value As Object, Optional ByVal FormatString As String = "") As String
        Dim lValue As Double = ToLocalDouble(Value)
        If FormatString Is Nothing OrElse FormatString = "" Then
            If lValue <> 0 AndAlso Math.Abs(lValue) < 0.001 Then
                Return lValue.ToString("G4", CultureInfo.CurrentCulture)
            End If
            Return lValue.ToString("0.####", CultureInfo.CurrentCulture)
        End If
        Return lValue.ToString(FormatString, CultureInfo.CurrentCulture)
    End Function

    '***************************************************************************
    ' Local number text to invariant text: "1,5" gives "1.5", a localised
    ' negative sign gives "-". Numbers passed in are first written as local text.
    '***************************************************************************
    Public Function Convert_LocalisedDecimalNumToDecimalNum(ByVal Value As Object) As String
        Dim lText As String = Convert_LocalisedNegativeSignToMinus(AsLocalText(Value))
        Dim lDecimal As String = LocalFormat.NumberDecimalSeparator
        ' Group separators are dropped only beside a decimal sign, so "1.5" stays as it is.
        If lDecimal <> "." AndAlso lText.Contains(lDecimal) Then
            lText = lText.Replace(LocalFormat.NumberGroupSeparator, "").Replace(lDecimal, ".")
        End If
        Return lText
    End Function

    '***************************************************************************
    ' Invariant number text to local text: "-1.5" gives "-1,5" under a comma
    ' culture, with the culture's negative sign.
    '***************************************************************************
    Public Function Convert_DecimalNumToLocalisedDecimalNum(ByVal Value As Object) As String
        Dim lText As String
        If TypeOf Value Is String Then
            lText = CStr(Value).Trim()
            Dim lDecimal As String = LocalFormat.NumberDecimalSeparator
            If lDecimal <> "." AndAlso lText.Contains(".") Then
                lText = lText.Replace(lDecimal, "").Replace(".", lDecimal)
            End If
        Else
            lText = AsLocalText(Value)
        End If
        Return Convert_MinusToLocalisedNegativeNumber(lText)
    End Function

    '***************************************************************************
    ' A leading localised negative sign becomes "-".
    '***************************************************************************
    Public Function Convert_LocalisedNegativeSignToMinus(ByVal Value As Object) As String
        Dim lText As String = AsLocalText(Value)
        Dim lSign As String = LocalFormat.NegativeSign
        If lSign <> "-" AndAlso lText.StartsWith(lSign) Then
            lText = "-" & lText.Substring(lSign.Length)
        End If
        Return lText
    End Function

    '***************************************************************************
    ' A leading "-" becomes the culture's negative sign.
    '***************************************************************************
    Public Function Convert_MinusToLocalisedNegativeNumber(ByVal Value As Object) As String
        Dim lText As String = AsLocalText(Value)
        Dim lSign As String = LocalFormat.NegativeSign
        If lSign <> "-" AndAlso lText.StartsWith("-") Then
            lText = lSign & lText.Substring(1)
        End If
        Return lText
    End Function

    '***************************************************************************
    ' Text typed into a cell: returns it as local number text when it is a number
    ' of the current culture (a trailing unit text and a plain "-" are allowed),
    ' else the old value as local text.
    '***************************************************************************
    Public Function Get_ValidLocalValue(ByVal OldValue As Object, ByVal NewValue As Object, Optional ByVal UnitAssigned As String = "") As String
        Dim lText As String = ""
        If NewValue IsNot Nothing AndAlso Not IsDBNull(NewValue) Then lText = AsLocalText(NewValue).Trim()
        If UnitAssigned IsNot Nothing AndAlso UnitAssigned.Trim() <> "" AndAlso lText.EndsWith(UnitAssigned.Trim()) Then
            lText = lText.Substring(0, lText.Length - UnitAssigned.Trim().Length).Trim()
        End If
        Dim lNumber As Double
        If TryLocalDouble(lText, lNumber) Then
            Return Convert_MinusToLocalisedNegativeNumber(lText)
        End If
        Return Convert_MinusToLocalisedNegativeNumber(AsLocalText(OldValue))
    End Function

    '***************************************************************************
    ' True when the text carries a minus sign that is not the single leading sign
    ' of a number ("1-2", "--3", "5-").
    '***************************************************************************
    Public Function Reject_LocalisedMinusInput(ByVal Value As Object) As Boolean
        Dim lText As String = Convert_LocalisedNegativeSignToMinus(AsLocalText(Value).Trim())
        Dim lLast As Integer = lText.LastIndexOf("-"c)
        If lLast < 0 Then Return False
        If lLast > 0 Then Return True
        Dim lNumber As Double
        Return Not TryLocalDouble(lText, lNumber)
    End Function

    Private Function AsLocalText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        If TypeOf Value Is String Then Return CStr(Value)
        ' An enumeration value is its number, as CStr gives it.
        If TypeOf Value Is [Enum] Then Value = Convert.ToInt64(Value)
        If TypeOf Value Is IFormattable Then Return DirectCast(Value, IFormattable).ToString(Nothing, CultureInfo.CurrentCulture)
        Return Value.ToString()
    End Function

    Private Function TryLocalDouble(ByVal Text As String, ByRef Number As Double) As Boolean
        If Text Is Nothing OrElse Text.Trim() = "" Then Return False
        Dim lText As String = Convert_MinusToLocalisedNegativeNumber(Text.Trim())
        Return Double.TryParse(lText, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, Number)
    End Function

    Private Function ToLocalDouble(ByVal Value As Object) As Double
        If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
        If TypeOf Value Is String Then
            Dim lNumber As Double
            If TryLocalDouble(CStr(Value), lNumber) Then Return lNumber
            Return CDbl(Value)
        End If
        Return Convert.ToDouble(Value, CultureInfo.CurrentCulture)
    End Function

End Class
