Option Compare Text

Imports System
Imports System.Drawing
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Imports RDAppContext = GardeFen.Configurator.RDAppContext
Imports RDFoundationModel = GardeFen.Configurator.RDFoundationModel

Imports VBNetUtility = GardeFen.VisualBasic.Utility.VBNetUtility
Imports Utility = GardeFen.VisualBasic.Utility


Partial Public Class RDBasicFunctions

#Region " String Advanced Function "

    ''' <summary>
    ''' Increments a string like an odometer, working from the rightmost character leftwards and
    ''' carrying into the next character only when the current one wraps. The input is upper-cased
    ''' first, so the result is always upper case. Examples traced through the loop: ALPHANUM "A9Z"
    ''' gives "AA0", because Z wraps to 0 and carries, then 9 becomes A and stops. ALPHANUM "ZZ"
    ''' gives "100" and NUM "99" gives "100". ALPHA "AZ" gives "BA" and ALPHA "ZZ" gives "AAA".
    ''' </summary>
    <System.ComponentModel.Description("Increment the string value by one (IncType: ALPHANUM --> Alphanumeric , ALPHA --> Alphabetic , NUM --> Numeric)")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function StrIncrementEx(ByVal value As String, ByVal IncType As String) As String

        Dim InType As Integer
        ' Maps the mode name to 0 (alphanumeric), 1 (alphabetic) or 2 (numeric), accepting both
        ' the short and the long spelling. Any other text raises an error before the value is
        ' touched.
        Select Case IncType.ToUpperInvariant
            Case "ALPHANUM", "ALPHANUMERIC"
                InType = 0
            Case "ALPHA", "ALPHABETIC"
                InType = 1
            Case "NUM", "NUMERIC"
                InType = 2
            Case Else
                Throw New System.Exception("Invalid IncType parameter: ALPHANUM --> Alphanumeric , ALPHA --> Alphabetic , NUM --> Numeric")
        End Select

        Dim ln As Integer = Len(value)
        Dim result As Integer
        Dim sb As StringBuilder
        Dim checkNext As Boolean
        ' An empty value has nothing to carry from, so the first value of the sequence is returned
        ' directly: "1" for the digit-based modes and "A" for alphabetic.
        If ln = 0 Then
            If InType = 0 Or InType = 2 Then
                StrIncrementEx = "1"
                Exit Function
            Else
                StrIncrementEx = "A"
                Exit Function
            End If
        Else
            sb = New StringBuilder(value.ToUpperInvariant)
        End If

        ' Walks from the last character to the first; each branch sets checkNext to say whether a
        ' carry must move to the character on the left.
        For result = ln - 1 To 0 Step -1
            Dim takeChar As Char = sb.Chars(result)
            If InType = 0 Then
                ' Alphanumeric order runs 0..9 then A..Z. A character below "9" steps to the next
                ' code, "9" jumps to "A", a character below "Z" steps to the next code, and "Z"
                ' wraps to "0" with a carry.
                Select Case takeChar
                    Case Is < "9"c
                        sb.Chars(result) = Chr(Asc(takeChar) + 1)
                        checkNext = False
                    Case Is = "9"c
                        sb.Chars(result) = "A"
                        checkNext = False
                    Case Is < "Z"c
                        sb.Chars(result) = Chr(Asc(takeChar) + 1)
                        checkNext = False
                    Case Is = "Z"c
                        sb.Chars(result) = "0"
                        checkNext = True
                    Case Else
                End Select
            ElseIf InType = 1 Then
                ' Alphabetic mode turns any character sorting below "A" into "A" without a carry,
                ' steps letters below "Z", and wraps "Z" back to "A" with a carry.
                Select Case takeChar
                    Case Is < "A"c
                        sb.Chars(result) = "A"
                        checkNext = False
                    Case Is < "Z"c
                        sb.Chars(result) = Chr(Asc(takeChar) + 1)
                        checkNext = False
                    Case Is = "Z"c
                        sb.Chars(result) = "A"
                        checkNext = True
                    Case Else
                End Select
            Else
                ' Numeric mode steps digits below "9" and wraps "9" to "0" with a carry.
                Select Case takeChar
                    Case Is < "9"c
                        sb.Chars(result) = Chr(Asc(takeChar) + 1)
                        checkNext = False
                    Case Is = "9"c
                        sb.Chars(result) = "0"
                        checkNext = True
                    Case Else
                End Select
            End If
            If checkNext = False Then Exit For
        Next result

        ' A carry still pending after the leftmost character means every position wrapped, so the
        ' string grows by one leading "1" or "A".
        If checkNext = True Then
            If InType = 0 Or InType = 2 Then
                StrIncrementEx = "1" + sb.ToString
                Exit Function
            Else
                StrIncrementEx = "A" + sb.ToString
                Exit Function
            End If
        End If
        Return sb.ToString
    End Function

#End Region

#Region " Replace Functions "

    ''' <summary>
    ''' Substitutes ${field} tags with the text of each top-level field, and ${field.subfield} tags
    ''' for fields that are themselves structures. Structure fields get no ${field} replacement, and
    ''' nesting deeper than one level is rendered only through the sub-field's ToString. Tags that
    ''' name no field stay in the result unchanged, and Culture is passed to each value's ToString.
    ''' Example: with fields name="N1" and addr{city="C1"}, "${name} in ${addr.city}" becomes "N1 in
    ''' C1".
    ''' </summary>
    <System.ComponentModel.Description("Replace tags in a string template using a structure as source value, tags have format ${fieldname}")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReplaceByStruct(ByVal template As String, ByVal struct As RDFoundationModel.FMValue, Optional ByVal Culture As String = "") As String

        If struct Is Nothing Then
            Throw New System.Exception("structure value is nothing")
        End If

        ' Base and list values are refused; only structure values go on to the substitution.
        Select Case struct.SubType
            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.base, _
                 RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.list
                Throw New System.Exception("only structure values are permitted for replace")

            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structure
                Dim strField As String = ""
                Dim strSubField As String = ""
                Dim ret As String = ""
                Dim fieldval As String = ""
                ret = template
                For Each strField In struct.Structure.AllFieldNames
                    Dim fv As RDFoundationModel.FMValue = struct.Structure.FieldValue(strField)
                    If fv.IsStructureType = True Then
                        For Each strSubField In fv.Structure.AllFieldNames
                            fieldval = fv.Structure.FieldValue(strSubField).ToString(Culture)
                            ret = ret.Replace("${" + strField + "." + strSubField + "}", fieldval)
                        Next
                    Else
                        Dim strval As String = struct.Structure.FieldValue(strField).ToString(Culture)
                        ret = ret.Replace("${" + strField + "}", strval)
                    End If
                Next
                Return ret
        End Select

    End Function

    ''' <summary>
    ''' Replaces every ${tagname} occurrence with the variable's text. A list is joined with ", "
    ''' through ListToStr, so a list of 1, 2, 3 gives "1, 2, 3". Structure values are refused with
    ''' an error.
    ''' </summary>
    <System.ComponentModel.Description("Replace tags in a string template using a variable as source value, tags have format ${tagname}")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReplaceByTag(ByVal template As String, ByVal tagname As String, ByVal variable As RDFoundationModel.FMValue) As String

        If variable Is Nothing Then
            Throw New System.Exception("structure value is nothing")
        End If

        Dim strRet As String = template

        Select Case variable.SubType
            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structure
                Throw New System.Exception("only base or list values are permitted for replace")
            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.base
                strRet = strRet.Replace("${" + tagname + "}", variable.ToString)
            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.list
                strRet = strRet.Replace("${" + tagname + "}", ListToStr(variable, ", "))
        End Select

        Return strRet

    End Function

    ''' <summary>
    ''' Runs a .NET regular expression over the whole string, ignoring case, with ^ and $ matching
    ''' at each line break. newvalue follows Regex.Replace substitution rules, so $1 inserts the
    ''' first captured group.
    ''' </summary>
    <System.ComponentModel.Description("Replace in a string all matching of a Dot.Net regexp with a new value")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReplaceByRegExp(ByVal str As String, ByVal regexp As String, ByVal newvalue As String) As String
        Dim pat As String = regexp
        Dim rgx As New Regex(pat, RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        'don't need RegexOptions.ECMAScript
        Return rgx.Replace(str, newvalue)
    End Function

    ''' <summary>
    ''' Keeps both delimiters and swaps only the text between the first fromTag and the first toTag
    ''' found after it. Example: "a[x]b" with "[", "]" and "y" gives "a[y]b". A missing delimiter
    ''' raises an error instead of returning the input.
    ''' </summary>
    <System.ComponentModel.Description("Replace in a string the internal part delimited with from and to tags")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReplaceFromTo(ByVal str As String, ByVal fromTag As String, ByVal toTag As String, ByVal newvalue As String) As String
        Dim ifrom As Integer = str.IndexOf(fromTag)
        If (ifrom < 0) Then
            Throw New System.Exception("Source string does not contain [" + fromTag + "] start delimiter.")
        End If
        ' The end search starts just past the start delimiter, so a toTag equal to fromTag finds
        ' the next occurrence rather than the same one.
        Dim ito As Integer = str.IndexOf(toTag, ifrom + fromTag.Length)
        If (ito < 0) Then
            Throw New System.Exception("Source string does not contain [" + toTag + "] end delimiter.")
        End If
        ' The head keeps everything up to and including fromTag, and the tail starts at ito, so
        ' toTag is kept as well.
        Return str.Substring(0, ifrom + fromTag.Length) + newvalue + str.Substring(ito)
    End Function

#End Region

#Region " Crypt / Encoding Functions "

    <System.ComponentModel.Description("Insert break chars to split a large string into text lines up to max length with or without breaking words (Empty BreakChars will use CRLF)")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function StrReturn(ByVal str As String, ByVal MaxLength As Integer, ByVal SnapToSpace As Boolean, ByVal BreakChars As String) As String
        ' Empty input returns "" without calling the formatter; the wrapping itself is done by
        ' StrFormatReturn.
        If str = "" Then Return ""
        Return VBNetUtility.StringUtil.StrFormatReturn(str, MaxLength, SnapToSpace, BreakChars)
    End Function

    <System.ComponentModel.Description("Compress content zipping string data and encoding with base64 to return a compacted string")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function ZipString(ByVal str As String) As String
        ' ZipString, EncodeBase64 and DecodeBase64 all return "" for empty input without calling
        ' into the utility library.
        If str = "" Then Return ""
        Return Utility.ZipUtility.zipString(str)
    End Function

    <System.ComponentModel.Description("Expand content decoding from Base64 and unzipping string data to return a plain text string")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function UnzipString(ByVal str As String) As String
        If str = "" Then Return ""

        ' Picks between the two decoders by this prefix: text starting with "H4" goes to
        ' unzipStringStd, and any other text goes to unzipString.
        If str.StartsWith("H4") Then
            Return Utility.ZipUtility.unzipStringStd(str)
        End If

        Return Utility.ZipUtility.unzipString(str)
    End Function

    <System.ComponentModel.Description("Encode string content performing a Base64 encoding")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function EncodeBase64(ByVal str As String) As String
        If str = "" Then Return ""
        Return Utility.ZipUtility.EncodeStringToBase64(str)
    End Function

    <System.ComponentModel.Description("Decode string content performing a Base64 unencoding")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function DecodeBase64(ByVal str As String) As String
        If str = "" Then Return ""
        Return Utility.ZipUtility.DecodeBase64ToString(str)
    End Function

    ''' <summary>
    ''' StrEncrypt and StrDecrypt must receive the same key string. An "AES:" prefix selects the AES
    ''' routines with the text after the prefix, and any other key goes to Encrypt with a fixed
    ''' suffix appended. Example: key "AES:k1" uses "k1", while key "k1" uses "k1" plus the suffix.
    ''' </summary>
    <System.ComponentModel.Description("Encrypt string data using a private key")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function StrEncrypt(ByVal str As String, ByVal key As String) As String
        If (key.StartsWith("AES:")) Then
            'same key and vector (only for this use)
            Dim pass = key.Substring(4)
            Return Utility.CryptUtility.EncryptAES(str, pass, pass)
        Else
            'to avoid use of short keys
            key += "GARDEFEN"
            Return Utility.CryptUtility.Encrypt(str, key)
        End If
    End Function

    <System.ComponentModel.Description("Decrypt string data using a private key")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function StrDecrypt(ByVal str As String, ByVal key As String) As String
        ' Mirrors StrEncrypt's key handling exactly. A change to one must be made to the other, or
        ' stored values will not decrypt.
        If (key.StartsWith("AES:")) Then
            'same key and vector (only for this use)
            Dim pass = key.Substring(4)
            Return Utility.CryptUtility.DecryptAES(str, pass, pass)
        Else
            'to avoid use of short keys
            key += "GARDEFEN"
            Return Utility.CryptUtility.Decrypt(str, key)
        End If
    End Function

#End Region

#Region " Regex based Sanitize "

    ''' <summary>
    ''' Trims the input before anything else, so an all-space string yields "" for every format.
    ''' Format names are matched ignoring case. A blank format returns the trimmed text, and an
    ''' unknown format throws.
    ''' </summary>
    <System.ComponentModel.Description("Sanitize a string trimming extra spaces and using formatting templates, (format=UCASE|LCASE|TCASE|1CASE|NUMBER|DATE|TIME|FILE|VAR)")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function StrSanitize(ByVal str As String, ByVal format As String) As String
        str = Trim(str)
        If str = "" Then Return ""
        Select Case format.ToUpperInvariant
            Case "UCASE"
                Return str.ToUpper
            Case "LCASE"
                Return str.ToLower
            Case "TCASE"
                Return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(str)
            Case "1CASE"
                ' Upper-cases only the first character and leaves the rest as typed: "hello World"
                ' gives "Hello World".
                Return str.Substring(0, 1).ToUpper + str.Substring(1)
            Case "NUMBER"
                ' Removes every non-digit: "12-3a" gives "123".
                Dim rgx As New Regex("\D")
                Return rgx.Replace(str, String.Empty)
            Case "DATE"
                ' Every non-digit becomes "/", and one pass of Replace then halves doubled
                ' separators, so "1-2" gives "1/2". TIME below works the same way with ":".
                Dim rgx As New Regex("\D")
                str = rgx.Replace(str, "/")
                str = str.Replace("//", "/")
                Return str
            Case "TIME"
                Dim rgx As New Regex("\D")
                str = rgx.Replace(str, ":")
                str = str.Replace("::", ":")
                Return str
            Case "FILE"
                ' Builds a character class from the platform's invalid file-name characters,
                ' escaped so none of them acts as a regex metacharacter, and replaces each one
                ' with "_".
                Dim rgx As New Regex(String.Format("[{0}]", Regex.Escape(New String(Path.GetInvalidFileNameChars()))), RegexOptions.Compiled)
                str = rgx.Replace(str, "_")
                Return str
            Case "VAR"
                ' Starts from the FILE result, then maps + - ^ { } and spaces to "_" and collapses
                ' "__" pairs in two passes. An "N" is prefixed when the first character is
                ' numeric, so the name cannot start with a digit. Example: "1 a+b" gives "N1_a_b".
                str = StrSanitize(str, "FILE")
                str = str.Replace("+", "_").Replace("-", "_").Replace("^", "_").Replace("{", "_").Replace("}", "_")
                str = str.Replace(" ", "_").Replace("__", "_").Replace("__", "_")
                If StrIsNumeric(str.Substring(0, 1)) Then
                    str = "N" + str
                End If
                Return str
            Case "XMLTRIM"
                ' Removes every carriage return, line feed and tab anywhere in the text, not only
                ' at the ends.
                str = str.Trim.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "")
                Return str
            Case ""
                Return str
            Case Else
                Throw New System.Exception("StrSanitize: Unknown format: " + format)
        End Select
    End Function

#End Region

#Region " Replace In Items Functions "

    ''' <summary>
    ''' Works in place. A base value whose text contains oldValue, ignoring case, is overwritten
    ''' through CopyFrom with the replaced string, while lists and structures recurse into each
    ''' element. The caller's value is therefore changed as well as returned. Base values without a
    ''' match are left untouched and keep their original type. A failed CopyFrom raises its message
    ''' as an exception. Example: "Abc" with "a" to "x" becomes "xbc".
    ''' </summary>
    <System.ComponentModel.Description("Replaces all occurrences of a specified String in all items of the table, list, or structured input data (Case insensitive).")> _
    <System.ComponentModel.Category("String/Manipulation")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function StrReplaceOnItems(ByVal items As RDFoundationModel.FMValue, ByVal oldValue As String, ByVal newValue As String, ByVal env As RDFoundationModel.FMRuntimeEnv) As RDFoundationModel.FMValue

        Dim sEnv As GardeFen.Configurator.RDFoundationModel.FMSemanticEnv = env.GetSemanticEnv
        Dim ri As GardeFen.Configurator.RDAppContext.ResultItem = GardeFen.Configurator.RDAppContext.ResultItem.Ok

        Select Case items.SubType
            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.base
                Dim txt As String = items.ToString()
                ' The pre-check avoids turning a non-matching value, a number for instance, into a
                ' string.
                If txt.IndexOf(oldValue, 0, System.StringComparison.InvariantCultureIgnoreCase) > -1 Then
                    Dim rep As String = Replace(txt, oldValue, newValue, 1, -1, CompareMethod.Text)
                    items.CopyFrom(RDFoundationModel.FMValue.NewString(rep), sEnv, ri)
                    If (ri.IsFail) Then Throw New System.Exception(ri.Msg)
                End If

            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.list
                For Each it As RDFoundationModel.FMValue In items.List.AllValues
                    ' The recursive call alters the element in place and returns it, and CopyFrom
                    ' then writes that result back into the same element.
                    it.CopyFrom(StrReplaceOnItems(it, oldValue, newValue, env), sEnv, ri)
                    If (ri.IsFail) Then Throw New System.Exception(ri.Msg)
                Next

            Case RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structure
                For Each item As RDFoundationModel.FMValue In items.Structure.AllFieldValues
                    item.CopyFrom(StrReplaceOnItems(item, oldValue, newValue, env), sEnv, ri)
                    If (ri.IsFail) Then Throw New System.Exception(ri.Msg)
                Next
        End Select

        Return items

    End Function

#End Region

End Class
