' Shared string testing and manipulation functions, each tagged with a category, a description and
' a license level attribute, and each taking and returning plain values. Most functions turn a
' Nothing input into "" before calling .NET String methods, and several pass straight through to
' VBNetUtility helpers. IsRegExpMatch and IsLike each keep a Static Hashtable of built Regex
' objects keyed by the pattern text. That cache is shared by every call of that function and
' outlives any single call. Option Compare Text makes =, <>, Select Case and Like comparisons in
' this file case-insensitive unless a call names CompareMethod.Binary.
Option Compare Text

Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Text

Partial Public Class RDBasicFunctions

#Region "Strings manipulation"

#Region "Strings testing"

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Compare two strings case sensitive"),
    LicenseLevelAttribute(EnumLicenseLevel.Standard)>
    Public Shared Function IsSameStringCS(ByVal strA As String, ByVal strB As String) As Boolean
        ' CompareMethod.Binary overrides Option Compare Text, so "Abc" against "abc" gives False;
        ' StrComp treats Nothing like "".
        If StrComp(strA, strB, CompareMethod.Binary) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Check if string satisfies a standard Dot.Net regular expression"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function IsRegExpMatch(ByVal str As String, ByVal regexp As String) As Boolean
        ' Static, so one table serves every call for the life of the process; each distinct
        ' pattern text is built into a Regex once and reused, and entries are never removed.
        Static hshreg As New Hashtable
        Dim reg As Regex

        If Not hshreg.ContainsKey(regexp) Then
            ' IgnoreCase makes matching case-insensitive and Singleline lets "." also match
            ' newlines.
            reg = New Regex(regexp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            hshreg.Add(regexp, reg)
        Else
            reg = hshreg.Item(regexp)
        End If

        Return reg.IsMatch(str)

    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Extract data from string using a regular expression, use index=0 for first match (example: Document-R10-ITA.pdf and '-R(\d+)', will return 10. Use index=-1 for all matches"),
    LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function StrExtractByRegExp(ByVal str As String, ByVal regexp As String, ByVal index As Integer) As String
        Dim reg As Regex
        Dim strregexp As String

        strregexp = regexp
        ' The Regex is rebuilt on every call; unlike IsRegExpMatch, nothing is cached.
        reg = New Regex(strregexp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Dim matches As MatchCollection = reg.Matches(str)

        ' For index 0 with no matches, Count 0 <= 0 returns ""; index -1 never satisfies this
        ' test, so it falls through to the all-matches branch.
        If matches.Count <= index Then Return ""

        If index = -1 Then
            Dim mm As Match
            Dim lst As New List(Of String)
            For Each mm In matches
                ' Only capture group 1 is collected; a pattern without a group yields "" for each
                ' match because Groups(1) then does not succeed.
                lst.Add(mm.Groups(1).Value)
            Next
            ' Example: "A-R10-B-R12" with "-R(\d+)" gives "10|12"; with no matches the list is
            ' empty and the result is "".
            Return String.Join("|", lst.ToArray)
        Else
            Return matches(index).Groups(1).Value
        End If

    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Check if string satisfies a simplified case insensitive regexp (wildcard accepted: @#?*|^, @=alpha, #=digit, ?=char, *=any, |=or, ^=not)"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function IsLike(ByVal str As String, ByVal regexp As String) As Boolean
        ' Cache of built patterns, left as Nothing until the first call creates it below.
        Static hshcache As Hashtable
        ' Regex metacharacters to escape; "\" comes first so the backslashes added for later keys
        ' are not escaped again.
        Static refcache As New List(Of String)({"\", ".", "+", "[", "^", "]", "$", "(", ")", "{", "}", "=", "!", "<", ">", "|", ":", "-"})
        Dim reg As Regex

        ' Alternatives are handled before negation, so "^a|b" means (not a) or b; empty pieces
        ' from "a||b" are skipped, and each piece recurses, so a piece can itself start with "^".
        If regexp.Contains("|") Then
            For Each rexp In regexp.Split("|"c)
                If rexp = "" Then Continue For
                If IsLike(str, rexp) Then Return True
            Next
            Return False
        ElseIf regexp.StartsWith("^") Then
            ' Only a leading "^" negates; "^" alone tests the empty pattern, which becomes "^$",
            ' so any non-empty str gives True.
            Return Not IsLike(str, regexp.Substring(1))
        End If

        ' When the cache reaches 1022 entries it is replaced whole with a new table of capacity
        ' 1024 instead of dropping single entries.
        If hshcache Is Nothing OrElse hshcache.Count >= 1022 Then
            hshcache = New Hashtable(1024)
        End If

        If Not hshcache.ContainsKey(regexp) Then
            ' Wildcard to regex translation. Example: "AB#*" has nothing to escape, gains a
            ' leading "^" but no trailing "$" since it ends with "*", and becomes "^AB[0-9].*",
            ' which matches "ab5xyz". "A.B" becomes "^A\.B$".
            Dim sb As New StringBuilder(regexp, regexp.Length * 2)
            For Each key As String In refcache
                sb.Replace(key, "\" & key)
            Next
            ' Anchors are added after escaping so they stay live; a pattern starting or ending
            ' with "*" is left open on that side.
            If Not regexp.StartsWith("*") Then sb.Insert(0, "^")
            If Not regexp.EndsWith("*") Then sb.Append("$")
            sb.Replace("?", ".").Replace("*", ".*")
            ' "@" becomes any non-digit character, not strictly a letter; "[0-9]" is inserted
            ' after escaping, so its "-" stays a range.
            sb.Replace("#", "[0-9]").Replace("@", "[^0-9]")
            reg = New Regex(sb.ToString, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            hshcache.Add(regexp, reg)
        Else
            reg = hshcache.Item(regexp)
        End If

        Return reg.IsMatch(str)

    End Function

    <CategoryAttribute("String/Testing"), _
     System.ComponentModel.Description("Split a long text file into parts matching regular expression, Options: (TOKENIZE)(MATCHES)"), _
     LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function SplitByRegExp(ByVal str As String, ByVal regexp As String, Optional ByVal options As String = "") As String()

        ' Exactly one of the two flags can be set, because options is matched as a whole string.
        Dim bTok As Boolean = False
        Dim bMatch As Boolean = False

        If options <> "" Then
            ' Under Option Compare Text, "(tokenize)" is accepted too, but a combined
            ' "(TOKENIZE)(MATCHES)" falls into Case Else and throws.
            Select Case options
                Case "(TOKENIZE)"
                    bTok = True
                Case "(MATCHES)"
                    bMatch = True
                Case Else
                    Throw New ArgumentException("SplitByRegExp: Valid options are: (TOKENIZE),(MATCHES)")
            End Select
        End If

        Dim strregexp As String = regexp
        ' Multiline, not Singleline: "^" and "$" match at each line start and end, which suits
        ' splitting a text file into sections.
        Dim reg As New Regex(strregexp, RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Dim arrStr As String() = reg.Split(str)

        Dim cidx As Integer = 0
        ' With no option the plain Regex.Split pieces are returned.
        If Not bTok And Not bMatch Then Return arrStr

        Dim lstMatches As MatchCollection = reg.Matches(str)

        Dim lstRet As New List(Of String)
        ' TOKENIZE interleaves the piece before each match with the match itself; MATCHES keeps
        ' only the matches. Example: "a1b2c" with "\d" gives a,1,b,2,c for TOKENIZE and 1,2 for
        ' MATCHES.
        For Each m As Match In lstMatches
            If bTok Then
                lstRet.Add(arrStr(cidx))
                cidx += 1
            End If
            ' Always true at this point, since the no-option case returned above.
            If bTok Or bMatch Then lstRet.Add(m.Value)
        Next
        If bTok Then
            ' Appends the pieces left after the last match, such as the trailing "c" in the
            ' example above.
            Do While cidx <= UBound(arrStr)
                lstRet.Add(arrStr(cidx))
                cidx += 1
            Loop
        End If

        Return lstRet.ToArray

    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Verify if a string contains a numeric value"),
    LicenseLevelAttribute(EnumLicenseLevel.Standard)>
    Public Shared Function StrIsNumeric(ByVal value As String) As Boolean
        Return GardeFen.VisualBasic.Utility.VBNetUtility.IsNumeric(value)
    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Verify if a substring start with another shorter string case insensitive"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrStartWith(ByVal longstr As String, ByVal shortstr As String) As Boolean
        ' An empty shortstr gives True; the comparison ignores case using invariant culture rules.
        Return longstr.StartsWith(shortstr, StringComparison.InvariantCultureIgnoreCase)
    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Verify if a substring ends with another shorter string case insensitive"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrEndsWith(ByVal longstr As String, ByVal shortstr As String) As Boolean
        Return longstr.EndsWith(shortstr, StringComparison.InvariantCultureIgnoreCase)
    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Verify if a substring tag is contained case insensitive"),
    LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function IsTagInString(ByVal str As String, ByVal tag As String) As Boolean
        Return GardeFen.VisualBasic.Utility.VBNetUtility.IsTagInString(str, tag)
    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Decode 'xxxx' content from a string tag in the format (MYTAG=xxxx), where tag param = '(MYTAG='"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function DecodeTagStr(ByVal str As String, ByVal tag As String) As String

        Dim ret As String = ""
        ' The result is "" whenever the helper reports failure, whatever it left in ret.
        If GardeFen.VisualBasic.Utility.VBNetUtility.DecodeTagInString(str, tag, ret) Then
            Return ret
        End If

        Return ""

    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Decode 'nnnn' numeric content from a string tag in the format (MYTAG=nnnn), where tag param = '(MYTAG='"),
    LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function DecodeTagNum(ByVal str As String, ByVal tag As String) As Double

        Dim ret As Double

        ' A missing or unparsable tag returns 0.0, the same as a tag whose value is 0.
        If GardeFen.VisualBasic.Utility.VBNetUtility.DecodeTagInStringDbl(str, tag, ret) Then
            Return ret
        End If

        Return 0.0

    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Return the number of occurrences of the given char into string"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function CountChars(ByVal str As String, ByVal chr As String) As Integer
        Dim c As Char
        ' Len of Nothing is 0, so both Nothing and "" count as zero occurrences instead of
        ' throwing.
        If Len(chr) = 0 Then Return 0
        If Len(chr) > 1 Then Throw New Exception("'chr' parameter must contain a single character.")
        c = chr.ToCharArray()(0)
        Return GardeFen.VisualBasic.Utility.VBNetUtility.CountChars(str, c)
    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Get a parameter value from a delimited parameter list (Par1=Val1,....,ParN=ValN), Empty separator will use ',' comma"),
    LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function GetParamValue(ParamList As String, Name As String, Sep As String) As String
        Dim arrPar As String()
        ' VB Split breaks ParamList on the whole Sep string, which may be longer than one
        ' character.
        If Sep = "" Then Sep = ","
        arrPar = Split(ParamList, Sep)
        For Each par As String In arrPar
            If par.Contains("=") Then
                ' Name is a Like pattern, so "*", "?", "#" and brackets work as wildcards, and the
                ' match ignores case. Entries are not trimmed, so in "A=1, B=2" the entry " B"
                ' does not match "B".
                If par.Split("="c)(0).ToLowerInvariant Like Name.ToLowerInvariant Then
                    ' Returns the text between the first and second "=", so "A=x=y" gives "x"; the
                    ' first matching entry wins. Example: ("Par1=Val1,Par2=Val2", "par2", "")
                    ' gives "Val2".
                    Return par.Split("="c)(1)
                End If
            End If
        Next
        Return ""
    End Function

    <CategoryAttribute("String/Testing"),
    System.ComponentModel.Description("Return a structured representation of the given string, partitioning the value using length and delimiter."),
    LicenseLevelAttribute(EnumLicenseLevel.Pro)>
    Public Shared Function GetStructuredName(name As String, partitionLenght As Integer, partitionDelimiter As String) As String
        Return GardeFen.VisualBasic.Utility.VBNetUtility.GetStructuredRepoFromFilename(name, partitionLenght, partitionDelimiter)
    End Function

#End Region

#Region "Strings manipulation"

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Extract a substring that have two char separator as boundaries"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrBetweenChars(ByVal str As String, ByVal FromChar As String, ByVal ToChar As String) As String
        Return ExtractStrBetweenChars(str, FromChar, ToChar)
    End Function

    <CategoryAttribute("String/Testing"), _
    System.ComponentModel.Description("Extract a substring before and after two char separator as boundaries"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrOutsideChars(ByVal str As String, ByVal FromChar As String, ByVal ToChar As String) As String
        Return ExtractStrOutsideChars(str, FromChar, ToChar)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Inserts a specified instance of String at a specified index position in strA."), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrInsert(ByVal strA As String, ByVal value As String, ByVal startIndex As Integer) As String
        ' Only value is defaulted; strA must not be Nothing, and startIndex must be within
        ' 0..strA.Length or String.Insert throws.
        If value Is Nothing Then value = ""
        Return strA.Insert(startIndex, value)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Removes characters from strA given a start index an a char count."), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrDelete(ByVal strA As String, ByVal startIndex As Integer, ByVal count As Integer) As String
        Return strA.Remove(startIndex, count)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Replaces all occurrences of a specified String in strA with another specified String (Case sensitive)."), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrReplaceCS(ByVal strA As String, ByVal oldValue As String, ByVal newValue As String) As String
        If strA Is Nothing Then strA = ""
        ' Ordinal, case-sensitive replacement; String.Replace throws on an empty oldValue.
        Return strA.Replace(oldValue, newValue)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Replaces all occurrences of a specified String in strA, with another specified String (Case insensitive)."), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrReplace(ByVal strA As String, ByVal oldValue As String, ByVal newValue As String) As String
        If strA Is Nothing Then strA = ""
        ' VB Replace with start 1, count -1 and CompareMethod.Text replaces every occurrence
        ' regardless of case.
        Return Replace(strA, oldValue, newValue, 1, -1, CompareMethod.Text)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Replaces strA chars from a given index position overwriting contents."), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrReplaceAt(ByVal strA As String, ByVal chars As String, ByVal startIndex As Integer) As String
        If strA Is Nothing Then strA = ""
        ' Writes chars over strA starting at startIndex and keeps whatever lies past the
        ' overwritten span.
        If chars = "" Then Return strA
        ' Pads with spaces when writing past the end. Example: ("abc", "XY", 5) pads to "abc  "
        ' and gives "abc  XY"; ("abcdef", "XY", 1) gives "aXYdef".
        If startIndex > strA.Length - 1 Then strA = strA.PadRight(startIndex)
        Dim ret As String = strA.Substring(0, startIndex) & chars
        If startIndex + chars.Length < strA.Length Then ret &= strA.Substring(startIndex + chars.Length)
        Return ret
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Converts the specified string to uppercase."), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrToUpper(ByVal strA As String) As String
        If strA Is Nothing Then strA = ""
        ' String.ToUpper follows the current culture's casing rules.
        Return strA.ToUpper
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Converts the specified string to lowercase."), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrToLower(ByVal strA As String) As String
        If strA Is Nothing Then strA = ""
        Return strA.ToLower
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Ensure strA is ""DoubleQuoted"""), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function AddQuote(ByVal strA As String) As String
        Return GardeFen.VisualBasic.Utility.VBNetUtility.StringUtil.AddQuote(strA)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Ensure strA is NOT ""DoubleQuoted"""), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function RemoveQuote(ByVal strA As String) As String
        Return GardeFen.VisualBasic.Utility.VBNetUtility.StringUtil.RemoveQuote(strA)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Truncate strA to maximum available length adding trailing chars if needed"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrTruncWithTrail(ByVal strA As String, maxlen As Integer, trail As String) As String
        Return GardeFen.VisualBasic.Utility.VBNetUtility.StringUtil.TruncateLen(strA, maxlen, trail)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves a substring from text, use -1 as length to return all characters from startIndex"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrSubString(ByVal strA As String, ByVal startIndex As Integer, ByVal length As Integer) As String
        If strA Is Nothing Then strA = ""
        ' A start at or past the end gives "" instead of an exception.
        If startIndex >= strA.Length Then Return ""
        If length < 0 Then Return strA.Substring(startIndex)
        Try
            ' A length running past the end makes Substring throw, and the catch returns the rest
            ' instead. Example: ("Hello", 3, 10) gives "lo".
            Return strA.Substring(startIndex, length)
        Catch ex As Exception
            Return strA.Substring(startIndex)
        End Try
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves the beginning from a string"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrLeft(ByVal strA As String, ByVal length As Integer) As String
        If strA Is Nothing Then strA = ""
        ' A length at or above the string length returns the whole string. Example:
        ' StrLeft("Hello", 2) gives "He".
        If strA.Length <= length Then Return strA
        Return strA.Substring(0, length)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves the tail from a string"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrRight(ByVal strA As String, ByVal length As Integer) As String
        If strA Is Nothing Then strA = ""
        If strA.Length <= length Then Return strA
        ' Example: ("Hello", 2) gives "lo".
        Return strA.Substring(strA.Length - length)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves the substring from indicated position to end"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrFromPos(ByVal strA As String, ByVal pos As Integer) As String
        If strA Is Nothing Then strA = ""
        ' A pos equal to the length passes this test and Substring returns "".
        If strA.Length < pos Then Return ""
        Return strA.Substring(pos)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves the substring between indicated positions by index"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function StrFromToIdx(ByVal strA As String, ByVal posFrom As Integer, ByVal posTo As Integer) As String
        If strA Is Nothing Then strA = ""
        ' posTo is inclusive, so ("Hello", 1, 3) gives "ell"; a posTo past the end falls into the
        ' catch and returns everything from posFrom.
        If strA.Length <= posFrom Then Return ""
        If posTo < posFrom Then Throw New Exception("StrFromToIdx: posTo must not be lower than posFrom")
        Dim ret As String
        Try
            ret = strA.Substring(posFrom, posTo - posFrom + 1)
        Catch ex As Exception
            ret = strA.Substring(posFrom)
        End Try
        Return ret
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Retrieves the character at the given pos from string"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function CharAt(ByVal strA As String, ByVal pos As Integer) As String
        If strA Is Nothing Then strA = ""
        ' Returns a one-character string, or "" past the end.
        If strA.Length <= pos Then Return ""
        Return strA.Substring(pos, 1)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Truncate extra spaces at beginning/end of string"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function Trim(ByVal str As String) As String
        If str Is Nothing Then str = ""
        ' New Char(0) {} is a one-element array holding the NUL character, so NULs are trimmed
        ' from both ends first and then whitespace. Example: NUL & " abc " & NUL gives "abc".
        Return str.Trim(New Char(0) {}).Trim
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Remove the head of a string if matches to a given substring"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StripHead(ByVal str As String, ByVal strHead As String) As String
        If str Is Nothing Then Return ""
        ' Case-insensitive test; the removed prefix has the length of strHead.
        If str.StartsWith(strHead, StringComparison.InvariantCultureIgnoreCase) Then
            Return str.Substring(Len(strHead))
        Else
            Return str
        End If
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Remove the tail of a string if matches to a given substring, willcard * and ? are accepted"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StripTail(ByVal str As String, ByVal strTail As String) As String
        Dim tr As String
        If str Is Nothing Then Return ""
        ' Wildcard mode tries tails from one character up to the whole string and strips the first
        ' that matches, so the shortest matching tail goes. Example: ("file_v2.txt", "_v*") strips
        ' "_v2.txt" and gives "file"; "*" alone removes just the last character.
        If strTail.Contains("*") Or strTail.Contains("?") Then
            For i As Integer = 1 To str.Length
                tr = str.Substring(str.Length - i).ToLowerInvariant
                If tr Like strTail.ToLowerInvariant Then
                    Return str.Substring(0, str.Length - i)
                End If
            Next
            Return str
        End If
        ' Literal mode compares both sides in invariant lower case, so the tail is matched
        ' regardless of case.
        If str.ToLowerInvariant.EndsWith(strTail.ToLowerInvariant) Then
            Return str.Substring(0, Len(str) - Len(strTail))
        Else
            Return str
        End If
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Cancatenate a string using a given separator"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrConcat(ByVal PrevStr As String, ByVal Sep As String, ByVal ConcStr As String) As String
        ' Len treats Nothing and "" alike, so the first item gets no leading separator: ("", ",",
        ' "a") gives "a", then ("a", ",", "b") gives "a,b".
        If Len(PrevStr) = 0 Then
            Return ConcStr
        Else
            Return PrevStr & Sep & ConcStr
        End If
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Return the string part on the right of a given matching substring"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrAfter(ByVal str As String, ByVal strKey As String) As String
        If str Is Nothing Then Return ""
        ' The first case-insensitive occurrence is used; a missing key gives "", not the whole
        ' string, and an empty key is found at 0, so the whole string is returned.
        Dim idx As Integer = str.IndexOf(strKey, StringComparison.InvariantCultureIgnoreCase)
        If idx < 0 Then Return ""
        Return str.Substring(idx + Len(strKey))
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Return the string part on the left of a given matching substring"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrBefore(ByVal str As String, ByVal strKey As String) As String
        If str Is Nothing Then Return ""
        Dim idx As Integer = str.IndexOf(strKey, StringComparison.InvariantCultureIgnoreCase)
        If idx < 0 Then Return ""
        ' Text before the first case-insensitive occurrence; a missing key gives "".
        Return str.Substring(0, idx)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Return a reduced string trimming up to the specified number of lines at the end, use it for big log files"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrLastLines(ByVal str As String, ByVal lines As Integer) As String
        Dim pos As Integer
        Dim nl As Integer
        If str Is Nothing Then Return ""
        If lines <= 0 Then Return ""
        pos = str.Length - 1
        ' Walks backwards from one CRLF to the previous one, counting each as a line, until enough
        ' are found or none is left (pos becomes -1); nl starts at 0.
        Do While pos >= 0 AndAlso nl < lines
            pos = str.LastIndexOf(vbCrLf, pos)
            nl += 1
        Loop
        ' Returns the whole string when there are too few line breaks or the only one left is at
        ' position 0.
        If pos <= 0 Then Return str
        Return str.Substring(pos + 2)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Add padding characters to left until the given string size is reached"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function PadLeft(value As String, chr As String, length As Integer) As String
        If chr = "" Then Throw New Exception("Padding char is empty")
        ' Only the first character of chr is used; a length at or below the current length returns
        ' value unchanged. Example: ("7", "0", 3) gives "007".
        Return value.PadLeft(length, chr(0))
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Add padding characters to right until the given string size is reached"), _
    LicenseLevelAttribute(EnumLicenseLevel.Standard)> _
    Public Shared Function PadRight(value As String, chr As String, length As Integer) As String
        If chr = "" Then Throw New Exception("Padding char is empty")
        Return value.PadRight(length, chr(0))
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Return a padding string of fixed length containing the given char"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrPad(chr As String, length As Integer) As String
        Dim ret As String

        ' A Nothing chr equals "" under VB comparison, so it also raises this exception.
        If chr = "" Then Throw New Exception("Padding char is empty")
        ret = ""
        ' Repeats the whole chr string and then cuts it to length, so multi-character fills work:
        ' ("ab", 5) gives "ababa"; length 0 gives "".
        While ret.Length < length
            ret &= chr
        End While
        Return ret.Substring(0, length)

    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Return a padding string of fixed length containing spaces"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrSpace(ByVal length As Integer) As String
        Return Space(length)
    End Function

    <CategoryAttribute("String/Manipulation"), _
    System.ComponentModel.Description("Increment the string value by one numerically, 00,01,...09,10,11,.. (ForceAlphaNum=True for Alphanumeric increment 1,2,..,9,A,B...,Z,1A,1B,..)"), _
    LicenseLevelAttribute(EnumLicenseLevel.Pro)> _
    Public Shared Function StrIncrement(ByVal value As String, ByVal ForceAlphaNum As Boolean) As String
        ' Only picks the mode string passed to StrIncrementEx; all the increment logic lives
        ' there.
        If ForceAlphaNum Then
            Return StrIncrementEx(value, "ALPHANUM")
        Else
            Return StrIncrementEx(value, "NUM")
        End If
    End Function

#End Region
#End Region
End Class
