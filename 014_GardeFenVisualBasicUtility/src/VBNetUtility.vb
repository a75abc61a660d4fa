' Collects process-wide helpers for a desktop or web host: level-filtered debug tracing, exception
' formatting and re-raising, tolerant conversions between strings, numbers, dates and database
' values, parsing of bracketed tags inside strings, path and folder utilities, mapping of local
' paths to UNC names, and simple text-table import. Most helpers are stateless. The debug routines
' share module fields that RD_Output_Debug fills lazily from ApplicationMode.RD_DEBUG_OVERRIDE
' followed by the RD_DEBUG environment variable, and it parses them again only when that override
' changes. Error paths converge on GetExceptionMessage: ErrHandlerRaise always throws, while
' ErrHandler and ApiErrHandler turn the same text into a dialog or a return string. The cached tag
' lookups share one two-level hash table that is emptied as a whole when it fills, and
' GetUniqueNumber and the ExecuteOnlyEvery throttles keep their own module-level state.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Xml.Xsl

''' <summary>
''' Module members are shared across the whole process, so every field below is global state: the
''' debug flags are filled lazily by RD_Output_Debug, and the tag cache is filled by the cached tag
''' lookups.
''' </summary>
Public Module VBNetUtility
    ''' <summary>
    ''' Bool2Str writes these exact words and Str2Bool and IsBoolean accept them, so changing either
    ''' value changes the text form of every boolean written through Bool2Str.
    ''' </summary>
    Public Const S_NO As String = "false"
    Public Const S_YES As String = "true"

    ''' <summary>
    ''' The On/Level pairs for the desktop (RdDebug), web and RAS channels are written by
    ''' RD_Output_Debug when it parses the debug settings; a message passes only if its channel is
    ''' on and its level is not above that channel's level.
    ''' </summary>
    Public RdDebugOn As Boolean
    Public RdDebugLevel As Integer
    Public WebDebugOn As Boolean
    Public WebDebugLevel As Integer
    Public RasDebugOn As Boolean
    Public RasDebugLevel As Integer
    ''' <summary>
    ''' FileDebugOn, MemDebugOn and MsgDebugOn add a log-file line, a working-set prefix and a
    ''' message box to each emitted message; only the free-form tag parsing and the AUTO prompt set
    ''' them.
    ''' </summary>
    Public FileDebugOn As Boolean
    Public MemDebugOn As Boolean
    Public MsgDebugOn As Boolean
    ''' <summary>
    ''' Once True, RD_Output_Debug skips parsing; it is cleared again only when the snapshot below
    ''' no longer equals ApplicationMode.RD_DEBUG_OVERRIDE.
    ''' </summary>
    Public EnvReaded As Boolean
    ''' <summary>
    ''' Snapshot of ApplicationMode.RD_DEBUG_OVERRIDE taken at the last parse; comparing it on every
    ''' debug call is how a later SetWebDebugLevel or SetRasDebugLevel takes effect.
    ''' </summary>
    Public RdDebugOverride As String
    Public RD_DEBUG_OVERRIDE As String = ""

    ''' <summary>
    ''' Predefined registry root handle that GetUNCPath passes to RegOpenKey to reach the
    ''' machine-wide share list.
    ''' </summary>
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002

    ''' <summary>
    ''' Ansi entry point, so the string is marshalled as single-byte text; OutputDebugString below
    ''' catches the load failures raised where kernel32 cannot be found.
    ''' </summary>
    Private Declare Sub OutputDebugStringA Lib "kernel32" (ByVal lpOutputString As String)

    ''' <summary>
    ''' Sends the text to the debugger; where kernel32 is missing (Mono), to the managed debugger log.
    ''' </summary>
    Public Sub OutputDebugString(ByVal lpOutputString As String)
        Try
            OutputDebugStringA(lpOutputString)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            ' Debugger.Log writes the text as given, hence the appended LF; level 0 and no
            ' category leave the entry uncategorised.
            Debugger.Log(0, Nothing, lpOutputString & vbLf)
        End Try
    End Sub

    ''' <summary>
    ''' The registry, computer-name and network-connection imports use 32-bit Integer handles and
    ''' Ansi aliases; string parameters passed ByVal are written in place by the API, so GetUNCPath
    ''' pre-fills them with null characters up to the length it reports.
    ''' </summary>
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegEnumKey Lib "advapi32.dll" Alias "RegEnumKeyA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByVal cbName As Integer) As Integer
    Private Declare Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegOpenKey Lib "advapi32.dll" Alias "RegOpenKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Private Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer

    Public Class ApplicationMode
        ''' <summary>
        ''' Shared for the whole process; once SetApplicationModeToWeb has run, ErrHandler throws
        ''' instead of showing dialogs.
        ''' </summary>
        Private Shared m_IS_WEB As Boolean = False
        ''' <summary>
        ''' Holds at most one override at a time: SetWebDebugLevel, SetRasDebugLevel and the
        ''' property setter all replace it, so setting RAS after WEB drops the WEB part.
        ''' </summary>
        Private Shared m_RD_DEBUG_OVERRIDE As String = ""

        Public Shared Function IsWeb() As Boolean
            Return m_IS_WEB
        End Function

        ''' <summary>
        ''' One-way switch: nothing in this module sets it back to False.
        ''' </summary>
        Public Shared Sub SetApplicationModeToWeb()
            m_IS_WEB = True
        End Sub

        ''' <summary>
        ''' Builds the tag syntax RD_Output_Debug parses: 3 gives (WEB=3), which enables the web
        ''' channel up to level 3; 0 or a negative level clears the override.
        ''' </summary>
        Public Shared Sub SetWebDebugLevel(ByVal DebugLevel As Integer)
            If DebugLevel <= 0 Then
                m_RD_DEBUG_OVERRIDE = ""
            Else
                m_RD_DEBUG_OVERRIDE = "(WEB=" & DebugLevel & ")"
            End If
        End Sub

        ''' <summary>
        ''' Same as SetWebDebugLevel for the RAS channel: 2 gives (RAS=2).
        ''' </summary>
        Public Shared Sub SetRasDebugLevel(ByVal DebugLevel As Integer)
            If DebugLevel <= 0 Then
                m_RD_DEBUG_OVERRIDE = ""
            Else
                m_RD_DEBUG_OVERRIDE = "(RAS=" & DebugLevel & ")"
            End If
        End Sub

        ''' <summary>
        ''' Text set here is placed before the RD_DEBUG environment value and parsed together with
        ''' it, so (RDC=2) here plus RD_DEBUG=FILE gives desktop level 2 with file logging.
        ''' </summary>
        Public Shared Property RD_DEBUG_OVERRIDE() As String
            Get
                Return m_RD_DEBUG_OVERRIDE
            End Get
            Set(ByVal Value As String)
                m_RD_DEBUG_OVERRIDE = Value
            End Set
        End Property
    End Class

    Public Class ThreadExceptionHandler

        ''' <summary>
        ''' The signature matches Application.ThreadException, so this can be attached as that
        ''' event's handler; Abort exits, while Retry and Ignore both just return and let the
        ''' message loop continue.
        ''' </summary>
        Public Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
            Try
                ' Exit the program if the user clicks Abort.
                Dim result As DialogResult = ShowThreadExceptionDialog(e.Exception)
                If result = DialogResult.Abort Then
                    Application.[Exit]()
                End If
            Catch
                ' If showing the detailed dialog fails, a bare message is tried, and the Finally
                ' makes the application exit even if that box fails too.
                Try
                    MessageBox.Show("Fatal Error", "Fatal Error", MessageBoxButtons.OK, MessageBoxIcon.[Stop])
                Finally
                    Application.[Exit]()
                End Try
            End Try
        End Sub

        ' Creates the error message and displays it.
        Private Shared Function ShowThreadExceptionDialog(ByVal ex As Exception) As DialogResult
            ' Layout: message, exception type name and stack trace, each block separated by a
            ' blank line; the AbortRetryIgnore choice is returned to the handler.
            Dim errorMsg As String = "Unhandled Exception:" & ControlChars.CrLf & ControlChars.CrLf
            errorMsg = errorMsg & ex.Message & ControlChars.CrLf & ControlChars.CrLf
            errorMsg = errorMsg & ex.[GetType]().ToString() & ControlChars.CrLf & ControlChars.CrLf
            errorMsg = errorMsg & "Stack Trace:" & ControlChars.CrLf & ex.StackTrace
            Return MessageBox.Show(errorMsg, "Application Error", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.[Stop])
        End Function
    End Class

    ''' <summary>
    ''' Carries a numeric Id next to the message; ErrHandlerRaise rethrows it untouched and
    ''' GetExceptionMessage returns only its Message, so its text never gets a location prefix.
    ''' </summary>
    Public Class RDExecException
        Inherits ApplicationException
        Public Enum ExceptionId
            ''' <summary>
            ''' UnknownException, the first member and the only one without a value, is 0; the
            ''' others have explicit numbers, so reordering the members does not change them.
            ''' </summary>
            UnknownException
            MaxNumberOfUsersException = 1001
            GenericLicensingException = 1008
            GenericLibraryException = 1010
            GenericExecutingException = 1099
            SafeInternalError = 1098
            GenericAritmeticException = 1199
        End Enum

        ''' <summary>
        ''' Stays UnknownException when the message-only constructor is used.
        ''' </summary>
        Public Id As ExceptionId = ExceptionId.UnknownException

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub

        Public Sub New(ByVal Id As ExceptionId, ByVal Message As String)
            MyBase.New(Message)
            Me.Id = Id
        End Sub

        Public Sub New(ByVal Id As ExceptionId, ByVal ex As Exception)
            ' Copies the message and the inner exception of ex instead of wrapping ex itself, so
            ' ex's own type and stack trace are not kept in the chain.
            MyBase.New(ex.Message, ex.InnerException)
            Me.Id = Id
        End Sub

        Public Sub New(ByVal Id As ExceptionId, ByVal Message As String, ByVal innerException As Exception)
            MyBase.New(Message, innerException)
            Me.Id = Id
        End Sub
    End Class

    ''' <summary>
    ''' Marks a message that already contains the formatted location; GetExceptionMessage recognises
    ''' this exact type and takes the location from the current call stack instead of the
    ''' exception's own trace.
    ''' </summary>
    Public Class TraceException
        Inherits ApplicationException

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    '#########################################################################
    'CONFIGURATOR: Common utility class for string manipulation 
    '#########################################################################
    Public Class StringUtil

        ''' <summary>
        ''' Escapes text for a quoted SQL literal by doubling single quotes; with bExpandWildcard
        ''' the file-style wildcards become LIKE wildcards, so O'Ne*l? gives O''Ne%l_.
        ''' </summary>
        Public Shared Function StrSQL(ByVal sQueryStr As String, Optional ByVal bExpandWildcard As Boolean = False) As String
            Dim result As String
            result = sQueryStr

            ' SQL replaciate char "'" by "''"
            result = Replace(result, "'", "''")

            If bExpandWildcard Then
                result = Replace(result, "*", "%")
                result = Replace(result, "?", "_")
            End If
            Return result
        End Function

        Public Shared Function DblSQL(ByVal value As Double, Optional ByVal DecimalPlaces As Integer = 2) As String
            ' Invariant culture writes a dot as the decimal separator whatever the machine
            ' settings are, so the text can be placed straight into SQL.
            Dim current As IFormatProvider = CultureInfo.InvariantCulture
            ' DecimalPlaces 2 gives the pattern 0.00, so 3.14159 becomes 3.14 and 2 becomes 2.00;
            ' with 0 the next line switches to up to six optional decimals, so 2.5 stays 2.5 and 2
            ' stays 2.
            Dim fmt As String = "0." & New String("0"c, DecimalPlaces)
            If DecimalPlaces <= 0 Then
                fmt = "0.######"
            End If
            Return value.ToString(fmt, current)
        End Function

        ''' <summary>
        ''' Replaces replaceLen characters starting at zero-based replacePosition: for abcdef, XY,
        ''' 2, 1 the kept tail is 6-2-1=3 characters, giving ab + XY + def = abXYdef; a span
        ''' reaching past the end keeps no tail.
        ''' </summary>
        Public Shared Function StringReplace(ByVal origString As String, ByVal replaceString As String, ByVal replacePosition As Integer, ByVal replaceLen As Integer) As String
            Dim result As String

            Dim pos As Integer = replacePosition

            ' Substract from POS the len
            Dim reverse_pos As Integer = Len(origString) - replacePosition - replaceLen
            result = ""

            If pos >= 0 Then
                result = origString.Substring(0, pos)
            End If
            result += replaceString

            If reverse_pos > 0 Then
                result += origString.Substring(origString.Length - reverse_pos, reverse_pos)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Inserts at zero-based insertPosition: abc, X, 1 gives a + X + bc; a position equal to
        ''' the length appends, because the tail length is then 0.
        ''' </summary>
        Public Shared Function StringInsertAt(ByVal origString As String, ByVal insertString As String, ByVal insertPosition As Integer) As String
            Dim result As String

            Dim pos As Integer = insertPosition
            result = ""

            If pos >= 0 Then
                result = origString.Substring(0, pos)
            End If
            result += insertString

            If Len(origString) - pos > 0 Then
                result += origString.Substring(pos, Len(origString) - pos)
            End If
            Return result
        End Function

        Public Shared Function StringLeft(ByVal strA As String, ByVal length As Integer) As String
            ' Nothing is treated as empty; a length at or above the string length returns the
            ' whole string.
            If strA Is Nothing Then
                strA = ""
            End If
            If strA.Length > length Then
                Return strA.Substring(0, length)
            Else
                Return strA
            End If
        End Function

        Public Shared Function StringRight(ByVal strA As String, ByVal length As Integer) As String
            ' Keeps the last length characters: abcdef with 2 gives ef; Nothing becomes empty.
            If strA Is Nothing Then
                strA = ""
            End If
            If strA.Length > length Then
                Return strA.Substring(strA.Length - length)
            Else
                Return strA
            End If
        End Function

        Public Shared Function AddQuote(ByVal str As String) As String
            ' Nothing and empty both give a pair of double quotes; otherwise only the missing ends
            ' are added, so abc" becomes "abc", and a lone quote character, which both starts and
            ' ends with a quote, is returned unchanged.
            If str Is Nothing Then
                Return """"""
            End If
            If str = "" Then
                Return """"""
            End If

            If Not str.StartsWith("""") Then
                str = """" & str
            End If
            If Not str.EndsWith("""") Then
                str = str & """"
            End If

            Return str
        End Function

        Public Shared Function IsQuoted(ByVal str As String) As Boolean
            ' In VB comparing Nothing with an empty string is True, so Nothing is rejected here
            ' too; at least two characters are required, and both ends must be the same quote
            ' kind, so "abc' is not quoted.
            If str = "" Then
                Return False
            End If
            If str.Length <= 1 Then
                Return False
            End If
            If str.StartsWith("""") AndAlso str.EndsWith("""") Then
                Return True
            End If
            If str.StartsWith("'") AndAlso str.EndsWith("'") Then
                Return True
            End If
            Return False
        End Function

        Public Shared Function RemoveQuote(ByVal str As String) As String
            ' Strips exactly one matching pair of double or single quotes, so ""x"" becomes "x";
            ' unquoted or mixed-quote text is returned as is.
            If str Is Nothing Then
                Return ""
            End If
            If str = """""" Then
                Return ""
            End If
            If str = "''" Then
                Return ""
            End If
            If str.StartsWith("""") AndAlso str.EndsWith("""") Then
                str = str.Substring(1)
                str = str.Substring(0, str.Length - 1)
                Return str
            End If
            If str.StartsWith("'") AndAlso str.EndsWith("'") Then
                str = str.Substring(1)
                str = str.Substring(0, str.Length - 1)
                Return str
            End If
            Return str
        End Function

        ''' <summary>
        ''' Keeps only the characters that sit between double quotes: outside characters and the
        ''' quote marks become the § marker and are then removed, so ab "cd" ef "g" gives cdg. Any §
        ''' already inside quotes is removed as well.
        ''' </summary>
        Public Shared Function InsideQuote(ByVal str As String) As String
            If str Is Nothing Then
                Return ""
            End If
            Dim strIN As String = ""
            Dim CharList As Char() = str.Trim().ToCharArray()
            Dim InQuote As Boolean = False
            Dim i As Integer
            For i = 0 To CharList.Length - 1
                If Not InQuote Then
                    ' Out of quote
                    If CharList(i) = """"c Then
                        ' enter quote param
                        InQuote = True
                    End If
                    CharList(i) = "§"c
                Else
                    ' Inside quote
                    If CharList(i) = """"c Then
                        ' exit quote param
                        InQuote = False
                        CharList(i) = "§"c
                    End If
                End If
            Next
            strIN = New [String](CharList)
            ' Strip all invalid Char
            strIN = strIN.Replace("§", "")
            Return strIN.Trim()
        End Function

        Public Shared Function HasWillcards(ByVal str As String) As Boolean
            ' True when * or ? appears anywhere; Nothing counts as empty and gives False.
            If str = "" Then
                Return False
            End If
            If str.Contains("*") Then
                Return True
            End If
            If str.Contains("?") Then
                Return True
            End If
            Return False
        End Function

        Public Shared Function TruncateLen(ByVal str As String, ByVal maxlen As Integer, ByVal trunctrail As String) As String
            ' Cuts to maxlen characters and then adds a space and trunctrail, so the result can be
            ' longer than maxlen: abcdef, 3, ... gives abc ...
            If str Is Nothing Then
                Return ""
            End If

            If Len(str) <= maxlen Then
                Return str
            End If
            str = str.Substring(0, maxlen)
            If trunctrail <> "" Then
                str = str & " " & trunctrail
            End If
            Return str
        End Function

        Public Shared Function TrimWithRightEllipsis(ByVal str As String, ByVal maxlen As Integer, ByVal AddCharCount As Boolean) As String
            ' Strings shorter than 6 characters are never cut; longer ones keep maxlen characters
            ' plus ..., and with AddCharCount the original length: abcdefghij, 4, True gives
            ' abcd... (10 chars).
            If str = "" Then
                Return str
            End If
            If str.Length <= maxlen Or str.Length < 6 Then
                Return str
            End If
            Return str.Substring(0, maxlen) & "..." & (If((AddCharCount), " (" & str.Length & " chars)", ""))
        End Function

        ''' <summary>
        ''' Splits at the first sep: key=value on = gives key and value and returns True. Without
        ''' sep the whole text goes to strLeftPart, strRightPart becomes empty and False is
        ''' returned; empty input returns False without touching either output.
        ''' </summary>
        Public Shared Function StringSplit(ByVal str As String, ByVal sep As String, ByRef strLeftPart As String, ByRef strRightPart As String) As Boolean
            Dim Pos As Integer
            Dim Result As Boolean

            If str = "" Then
                Return False
            End If
            Pos = str.IndexOf(sep)
            If Pos < 0 Then
                strLeftPart = str
                strRightPart = ""
                Return Result
            End If

            strLeftPart = str.Substring(0, Pos)
            strRightPart = str.Substring(Pos + Len(sep))
            Result = True

            Return Result
        End Function

        ''' <summary>
        ''' Every character below code 32, tab, CR and LF included, is removed, as is any § already
        ''' present, and the result is trimmed.
        ''' </summary>
        Public Shared Function StringSanitize(ByVal str As String) As String
            Dim strOUT As String = ""
            Dim CharList As Char() = str.ToCharArray()
            Dim i As Integer
            For i = 0 To CharList.Length - 1
                ' Strip all invalid Char
                If Asc(CharList(i)) < 32 Then
                    CharList(i) = "§"c
                End If
            Next
            strOUT = New [String](CharList)
            ' Strip all invalid Char
            strOUT = strOUT.Replace("§", "")
            Return strOUT.Trim()
        End Function

        ''' <summary>
        ''' Turns free text into an identifier-like name: trimmed, prefixed with V_ when its first
        ''' character passes this module's IsNumeric, then each listed punctuation mark becomes an
        ''' underscore. 3 in/out gives V_3_in_out; -x also gets the prefix because - passes
        ''' IsNumeric, ending as V__x.
        ''' </summary>
        Public Shared Function StringVariabilize(ByVal str As String) As String
            If str Is Nothing Then
                Return String.Empty
            End If
            Dim result As String
            'basically all space, tab etc is convert un underscore.
            result = str.Trim()

            If result = "" Then
                ' Empty or whitespace-only input gives the fixed name Void rather than an empty
                ' identifier.
                Return "Void"
            End If

            ' Calls the module's IsNumeric, not the VB runtime one; the Char is widened to a
            ' one-character String.
            If VBNetUtility.IsNumeric(result.Chars(0)) Then
                result = "V_" & result
            End If

            result = result.Replace(" ", "_")
            result = result.Replace(":", "_")
            result = result.Replace("\", "_")
            result = result.Replace("/", "_")
            result = result.Replace("(", "_")
            result = result.Replace(")", "_")
            result = result.Replace("[", "_")
            result = result.Replace("]", "_")
            result = result.Replace("<", "_")
            result = result.Replace(">", "_")
            result = result.Replace("{", "_")
            result = result.Replace("}", "_")
            result = result.Replace(".", "_")
            result = result.Replace("+", "_")
            result = result.Replace("-", "_")
            result = result.Replace("=", "_")
            result = result.Replace("""", "_")
            result = result.Replace("'", "_")

            Return result
        End Function

        'CONFIGURATOR ONLY
        Public Shared Function StringLinearize(ByVal str As String) As String
            ' CRLF pairs become a comma and a space before lone LFs become a space; doing LF first
            ' would leave stray CRs behind. Lone CRs are not changed.
            Dim strOUT As String
            ' Delete all CrLf in String
            strOUT = str.Replace(vbCrLf, ", ")
            ' Delete all only LF in String
            strOUT = strOUT.Replace(vbLf, " ")
            Return strOUT
        End Function

        ''' <summary>
        ''' Looks only at the last character: item3 gives item4, item gives item1, and item9 gives
        ''' item10 because Val of 9 plus 1 is written back as 10; empty input gives 1.
        ''' </summary>
        Public Shared Function StringIncNumTail(ByVal str As String) As String
            Dim strEnd As String
            If str = "" Then
                Return "1"
            End If
            strEnd = str.Substring(str.Length - 1, 1)
            If VBNetUtility.IsNumeric(strEnd) Then
                str = str.Substring(0, str.Length - 1) & VBNetUtility.CSafeStr(Val(strEnd) + 1)
            Else
                str = str & "1"
            End If
            Return str
        End Function

        ''' <summary>
        ''' Appends s to the running list prevPart. With IgnoreIfEmpty empty pieces are skipped, so
        ''' (b, a, ;) gives a;b and (empty, a, ;) gives a. Without it every piece counts, and an
        ''' empty first piece is kept as the bare separator so the list still shows that slot.
        ''' </summary>
        Public Shared Function ConcatWithSep(ByVal s As String, ByVal prevPart As String, ByVal sSep As String, ByVal IgnoreIfEmpty As Boolean) As String
            Dim strRES As String

            If IgnoreIfEmpty Then
                ' if IgnoreIFEmpty than don-add any empty element in the list
                If s = "" Then
                    Return prevPart
                End If
                If prevPart = "" Then
                    Return s
                End If
                strRES = prevPart & sSep & s
            Else
                ' if IgnoreIFEmpty than ad every resulting element to the list
                If prevPart = "" Then
                    If s = "" Then
                        Return sSep
                    Else
                        Return s
                    End If
                Else
                    strRES = prevPart & sSep & s
                End If
            End If
            Return strRES
        End Function

        ''' <summary>
        ''' Defaults to skipping empty pieces.
        ''' </summary>
        Public Shared Function ConcatWithSep(ByVal s As String, ByVal prevPart As String, ByVal sSep As String) As String
            Return ConcatWithSep(s, prevPart, sSep, True)
        End Function

        ''' <summary>
        ''' Defaults to a comma and space separator with empty pieces skipped.
        ''' </summary>
        Public Shared Function ConcatWithSep(ByVal s As String, ByVal prevPart As String) As String
            Return ConcatWithSep(s, prevPart, ", ")
        End Function

        Public Shared Function ConcatWithSep(ByVal s As String(), ByVal sSep As String) As String
            Return ConcatWithSep(s, sSep, True)
        End Function

        ''' <summary>
        ''' Folds the array left to right through the four-argument overload, so each element
        ''' follows the same empty-piece rules.
        ''' </summary>
        Public Shared Function ConcatWithSep(ByVal s As String(), ByVal sSep As String, ByVal IgnoreIfEmpty As Boolean) As String
            Dim str As String
            Dim result As String = ""
            For Each str In s
                result = ConcatWithSep(str, result, sSep, IgnoreIfEmpty)
            Next
            Return result
        End Function

        Public Shared Function FormatTimeSpanToHHMMSS(ByVal ts As TimeSpan) As String
            ' TimeSpan.ToString writes [-][d.]hh:mm:ss[.fffffff], so a day count and fractional
            ' seconds appear when present: 26 hours gives 1.02:00:00.
            Return ts.ToString()
        End Function


        ''' <summary>
        ''' Inserts cBreakChar every idxSplit source characters; with SnapToLastSpace the break
        ''' moves back to the last space seen since the previous break. A § marker is placed first
        ''' and replaced at the end, so any § already in str also becomes a break.
        ''' </summary>
        Public Shared Function StrFormatReturn(ByVal str As String, ByVal idxSplit As Integer, ByVal SnapToLastSpace As Boolean, ByVal BreakChar As String) As String
            Dim result As String

            Dim SPLITCHAR As Char = "§"c
            Dim cBreakChar As String = vbCrLf
            If BreakChar <> "" Then
                cBreakChar = BreakChar
            End If

            ' Put a splitchar every 'idxSplit' character in the sequence
            Dim i As Integer
            Dim LastSpace As Integer = -1
            result = ""
            For Each a As Char In str.ToCharArray()
                ' i is the 1-based count of source characters read so far.
                i += 1
                If SnapToLastSpace Then
                    If a = " "c Then
                        LastSpace = i
                    End If
                End If
                ' Trace for ab cd with idxSplit 4 and snapping on: the space is recorded at i=3;
                ' at i=4 the character c is not a space, so position 3 of result is overwritten
                ' with the marker, giving ab§c and then ab§cd, which ends as ab, a break, cd.
                If i Mod idxSplit = 0 Then
                    ' When the split point itself falls on a space, the space is replaced by the
                    ' marker instead of being copied.
                    If a = " "c Then
                        result = result & SPLITCHAR
                        LastSpace = -1
                        Continue For
                    End If
                    If LastSpace >= 0 Then
                        ' The Mid statement overwrites in place and never replaces more characters
                        ' than the one-character marker holds, so only the recorded space changes.
                        Mid(result, LastSpace, Len(cBreakChar)) = SPLITCHAR
                    Else
                        result = result & SPLITCHAR
                    End If
                    LastSpace = -1
                End If
                result = result & a
            Next

            ' Change all splitChar in CrLf 
            ' following is safer and faster than mid()
            result = result.Replace(SPLITCHAR, cBreakChar)
            Return result
        End Function

        ' CONFIGURATOR ONLY 
        ' ----------------------------------------
        ' strip substring at the end
        ' ----------------------------------------
        Public Shared Function StripAtEnd(ByVal str As String, ByVal endstr As String) As String
            ' Empty or Nothing gives empty; only one trailing occurrence of endstr is removed, so
            ' a.txt.txt with .txt gives a.txt.
            If str = "" Then
                Return ""
            End If
            If str.EndsWith(endstr) Then
                Return str.Substring(0, str.Length - endstr.Length)
            End If
            Return str
        End Function

        ' CONFIGURATOR ONLY 
        ' ----------------------------------------
        ' replace with Char all occurence of separators
        ' keeping in account the quotes
        ' ----------------------------------------
        Public Shared Function TokenizeBySep(ByVal str As String, ByVal SepList As String, ByVal TokenSep As Char) As String
            ' Rewrites every character of SepList found outside double quotes as TokenSep, then
            ' collapses runs of TokenSep. With SepList comma, space and semicolon and TokenSep |,
            ' the text a, b;"c,d" becomes a||b|"c,d" and then a|b|"c,d". The collapsing covers the
            ' whole string, so TokenSep runs inside quotes are shortened too.
            Dim strout As String
            Dim sb As [StringBuilder] = New [StringBuilder](str)
            Dim index As Integer
            Dim curchar As Char
            Dim instring As Boolean

            ' Char-by-char scan
            For index = 0 To sb.Length - 1
                curchar = sb(index)
                If Not instring Then
                    ' Out of quote scan for sep switching to quoted data
                    If curchar = """" Then
                        instring = True
                    Else
                        ' Replace every separator with the token separator
                        If SepList.Contains(curchar) Then
                            sb(index) = TokenSep
                        End If
                    End If
                Else
                    ' In-quote scan for end quote
                    If curchar = """" Then
                        ' single quote
                        If index < sb.Length - 1 Then
                            ' Two quotes in a row inside a quoted part are an escaped quote; VB
                            ' honours the change to the loop variable, so the next pass starts
                            ' after the second quote and the quoted part continues.
                            If sb(index + 1) = """" Then
                                ' second quote: skip next char and stay inside quotes
                                index += 1
                            Else
                                ' Not double quote
                                instring = False
                            End If
                        Else
                            ' End of string
                            instring = False
                        End If
                    End If
                End If
            Next
            strout = sb.ToString()

            ' replace the separators with single one
            Dim olen As Integer
            ' Each Replace pass only halves a run, so it repeats until the length stops shrinking;
            ' a run of four separators needs two shrinking passes.
            Do
                olen = strout.Length
                strout = strout.Replace(TokenSep & TokenSep, CStr(TokenSep))
            Loop While strout.Length < olen
            Return strout
        End Function

        ''' <summary>
        ''' Splits on SepChar outside quoted parts and keeps the quote characters in the pieces:
        ''' a,(b,c),d with comma, ( and ) gives a, (b,c) and d. The depth counter rises only outside
        ''' quotes, so a second QuoteStartChar inside a quoted part is not counted.
        ''' </summary>
        Public Shared Function SmartSplit(ByVal str As String, ByVal SepChar As Char, ByVal QuoteStartChar As Char, ByVal QuoteEndChar As Char) As String()
            ' ----------------------------------------
            ' split by separator, ignoring separators inside quotes
            ' ----------------------------------------
            Dim sb As New System.Text.StringBuilder(str)
            Dim curchar As Char
            Dim inquote As Integer = 0
            If str = "" Then
                Return New String() {}
            End If
            Dim sep As String = "|" & SepChar & "|"
            ' Text containing the explicit form |SepChar| is split on that literal sequence and
            ' quote handling is skipped entirely.
            If str.Contains(sep) Then
                Return Split(str, sep)
            End If
            For i As Integer = 0 To sb.Length - 1
                curchar = sb(i)
                If inquote = 0 Then
                    ' Out of quote scan for sep switching to quoted data
                    If curchar = QuoteStartChar Then
                        inquote += 1
                    Else
                        If curchar = SepChar Then
                            ' The § marker stands for a split point, so a § already in str also
                            ' splits.
                            sb(i) = "§"c
                        End If
                    End If
                Else
                    ' In-quote scan for end-quote
                    If curchar = QuoteEndChar Then
                        inquote -= 1
                    End If
                End If
            Next
            Dim str1 As String = sb.ToString()
            Return str1.Split(New Char() {"§"c})
        End Function

        ''' <summary>
        ''' Returns the text after the first strStart up to the first strEnd: x[abc]y gives abc.
        ''' strEnd is searched from the start of str, so when it first occurs before strStart, as in
        ''' a]b[c], the length is negative and the result is empty.
        ''' </summary>
        Public Shared Function StringBetween(ByVal str As String, ByVal strStart As String, ByVal strEnd As String) As String
            Dim result As String = ""

            Dim startpos As Integer = str.IndexOf(strStart) + strStart.Length
            Dim len As Integer = str.IndexOf(strEnd) - startpos
            If len > 0 Then
                result = str.Substring(startpos, len)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Each search restarts one character after the previous match start, so overlapping
        ''' matches count: aaa contains aa twice.
        ''' </summary>
        Public Shared Function StringCount(ByVal str As String, ByVal StrToLookFor As String) As Integer
            Dim count As Integer = -1
            Dim index As Integer = 0
            Do
                count = str.IndexOf(StrToLookFor, count + 1)
                If count <> -1 Then
                    index += 1
                End If
            Loop While count <> -1
            Return index
        End Function

    End Class

#Region "XSLT, error and conversion function"

    ''' <summary>
    ''' Loads the stylesheet file with whitespace-only nodes dropped, compiles it and transforms the
    ''' XML text into a string. XsltSettings(True, True) enables the document() function and
    ''' embedded script, and the XmlUrlResolver lets the stylesheet fetch external resources.
    ''' Failures go to ErrHandlerRaise, which always throws, so the empty result after the Try never
    ''' reaches a caller after an error.
    ''' </summary>
    Public Function ApplyXSLT(ByVal sInputXml As String, ByVal sXslFile As String) As String
        Dim result As String = Nothing
        Dim writer As New StringWriter()
        Dim xslt As XslCompiledTransform
        Dim xslReader As XmlTextReader = Nothing
        Try
15:         xslReader = New XmlTextReader(sXslFile) With {.WhitespaceHandling = WhitespaceHandling.None}
            xslt = New XslCompiledTransform()
            Dim resolver As New XmlUrlResolver()
            Dim settings As New XsltSettings(True, True)
20:         xslt.Load(xslReader, settings, resolver)
30:         Dim doc As New XPathDocument(New StringReader(sInputXml))
40:         xslt.Transform(doc, Nothing, writer)
            ' Flushed before the underlying StringBuilder is read so no buffered text is missing.
            writer.Flush()
50:         result = writer.GetStringBuilder().ToString()
            writer.Close()
            Return result
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            If writer IsNot Nothing Then writer.Close()
            If xslReader IsNot Nothing Then xslReader.Close()
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' File-to-file variant: the output file is created, or truncated, before the stylesheet is
    ''' loaded, so a failure leaves an empty or partial output file behind. argList passes
    ''' parameters and extension objects to the stylesheet and may be Nothing.
    ''' </summary>
    Public Function ApplyXSLT(ByVal sXmlInputFile As String, ByVal sXslFile As String, ByVal sOutputFile As String, ByVal argList As XsltArgumentList) As Boolean
        Dim outStream As FileStream = Nothing
        Dim xslt As XslCompiledTransform
        Dim xslReader As XmlTextReader = Nothing
        Try
10:         outStream = New FileStream(sOutputFile, FileMode.Create)
15:         xslReader = New XmlTextReader(sXslFile) With {.WhitespaceHandling = WhitespaceHandling.None}
            xslt = New XslCompiledTransform()
            Dim resolver As New XmlUrlResolver()
            Dim settings As New XsltSettings(True, True)
20:         xslt.Load(xslReader, settings, resolver)
30:         Dim doc As New XPathDocument(sXmlInputFile)
40:         xslt.Transform(doc, argList, outStream)
50:         outStream.Close()
            Return True
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            If outStream IsNot Nothing Then outStream.Close()
            If xslReader IsNot Nothing Then xslReader.Close()
        End Try
        Return False
    End Function

    Public Function ApplyXSLT(ByVal sXmlInputFile As String, ByVal sXslFile As String, ByVal sOutputFile As String) As Boolean
        ' Transforms without stylesheet parameters.
        Return ApplyXSLT(sXmlInputFile, sXslFile, sOutputFile, Nothing)
    End Function

    ''' <summary>
    ''' Turns every schema event, warnings included, into an exception so ReadSchema fails instead
    ''' of returning a partly valid schema.
    ''' </summary>
    Private Sub SchemaValidationHandler(ByVal sender As Object, ByVal args As ValidationEventArgs)
        Throw New Exception(args.Message)
    End Sub

    ''' <summary>
    ''' Reads the schema and compiles it inside a schema set only to surface errors through the
    ''' handler; the schema returned is the one read, and the reader is closed only when every step
    ''' succeeds.
    ''' </summary>
    Public Function ReadSchema(ByVal reader As XmlTextReader) As XmlSchema
        Try
            Dim schema As XmlSchema
            Dim schemaSet As New XmlSchemaSet()
            AddHandler schemaSet.ValidationEventHandler, AddressOf SchemaValidationHandler
            schema = XmlSchema.Read(reader, AddressOf SchemaValidationHandler)
            schemaSet.Add(schema)
            schemaSet.Compile()
            reader.Close()
            Return schema
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Deep-copies by serialising the object graph with BinaryFormatter into memory and reading it
    ''' back, so every object in the graph must be serializable; any failure reaches
    ''' ErrHandlerRaise, which throws. The 5000-byte capacity is only a starting size and grows as
    ''' needed.
    ''' </summary>
    Public Function CloneObjectWithDeepCopy(ByVal obj As Object) As Object
        Try
5:          If obj Is Nothing Then Return Nothing
10:         Dim ms As New MemoryStream(5000)
20:         Dim bf As New BinaryFormatter()
30:         bf.Serialize(ms, obj)
40:         ms.Seek(0, SeekOrigin.Begin)
50:         CloneObjectWithDeepCopy = bf.Deserialize(ms)
60:         ms.Close()
            Return CloneObjectWithDeepCopy
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds error text without any UI. ApplicationException and its subclasses, RDExecException
    ''' and TraceException among them, give their message, the inner-exception chain and DbgData;
    ''' other exceptions get the caller's Type.Method()/Erl location followed by
    ''' GetExceptionMessage.
    ''' </summary>
    Public Function ApiErrHandler(ByVal ex As Exception, Optional ByVal DbgData As String = "") As String
        Dim msg As String = ""
        If TypeOf ex Is ApplicationException Then
            msg &= ex.Message
            If ex.InnerException IsNot Nothing Then msg = msg & vbCrLf & GetAllInnerExceptionMessages(ex)
            If DbgData <> "" Then msg = msg & vbCrLf & DbgData
        Else
            Dim frame As StackFrame
            Dim trace As StackTrace
            Dim method As Reflection.MethodBase
            Dim location As String = ""
            trace = New StackTrace(True)
            ' Frame 0 is this function, so frame 1 is the method that called it.
            frame = trace.GetFrame(1)
            method = frame.GetMethod()
            location = GetSignatureFromMethod(method)
            ' Erl() gives the most recent numbered line label recorded by the VB runtime, or 0
            ' when there is none.
            location = location & "/" & Erl().ToString()
            location &= vbCrLf
            msg &= location
            msg &= GetExceptionMessage(ex, DbgData)
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Reports an error to the user: the ApiErrHandler text with a heading, logged through DBG,
    ''' then, outside web mode, passed as a crash report to
    ''' ThreadWrapperUtils.CopyToClipboard_ThreadSafe and shown in a system-modal box. Application
    ''' exceptions use the exclamation style, all others the critical style.
    ''' </summary>
    Public Sub ErrHandler(ByVal ex As Exception, Optional ByVal DbgData As String = "")
        Dim msg As String = ""
        Dim style As MsgBoxStyle = MsgBoxStyle.Critical
        If TypeOf ex Is ApplicationException Then
            msg = "An unexpected application warning occurred:" & vbCrLf & vbCrLf
            msg &= ex.Message
            If ex.InnerException IsNot Nothing Then msg = msg & vbCrLf & GetAllInnerExceptionMessages(ex)
            If DbgData <> "" Then msg = msg & vbCrLf & DbgData
            style = MsgBoxStyle.Exclamation
        Else
            msg = "An unexpected error condition occurred:" & vbCrLf & vbCrLf
            Dim frame As StackFrame
            Dim trace As StackTrace
            Dim method As Reflection.MethodBase
            Dim location As String = ""
            trace = New StackTrace(True)
            frame = trace.GetFrame(1)
            method = frame.GetMethod()
            location = GetSignatureFromMethod(method)
            location = location & "/" & Erl().ToString()
            location &= vbCrLf
            msg &= location
            msg &= GetExceptionMessage(ex, DbgData)
        End If
        ' Logged before the web check so the text reaches the debug output in both modes.
        DBG(msg)
        ' In web mode no dialog or crash report is produced; the formatted text is thrown as a
        ' plain Exception for the caller to handle.
        If ApplicationMode.IsWeb() Then Throw New Exception(msg)
        Try
            ' GetCallingAssembly names the assembly of the method that called ErrHandler, not this
            ' utility assembly.
            Dim crashInfo As String = "Crash event: " & FormatDateTime(Now, DateFormat.GeneralDate) & vbCrLf &
                "Application: " & Application.ExecutablePath & " (" & Reflection.Assembly.GetCallingAssembly().GetName().Name & ")" & vbCrLf &
                "Binary file: " & Reflection.Assembly.GetCallingAssembly().CodeBase & vbCrLf &
                "Assembly FN: " & Reflection.Assembly.GetCallingAssembly().FullName & vbCrLf &
                "============================================================================" & vbCrLf &
                msg & vbCrLf & vbCrLf & vbCrLf
            ThreadWrapperUtils.CopyToClipboard_ThreadSafe(crashInfo, TextDataFormat.Text)
        Catch
            ' A failed crash-report copy is only logged, so the dialog still appears.
            DBG("Cannot copy data to clipboard")
        End Try
        ' Trailing line breaks and spaces are removed before display.
        msg = TrimCrLf(msg)
        Try
            MsgBox(msg, MsgBoxStyle.SystemModal Or MsgBoxStyle.MsgBoxSetForeground Or style, Path2File(Application.ExecutablePath) & "  -  Crash event saved to clipboard")
        Catch
            ' If MsgBox throws, MessageBox is tried with the ServiceNotification option and the
            ' same text.
            MessageBox.Show(msg, Path2File(Application.ExecutablePath) & "  -  Crash event saved to clipboard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
        End Try
    End Sub

    ''' <summary>
    ''' Always throws. RDExecException and every ApplicationException subclass, TraceException
    ''' included, are rethrown as they are; any other exception is replaced by a new TraceException
    ''' whose text comes from GetExceptionMessage, so callers see one exception type carrying
    ''' location and message.
    ''' </summary>
    Public Sub ErrHandlerRaise(ByVal ex As Exception, Optional ByVal DbgData As String = "")
        If ex.GetType() Is GetType(RDExecException) Then Throw ex
        If ex.GetType().IsSubclassOf(GetType(ApplicationException)) Then Throw ex
        If ex.GetType() Is GetType(TraceException) Then Throw New TraceException(GetExceptionMessage(ex, DbgData))
        ' Frame 1 is the method that called ErrHandlerRaise; it is compared with ex.TargetSite,
        ' the method that threw.
        Dim frame As New StackFrame(1)
        Dim raised As Exception
        ' When another method threw, the text is built from ex with DbgData and then formatted
        ' once more as a TraceException, which adds the caller's location; when the caller threw
        ' it itself, ex is formatted directly and DbgData is not included.
        If frame.GetMethod() IsNot ex.TargetSite Then
            raised = New TraceException(GetExceptionMessage(ex, DbgData))
        Else
            raised = ex
        End If
        Throw New TraceException(GetExceptionMessage(raised, ""))
    End Sub

    ''' <summary>
    ''' Follows InnerException to the deepest one; with no inner exception ex itself is returned.
    ''' </summary>
    Public Function GetLastInnerException(ByVal ex As Exception) As Exception
        Dim inner As Exception = ex
        Do While inner.InnerException IsNot Nothing
            inner = inner.InnerException
        Loop
        Return inner
    End Function

    ''' <summary>
    ''' Lists the inner chain only, not ex's own message, one message per line with the last line
    ''' break removed; with no inner exception the result is empty.
    ''' </summary>
    Public Function GetAllInnerExceptionMessages(ByVal ex As Exception) As String
        Dim msg As String = ""
        Dim inner As Exception = ex
        Do While inner.InnerException IsNot Nothing
            inner = inner.InnerException
            msg = msg & inner.Message & vbCrLf
        Loop
        msg = StringUtil.StripAtEnd(msg, vbCrLf)
        Return msg
    End Function

    ''' <summary>
    ''' Same text as GetExceptionMessage with each CRLF turned into &lt;BR&gt; for HTML display.
    ''' </summary>
    Public Function GetExceptionMessageHTML(ByVal ex As Exception, Optional ByVal DbgData As String = "") As String
        Dim msg As String = GetExceptionMessage(ex, DbgData)
        msg = msg.Replace(vbCrLf, "<BR>")
        Return msg
    End Function

    ''' <summary>
    ''' Produces Type.Method()/Erl on the first line, then the message, the inner messages and a DBG
    ''' line. RDExecException returns its bare Message and skips DbgData. For TraceException the
    ''' location is frame 2 of the current stack, frame 0 being this function and frame 1 its
    ''' caller; for other exceptions it is frame 0 of the exception's own trace, the method where it
    ''' was thrown.
    ''' </summary>
    Public Function GetExceptionMessage(ByVal ex As Exception, Optional ByVal DbgData As String = "") As String
        Dim frame As StackFrame
        Dim trace As StackTrace
        Dim method As Reflection.MethodBase
        Dim msg As String = ""
        Try
            If ex Is Nothing Then
                msg = "(empty exception)" & vbCrLf
                ' Exit Try jumps past End Try, so DbgData is still appended in these early cases.
                Exit Try
            End If
            If ex.GetType() Is GetType(TraceException) Then
                trace = New StackTrace(True)
                frame = trace.GetFrame(2)
            Else
                If ex.GetType() Is GetType(RDExecException) Then Return ex.Message
                trace = New StackTrace(ex, True)
                frame = trace.GetFrame(0)
            End If
            ' An exception that was created but never thrown has an empty trace, so GetFrame
            ' returns Nothing and only the message is used.
            If frame Is Nothing Then
                msg = ex.Message & vbCrLf
                Exit Try
            End If
            method = frame.GetMethod()
            If method Is Nothing Then
                msg = "(unknown method)" & vbCrLf
                Exit Try
            End If
            msg = GetSignatureFromMethod(method)
            msg = msg & "/" & Erl().ToString()
            msg &= vbCrLf
            If ex.Message <> "" Then
                msg = msg & ex.Message & vbCrLf
                ' Each Replace pass turns a pair of line breaks into one; repeating it after each
                ' append keeps blank lines from the messages out of the result.
                msg = msg.Replace(vbCrLf & vbCrLf, vbCrLf)
            End If
            If ex.InnerException IsNot Nothing Then
                Dim innerMessages As String = GetAllInnerExceptionMessages(ex)
                msg = msg & "Inner exceptions: " & innerMessages
                msg = msg.Replace(vbCrLf & vbCrLf, vbCrLf)
            End If
            msg = msg.Replace(vbCrLf & vbCrLf, vbCrLf)
        Catch
            ' Any failure while reading reflection data yields this fixed text, and DbgData is
            ' still appended below.
            msg = "GetExceptionMessage: cannot recover informations from stack trace" & vbCrLf
        End Try
        If DbgData <> "" Then msg = msg & "DBG: " & DbgData & vbCrLf
        Return msg
    End Function

    ''' <summary>
    ''' Message of ex followed by each inner message and DbgData last; no location is added.
    ''' </summary>
    Public Function GetThisAndAllInnerExceptionMessages(ByVal ex As Exception, Optional ByVal DbgData As String = "") As String
        Dim msg As String = ex.Message
        Dim innerMessages As String = GetAllInnerExceptionMessages(ex)
        If innerMessages <> "" Then msg = msg & vbCrLf & innerMessages
        If DbgData <> "" Then msg = msg & vbCrLf & "DBG: " & DbgData
        Return msg
    End Function

    ''' <summary>
    ''' Full name of the method's ReflectedType plus the method name: Parse in MyLib.Parser gives
    ''' MyLib.Parser.Parse(). A type named like its namespace, Util.Util, is shortened to Util, and
    ''' three fixed namespace prefixes are stripped.
    ''' </summary>
    Private Function GetSignatureFromMethod(ByVal metodo As Reflection.MethodBase) As String
        Dim typeName As String = metodo.ReflectedType.ToString()
        Dim shortName As String = metodo.ReflectedType.Name
        If typeName.StartsWith(shortName & "." & shortName) Then typeName = typeName.Replace(shortName & "." & shortName, shortName)
        typeName = typeName.Replace("It.Engineering.", "").Replace("GardeFen.Configurator.", "").Replace("GardeFen.Visualbasic.Utility.", "")
        Return typeName & "." & metodo.Name & "()"
    End Function

    ''' <summary>
    ''' Nothing, DBNull, the String.Empty instance and any parsing failure all give Date.MinValue,
    ''' so MinValue means no usable date. Date values pass through; with ForceInvariantCulture the
    ''' value's text is parsed with invariant rules; other strings first have their separators
    ''' normalised to the current culture and are then read by CDate.
    ''' </summary>
    Public Function CSafeDate(ByVal v As Object, ByVal ForceInvariantCulture As Boolean) As Date
        Try
            ' Is compares references, so only the String.Empty instance matches here; other empty
            ' strings fail in CDate and reach MinValue through the Catch.
            If v Is Nothing OrElse v Is DBNull.Value OrElse v Is String.Empty Then
                Return Date.MinValue
            End If
            If TypeOf v Is Date Then
                Return CDate(v)
            End If
            If ForceInvariantCulture Then
                Return Date.Parse(CSafeStr(v), DateTimeFormatInfo.InvariantInfo)
            End If
            If TypeOf v Is String Then
                Dim s As String = CStr(v)
                s = NormalizeDateTimeSeparatorsToCurrentInfo(s)
                Return CDate(s)
            End If
            Return CDate(v)
        Catch
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Strings ignore format and take the culture path of CSafeDate; other values become text
    ''' through CStr and are then parsed by StringToDateEx with format. Any failure gives MinValue.
    ''' </summary>
    Public Function CSafeDate(ByVal v As Object, ByVal format As String) As Date
        Try
            If TypeOf v Is String Then
                Return CSafeDate(v, False)
            End If
            Return StringToDateEx(CStr(v), format)
        Catch
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Parses three families. Text between # marks is a database-style literal read with fixed
    ''' YYYY/MM/DD rules. Text containing a capital T or ending in Z is read as ISO 8601. Anything
    ''' else is tried with the current culture, raw and then with normalised separators, optionally
    ''' with invariant rules, and finally with CDate on the normalised text, which throws when
    ''' nothing fits; unlike CSafeDate there is no fallback to MinValue.
    ''' </summary>
    Public Function SmartParseDate(ByVal sDate As String, ByVal CheckCurrentCultureFirst As Boolean, ByVal CheckInvariantCultureAfter As Boolean) As Date
        If sDate = "" Then
            Return Date.MinValue
        End If
        Dim result As Date
        Dim normalized As String
        If sDate.StartsWith("#") AndAlso sDate.EndsWith("#") Then
            Dim dateStr As String = sDate.Replace("#", "")
            ' Up to 10 characters is a date alone; its parts may be split by /, \ or - and are
            ' read as year, month and day with CInt.
            If dateStr.Length <= 10 Then
                Dim parts As String() = dateStr.Split("/\-".ToCharArray())
                ' The numbered messages (22), (23) and (24) tell the three failing literal forms
                ' apart; a non-numeric part fails earlier in CInt with its own conversion error.
                If parts.Length <> 3 Then Throw New Exception("(22) Cannot parse date using format #YYYY/MM/DD# --> " & sDate)
                Return New Date(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
            ElseIf dateStr.Contains(":") OrElse dateStr.Contains(".") Then
                Try
                    Return Date.ParseExact(dateStr, "yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.AllowLeadingWhite Or DateTimeStyles.AllowTrailingWhite Or DateTimeStyles.AllowInnerWhite Or DateTimeStyles.AssumeLocal)
                Catch
                    Throw New Exception("(23) Cannot parse date using format #YYYY/MM/DD hh:mm:ss# --> " & sDate)
                End Try
            Else
                Try
                    Return Date.ParseExact(dateStr, "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.AllowLeadingWhite Or DateTimeStyles.AllowTrailingWhite Or DateTimeStyles.AllowInnerWhite Or DateTimeStyles.AssumeLocal)
                Catch
                    Throw New Exception("(24) Cannot parse date using format #YYYY/MM/DD# --> " & sDate)
                End Try
            End If
        Else
            ' The test is case-sensitive, so any capital T, for example in an English weekday
            ' name, sends the text to the ISO parser.
            If sDate.Contains("T") OrElse sDate.EndsWith("Z") Then
                result = DateFromISO8601String(sDate)
                Return result
            Else
                normalized = NormalizeDateTimeSeparatorsToCurrentInfo(sDate)
                If CheckCurrentCultureFirst Then
                    If Date.TryParse(sDate, result) Then Return result
                    If Date.TryParse(normalized, result) Then Return result
                End If
                If CheckInvariantCultureAfter Then
                    If Date.TryParse(sDate, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None, result) Then Return result
                End If
                ' Last resort: CDate throws when the normalised text cannot be read.
                Return CDate(normalized)
            End If
        End If
    End Function

    ''' <summary>
    ''' Makes separators match the current culture. Unless the culture name starts with DE, the
    ''' other time separator is swapped in: where the separator is a colon every dot becomes a
    ''' colon, so 10.30 reads as 10:30, and dots between date parts change as well. For dates, with
    ''' / as separator every - becomes /, and with any other separator every / becomes that
    ''' separator.
    ''' </summary>
    Private Function NormalizeDateTimeSeparatorsToCurrentInfo(ByVal sDate As String) As String
        Dim cultureName As String = CultureInfo.CurrentCulture.Name
        Dim timeSep, otherTimeSep As String
        If Not cultureName.ToUpper().StartsWith("DE") Then
            timeSep = DateTimeFormatInfo.CurrentInfo.TimeSeparator
            otherTimeSep = IIfStr(timeSep = ":", ".", ":")
            sDate = sDate.Replace(otherTimeSep, timeSep)
        End If
        Dim dateSep As String = DateTimeFormatInfo.CurrentInfo.DateSeparator
        Dim otherDateSep As String = IIfStr(dateSep = "/", "-", "/")
        sDate = sDate.Replace(otherDateSep, dateSep)
        Return sDate
    End Function

    ''' <summary>
    ''' Formats by code: ISO gives the sortable form without zone, ISOZ adds Z, ISO followed by a
    ''' number adds that hour offset (ISO2 gives +02, ISO-5 gives -05, a non-number gives Z); DB
    ''' gives #yyyy/MM/dd# in invariant form, which SmartParseDate reads back; other codes continue
    ''' below.
    ''' </summary>
    Public Function DateToStringEx(ByVal d As Date, ByVal Format As String) As String
        If Format.StartsWith("ISO") Then
            If Format = "ISO" Then
                Return DateToISO8601String(d)
            ElseIf Format = "ISOZ" Then
                Return DateToISO8601String(d, 0)
            Else
                Return DateToISO8601String(d, CSafeInt(Format.Substring(3)))
            End If
        ElseIf Format = "DB" Then
            Return "#" & d.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture) & "#"
        ElseIf Format.Length = 2 Then
            ' Any two-character code is treated as a culture code and printed in that culture's
            ' general format, so a two-letter custom pattern such as dd cannot be used here.
            Dim provider As IFormatProvider = GetCultureInfo(Format)
            Return d.ToString(provider)
        Else
            ' Longer text is a custom pattern with Y and D lowered, so DD/MM/YYYY becomes
            ' dd/MM/yyyy, formatted with current-culture rules.
            Format = Format.Replace("Y", "y").Replace("D", "d")
            Return d.ToString(Format)
        End If
    End Function

    ''' <summary>
    ''' Reverse of DateToStringEx for most codes: empty gives MinValue, #...# literals go to
    ''' SmartParseDate with both culture attempts off, ISO uses the round-trip parser, two-letter
    ''' codes parse with that culture, and any other text is an exact invariant pattern after the
    ''' same Y and D lowering. Failures throw.
    ''' </summary>
    Public Function StringToDateEx(ByVal s As String, ByVal Format As String) As Date
        If s = "" Then
            Return Date.MinValue
        ElseIf s.StartsWith("#") AndAlso s.EndsWith("#") Then
            Return SmartParseDate(s, False, False)
        ElseIf Format = "ISO" Then
            Return DateFromISO8601String(s)
        ElseIf Format.Length = 2 Then
            Dim provider As IFormatProvider = GetCultureInfo(Format)
            Return Date.Parse(s, provider)
        Else
            Format = Format.Replace("Y", "y").Replace("D", "d")
            Return Date.ParseExact(s, Format, CultureInfo.InvariantCulture)
        End If
    End Function

    Public Function DateToISO8601String(ByVal dt As Date) As String
        ' The s pattern is yyyy-MM-ddTHH:mm:ss, with no fraction and no zone suffix.
        Return dt.ToString("s", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Adds a whole-hour zone label without converting the time: -5 gives -05, 3 gives +03, 0 gives
    ''' Z. The label only describes dt, so the caller must pass a time already in that zone.
    ''' </summary>
    Public Function DateToISO8601String(ByVal dt As Date, ByVal UTC As Integer) As String
        Dim result As String = dt.ToString("s", CultureInfo.InvariantCulture)
        Select Case UTC
            Case Is < 0
                ' ToString with 00 keeps the minus sign, which is trimmed because the sign is
                ' written explicitly.
                Return result & "-" & UTC.ToString("00").TrimStart("-"c)
            Case 0
                Return result & "Z"
            Case Else
                Return result & "+" & UTC.ToString("00")
        End Select
    End Function

    Public Function DateFromISO8601String(ByVal dt As String) As Date
        ' RoundtripKind keeps the zone meaning: a trailing Z gives UTC Kind, an offset is
        ' converted to local time, and no zone gives Unspecified; Nothing as provider means the
        ' current culture.
        Return Date.Parse(dt, Nothing, DateTimeStyles.RoundtripKind)
    End Function

    Public Function CSafeDate(ByVal v As Object) As Date
        Return CSafeDate(v, False)
    End Function

    Public Function Bool2Int(ByVal b As Boolean) As Integer
        Return CInt(IIf(b, 1, 0))
    End Function

    Public Function Int2Bool(ByVal i As Integer) As Boolean
        Return CBool(IIf(i <> 0, True, False))
    End Function

    ''' <summary>
    ''' Strings return unchanged, Nothing and DBNull give empty, Doubles use the invariant
    ''' round-trip overload so 1.5 never prints with a comma, and everything else goes through CStr
    ''' with current-culture rules. Conversion errors give empty.
    ''' </summary>
    Public Function CSafeStr(ByVal v As Object) As String
        Try
            If TypeOf v Is String Then
                Return CStr(v)
            End If
            If v Is Nothing OrElse v Is DBNull.Value Then
                Return String.Empty
            End If
            If TypeOf v Is Double Then
                ' CDbl yields a statically typed Double, so overload resolution picks
                ' CSafeStr(Double) rather than calling this Object overload again.
                Return CSafeStr(CDbl(v))
            End If
            Return CStr(v)
        Catch
            Return String.Empty
        End Try
    End Function

    Public Function CSafeStr(ByVal d As Double) As String
        ' R prints the shortest text that parses back to the same Double, such as 0.1 or 1E+20,
        ' with a dot in every culture.
        Return d.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Public Function CSafeStr(ByVal i As Integer) As String
        Return CStr(i)
    End Function

    Public Function CSafeStr(ByVal l As Long) As String
        Return CStr(l)
    End Function

    Public Function CSafeStr(ByVal s As String) As String
        If s Is Nothing Then
            Return ""
        Else
            Return s
        End If
    End Function

    Public Function CSafeStr(ByVal b As Boolean) As String
        ' Gives lower-case true or false through Bool2Str, unlike CStr, which gives True or False.
        Return Bool2Str(b)
    End Function

    ''' <summary>
    ''' Nothing, DBNull and failed or overflowing conversions give 0; CLng rounds halves to even, so
    ''' 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function CSafeLng(ByVal v As Object) As Long
        Try
            If v Is Nothing Then Return 0
            If v Is DBNull.Value Then Return 0
            Return CLng(v)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The string is read by CLng with current-culture rules; unlike CSafeInt there is no dot and
    ''' comma normalisation.
    ''' </summary>
    Public Function CSafeLng(ByVal s As String) As Long
        Try
            If s Is Nothing Then Return 0
            If s = "" Then Return 0
            Return CLng(s)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Strings go to the String overload so decimal text is normalised; other values use CInt with
    ''' half-to-even rounding; failures give 0.
    ''' </summary>
    Public Function CSafeInt(ByVal v As Object) As Integer
        Try
            If v Is Nothing Then Return 0
            If v Is DBNull.Value Then Return 0
            If TypeOf v Is String Then Return CSafeInt(CStr(v))
            Return CInt(v)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this function instead of into it.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Function CSafeInt(ByVal s As String) As Integer
        Try
            If s Is Nothing Then Return 0
            If s = "" Then Return 0
            ' Text with a dot or comma is read by CSafeDbl first: 1.234,5 becomes 1234.5, which
            ' CInt rounds half to even as 1234, and 2.5 gives 2.
            If s.Contains(".") OrElse s.Contains(",") Then Return CInt(CSafeDbl(s))
            Return CInt(s)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Like CSafeInt, but failures are not hidden: any conversion error comes back as
    ''' ArithmeticException carrying the original message.
    ''' </summary>
    Public Function CParseInt(ByVal v As Object) As Integer
        Try
            If v Is Nothing Then Return 0
            If v Is DBNull.Value Then Return 0
            If TypeOf v Is String Then Return CParseInt(CStr(v))
            Return CInt(v)
        Catch ex As Exception
            Throw New ArithmeticException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parses decimal text plus the lower-case prefixes 0x, 0b and 0o: 0x1F gives 31, 0b101 gives
    ''' 5, 0o17 gives 15. The dot and comma test runs first, so such text goes through CSafeDbl,
    ''' which yields 0 for a prefixed form. OverflowException derives from ArithmeticException, so
    ''' callers catching ArithmeticException receive both kinds.
    ''' </summary>
    Public Function CParseInt(ByVal s As String) As Integer
        Try
            If s Is Nothing Then Return 0
            If s = "" Then Return 0
            If s.Contains(".") OrElse s.Contains(",") Then Return CInt(CSafeDbl(s))
            Dim value As Integer
            ' More than two characters are required, so 0x alone falls through to the decimal
            ' parsers and fails there.
            If s.Length > 2 Then
                Select Case s.Substring(0, 2)
                    Case "0x"
                        ' Convert reads the digits as a 32-bit pattern, so 0xFFFFFFFF gives -1
                        ' rather than overflowing.
                        Return Convert.ToInt32(s.Substring(2).Trim(), 16)
                    Case "0b"
                        Return Convert.ToInt32(s.Substring(2).Trim(), 2)
                    Case "0o"
                        Return Convert.ToInt32(s.Substring(2).Trim(), 8)
                End Select
            End If
            If Integer.TryParse(s, value) Then Return value
            ' CInt still accepts forms Integer.TryParse rejects, such as the VB &H hex notation.
            Return CInt(s)
        Catch ex As OverflowException
            Throw ex
        Catch ex As Exception
            Throw New ArithmeticException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Nothing and DBNull give False; otherwise the value goes through CInt and is tested for
    ''' non-zero, so 0.4 rounds to 0 and gives False; failures give False.
    ''' </summary>
    Public Function CSafeInt2Bool(ByVal v As Object) As Boolean
        Try
            If v Is Nothing Then Return False
            If v Is DBNull.Value Then Return False
            Return Int2Bool(CInt(v))
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values outside the Short range fail in CShort and give 0.
    ''' </summary>
    Public Function CSafeShort(ByVal v As Object) As Short
        Try
            If v Is Nothing Then Return 0
            If v Is DBNull.Value Then Return 0
            Return CShort(v)
        Catch
            Return 0
        End Try
    End Function

    Public Function CSafeDbl(ByVal v As Object) As Double
        Try
            If v Is Nothing OrElse v Is DBNull.Value Then Return 0
            ' Strings take the separator-normalising String overload; other values use CDbl;
            ' failures give 0.
            If TypeOf v Is String Then Return CSafeDbl(CStr(v))
            Return CDbl(v)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads numbers in common grouping styles: apostrophes and spaces are removed, and whichever
    ''' of dot or comma occurs last is the decimal mark while the other is dropped. 1,234.5, 1.234,5
    ''' and 1'234.5 all give 1234.5; a lone comma counts as decimal, so 1,234 gives 1.234.
    ''' Unparseable text leaves the result at 0.
    ''' </summary>
    Public Function CSafeDbl(ByVal s As String) As Double
        Dim result As Double
        If s = "" Then
            result = 0
        Else
            Try
                Dim posApos As Integer = s.LastIndexOf("'")
                Dim posDot As Integer = s.LastIndexOf(".")
                Dim posComma As Integer = s.LastIndexOf(",")
                Dim posSpace As Integer = s.LastIndexOf(" ")
                If posApos > -1 Then s = s.Replace("'", "")
                ' All positions were taken before any change, so these tests describe the original
                ' text.
                If posComma > -1 AndAlso posDot > posComma Then s = s.Replace(",", "")
                If posDot > -1 AndAlso posComma > posDot Then s = s.Replace(".", "")
                If posComma > -1 Then s = s.Replace(",", ".")
                If posSpace > -1 Then s = s.Replace(" ", "")
                Dim value As Double
                ' After normalisation the dot is the only decimal mark left, so parsing with
                ' invariant culture reads it the same on every machine.
                If Double.TryParse(s, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowTrailingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands Or NumberStyles.AllowExponent, CultureInfo.InvariantCulture, value) Then
                    result = value
                End If
            Catch
                result = 0
            End Try
        End If
        Return result
    End Function

    Public Function DblToStr(ByVal d As Double) As String
        ' G with invariant culture; CSafeStr(Double) uses R instead.
        Return d.ToString("G", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Strings go through the Str2Bool word list; Integer and Double are rounded by CInt and tested
    ''' for non-zero, so 0.6 gives True and 0.4 gives False; other types use CBool; failures give
    ''' False.
    ''' </summary>
    Public Function CSafeBool(ByVal v As Object) As Boolean
        Try
            If v Is Nothing OrElse v Is DBNull.Value Then Return False
            If v.GetType() Is GetType(String) Then Return Str2Bool(DirectCast(v, String))
            If v.GetType() Is GetType(Integer) OrElse v.GetType() Is GetType(Double) Then Return CInt(v) <> 0
            Return CBool(v)
        Catch
            Return False
        End Try
    End Function

    Public Function CSafeBool(ByVal s As String) As Boolean
        Return Str2Bool(s)
    End Function

    ''' <summary>
    ''' The text is lowered with invariant rules, trimmed and matched against fixed words from
    ''' several languages; -1 counts as True because VB stores True as -1. Unlisted text, such as y
    ''' or 2, gives False just like the explicit false words.
    ''' </summary>
    Public Function Str2Bool(ByVal sYesNoStr As String) As Boolean
        If sYesNoStr = "" Then
            Return False
        End If
        Select Case sYesNoStr.ToLowerInvariant().Trim()
            Case "si", "yes", S_YES, "vero", "t", "1", "-1", "ok", "on", "oui"
                Return True
            Case "no", S_NO, "falso", "f", "0"
                Return False
            Case Else
                Return False
        End Select
    End Function

    Public Function Bool2Str(ByVal bBool As Boolean) As String
        ' IIf returns Object, so CStr converts the chosen constant back to String.
        Return CStr(IIf(bBool, S_YES, S_NO))
    End Function

    ''' <summary>
    ''' Counts fractional digits from the text of the fractional part rounded to 8 places, minus the
    ''' two characters of the leading 0 and separator: 3.25 leaves 0.25, length 4, so 2; 0.125 gives
    ''' 3. Int floors, so -3.25 leaves 0.75 and also gives 2.
    ''' </summary>
    Public Function DecimalDigitCount(ByVal dVal As Double) As Short
        Return CShort(Len(CStr(Math.Round(dVal - Int(dVal), 8))) - 2)
    End Function

    ''' <summary>
    ''' A character-class test rather than a parse, hiding the VB IsNumeric inside this module.
    ''' Empty text counts as numeric. The first character must be a digit, sign, dot, comma or
    ''' space; later ones may also be an upper-case E or an apostrophe. So 12'345.6 and 1E5 pass,
    ''' 1e5 fails, and 1-2 passes too.
    ''' </summary>
    Public Function IsNumeric(ByVal s As String) As Boolean
        Try
            If s = "" Then Return True
            If Not "1234567890+-., ".Contains(CStr(s.Chars(0))) Then Return False
            For Each c As Char In s
                Select Case Asc(c)
                    Case 48 To 57
                        ' digits
                    Case 43, 45
                        ' sign
                    Case 69
                        ' exponent
                    Case 44, 46
                        ' decimal separators
                    Case 39
                        ' thousands separator
                    Case 32
                        ' space
                    Case Else
                        Return False
                End Select
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' IsNumeric first, then a dot or comma must appear; empty text passes IsNumeric but contains
    ''' neither, so it gives False.
    ''' </summary>
    Public Function IsDecimal(ByVal s As String) As Boolean
        If Not IsNumeric(s) Then Return False
        If s.Contains(".") Then Return True
        If s.Contains(",") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Integer.TryParse with the current culture and the default Integer style: surrounding white
    ''' space and a leading sign are allowed, decimals and group separators are not.
    ''' </summary>
    Public Function IsInteger(ByVal s As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(s, value)
    End Function

    ''' <summary>
    ''' Inverse of the MinValue convention of CSafeDate: MinValue is stored as DBNull.
    ''' </summary>
    Public Function CSafeDBDate(ByVal d As Date) As Object
        If d.Equals(Date.MinValue) Then
            Return DBNull.Value
        Else
            Return d
        End If
    End Function

    ''' <summary>
    ''' Only Nothing becomes DBNull; an empty string stays an empty string.
    ''' </summary>
    Public Function CSafeDBStr(ByVal s As String) As Object
        If s Is Nothing Then
            Return DBNull.Value
        Else
            Return s
        End If
    End Function

    Public Function CShortDate(ByVal d As Date) As Date
        ' Drops the time of day; the new value has Unspecified Kind whatever the Kind of d was.
        Dim result As New Date(d.Year, d.Month, d.Day)
        Return result
    End Function

    ''' <summary>
    ''' Clamps negative values to zero.
    ''' </summary>
    Public Function CZ(ByVal val As Integer) As Integer
        If val < 0 Then
            Return 0
        Else
            Return val
        End If
    End Function

    Public Function CZ(ByVal val As Long) As Long
        If val < 0 Then
            Return 0
        Else
            Return val
        End If
    End Function

    Public Function CZ(ByVal val As Double) As Double
        If val < 0 Then
            Return 0
        Else
            Return val
        End If
    End Function

    ''' <summary>
    ''' The minimum comes first: CZ(5, 3) gives 5.
    ''' </summary>
    Public Function CZ(ByVal minval As Integer, ByVal val As Integer) As Integer
        If val < minval Then
            Return minval
        Else
            Return val
        End If
    End Function

    Public Function CZ(ByVal minval As Long, ByVal val As Long) As Long
        If val < minval Then
            Return minval
        Else
            Return val
        End If
    End Function

    ''' <summary>
    ''' Clamps into min..max; when min exceeds max the second test wins, so val 5 with min 10 and
    ''' max 3 gives 3.
    ''' </summary>
    Public Function CRNG(ByVal val As Double, ByVal min As Double, ByVal max As Double) As Double
        If val < min Then val = min
        If val > max Then val = max
        Return val
    End Function

    ''' <summary>
    ''' Counts case-sensitive occurrences of one character; empty or Nothing gives 0.
    ''' </summary>
    Public Function CountChars(ByVal str As String, ByVal CharVal As Char) As Integer
        Dim count As Integer
        If str = "" Then
            Return 0
        End If
        Dim c As Char
        For Each c In str.ToCharArray()
            If c = CharVal Then count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Writes value into the # positions: the digits are left-padded with zeros to the number of #,
    ''' so A-#### with 42 gives A-0042. With more digits than placeholders only the leftmost ones
    ''' are used: ## with 1234 gives 12.
    ''' </summary>
    Public Function ReplaceNumericPlaceholders(ByVal Template As String, ByVal value As Integer) As String
        Dim digits As String = CStr(value)
        Dim placeholders As Integer = CountChars(Template, "#"c)
        Dim digitChars As Char()
        Dim c As Char
        Dim idx As Integer
        If placeholders = 0 Then
            Return Template
        End If
        Do While digits.Length < placeholders
            digits = "0" & digits
        Loop
        digitChars = digits.ToCharArray()
        Dim result As String = ""
        For Each c In Template
            If c = "#"c Then
                result &= digitChars(idx)
                idx += 1
            Else
                result &= c
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Fills # positions with successive characters of code; surplus # marks are dropped and
    ''' surplus code characters ignored, so ##-## with ABC gives AB-C.
    ''' </summary>
    Public Function ReplaceStringPlaceholders(ByVal Template As String, ByVal code As String) As String
        Dim codeChars As Char() = code.ToCharArray()
        Dim c As Char
        Dim idx As Integer
        Dim result As String = ""
        For Each c In Template
            If c = "#"c Then
                If idx + 1 <= codeChars.Length Then
                    result &= codeChars(idx)
                    idx += 1
                End If
            Else
                result &= c
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Zero-pads through a template of StrLenght # marks: FormatInteger(7, 3) gives 007; a length
    ''' of 0 gives an empty string.
    ''' </summary>
    Public Function FormatInteger(ByVal Number As Integer, ByVal StrLenght As Integer) As String
        Dim placeholderTemplate As String = ""
        For i As Integer = 1 To StrLenght
            placeholderTemplate &= "#"
        Next
        Return ReplaceNumericPlaceholders(placeholderTemplate, Number)
    End Function

#End Region

#Region "Debug function"

    ''' <summary>
    ''' Bypasses all debug settings and levels.
    ''' </summary>
    Public Sub System_DEBUG(ByVal sMessage As String)
        OutputDebugString(sMessage)
    End Sub

    Public Sub RD_DEBUG(ByVal sMessage As String)
        RD_DEBUG(sMessage, 1)
    End Sub

    Public Sub RD_DEBUG_WEB(ByVal sMessage As String)
        RD_DEBUG_WEB(sMessage, 1)
    End Sub

    Public Sub RD_DEBUG_RAS(ByVal sMessage As String)
        RD_DEBUG_RAS(sMessage, 1)
    End Sub

    ''' <summary>
    ''' The early level test applies only once settings are known; RD_Output_Debug reads the
    ''' settings and repeats the test itself, so an early call is filtered correctly as well.
    ''' </summary>
    Public Sub RD_DEBUG(ByVal DebugMessage As String, ByVal DebugLevel As Integer)
        If RdDebugOn Then
            ' Configuration in execution 
            If DebugLevel > RdDebugLevel Then
                Exit Sub
            End If
        End If
        RD_Output_Debug(DebugMessage, DebugLevel, False, False)
    End Sub

    ''' <summary>
    ''' Placeholders %1, %2 and so on are replaced by the parameters in order; there is no early
    ''' level test here, RD_Output_Debug does the filtering.
    ''' </summary>
    Public Sub RD_DEBUG(ByVal DebugMessage As String, ByVal DebugLevel As Integer, ByVal ParamArray param As String())
        DebugMessage = _ReplaceParams(DebugMessage, param)
        RD_Output_Debug(DebugMessage, DebugLevel, False, False)
    End Sub
    ''' <summary>
    ''' Desktop channel at level 2 with a fixed text prefix, so it appears only when the desktop
    ''' level is at least 2.
    ''' </summary>
    Public Sub CL_DEBUG(ByVal DebugMessage As String, ByVal ParamArray param As String())
        DebugMessage = _ReplaceParams(DebugMessage, param)
        RD_Output_Debug("CadLayer: " & DebugMessage, 2, False, False)
    End Sub

    Public Sub WEBAPI_DEBUG(ByVal DebugMessage As String)
        ' Web channel at level 1 with a WebApi prefix and no early level test.
        RD_Output_Debug("WebApi: " & DebugMessage, 1, True, False)
    End Sub

    Public Sub WEBAPI_DEBUG(ByVal DebugMessage As String, ByVal DebugLevel As Integer)
        If WebDebugOn Then
            ' Configuration in execution 
            If DebugLevel > WebDebugLevel Then
                Exit Sub
            End If
        End If
        RD_Output_Debug("WebApi: " & DebugMessage, DebugLevel, True, False)
    End Sub

    Public Sub WEBAPI_DEBUG(ByVal DebugMessage As String, ByVal DebugLevel As Integer, ByVal ParamArray param As String())
        If WebDebugOn Then
            ' Configuration in execution 
            If DebugLevel > WebDebugLevel Then
                Exit Sub
            End If
        End If
        DebugMessage = _ReplaceParams(DebugMessage, param)
        RD_Output_Debug("WebApi: " & DebugMessage, DebugLevel, True, False)
    End Sub

    ''' <summary>
    ''' Web channel without the prefix; the early test mirrors RD_DEBUG.
    ''' </summary>
    Public Sub RD_DEBUG_WEB(ByVal DebugMessage As String, ByVal DebugLevel As Integer)
        ' WEB API Configuration in execution only if specified
        If WebDebugOn Then
            ' Configuration in execution 
            If DebugLevel > WebDebugLevel Then
                Exit Sub
            End If
        End If
        RD_Output_Debug(DebugMessage, DebugLevel, True, False)
    End Sub

    ''' <summary>
    ''' Same pattern for the RAS channel.
    ''' </summary>
    Public Sub RD_DEBUG_RAS(ByVal DebugMessage As String, ByVal DebugLevel As Integer)
        ' RAS Configuration in execution only if specified
        If RasDebugOn Then
            ' Configuration in execution 
            If DebugLevel > RasDebugLevel Then
                Exit Sub
            End If
        End If
        RD_Output_Debug(DebugMessage, DebugLevel, False, True)
    End Sub

    ''' <summary>
    ''' Central output path. It re-parses the settings when needed, drops the message unless its
    ''' channel is on and its level fits, prefixes it with the channel and level bucket and
    ''' optionally the working set, writes it to the debugger, and then optionally appends it to a
    ''' log file and shows it in a box. All errors are caught and reported to the debugger, so
    ''' tracing never throws into the caller.
    ''' </summary>
    Private Sub RD_Output_Debug(ByVal DebugMessage As String, ByVal DebugLevel As Integer, ByVal WebMode As Boolean, ByVal RasMode As Boolean)
        ' Static keeps the log file path for the process lifetime, so RD_DEBUG_FILE is read only
        ' once.
        Static _TEMP_DEBUG_FILE As String
        Try
            ' A changed override forces a new parse on this very call.
            If (RdDebugOverride <> ApplicationMode.RD_DEBUG_OVERRIDE) Then EnvReaded = False

            If Not EnvReaded Then
                Dim dbg As String = ""
                Dim strDbgLevel As String = ""
                RdDebugOverride = ApplicationMode.RD_DEBUG_OVERRIDE
                dbg &= RdDebugOverride
                ' The override comes first, then the RD_DEBUG variable, and the combined text is
                ' parsed as one; the numeric presets below match only when the combined text is
                ' exactly that digit.
                dbg &= Environ("RD_DEBUG")
                EnvReaded = True
                ' special string
                Select Case (dbg)
                    ' Nothing configured: the parse is marked done and this message is dropped;
                    ' later calls skip parsing and rely on the flags as they stand.
                    Case ""
                        ' INTERACTIVE visual mode only
                        Exit Sub
                    ' Presets: 1 and 2 enable only the desktop channel at that level; 3 adds the
                    ' web channel at level 1 with desktop up to 10; 4, 5 and 6 enable all three
                    ' channels up to 10. None of them sets MEM, FILE or MSG.
                    Case "1"
                        RdDebugOn = True
                        WebDebugOn = False
                        RasDebugOn = False
                        RdDebugLevel = 1
                        WebDebugLevel = 0
                        RasDebugLevel = 0
                    Case "2"
                        RdDebugOn = True
                        WebDebugOn = False
                        RasDebugOn = False
                        RdDebugLevel = 2
                        WebDebugLevel = 0
                        RasDebugLevel = 0
                    Case "3"
                        RdDebugOn = True
                        WebDebugOn = True
                        RasDebugOn = False
                        RdDebugLevel = 10
                        WebDebugLevel = 1
                        RasDebugLevel = 0
                    Case "4", "5", "6"
                        RdDebugOn = True
                        WebDebugOn = True
                        RasDebugOn = True
                        RdDebugLevel = 10
                        WebDebugLevel = 10
                        RasDebugLevel = 10
                    Case Else
                        ' Free-form settings. A tag such as (RDC=3) sets the desktop level; a
                        ' value of 0 disables the channel and removes the RDC letters so the
                        ' bare-word test below cannot switch it back on. WEB and RAS follow the
                        ' same pattern.
                        RdDebugOn = DecodeTagInString(dbg, "(RDC=", strDbgLevel)
                        If RdDebugOn Then
                            RdDebugLevel = CSafeInt(strDbgLevel)
                            If RdDebugLevel <= 0 Then RdDebugOn = False
                            If RdDebugLevel = 0 Then dbg = dbg.Replace("RDC", "")
                        End If
                        WebDebugOn = DecodeTagInString(dbg, "(WEB=", strDbgLevel)
                        If WebDebugOn Then
                            WebDebugLevel = CSafeInt(strDbgLevel)
                            If WebDebugLevel <= 0 Then WebDebugOn = False
                            If WebDebugLevel = 0 Then dbg = dbg.Replace("WEB", "")
                        End If
                        RasDebugOn = DecodeTagInString(dbg, "(RAS=", strDbgLevel)
                        If RasDebugOn Then
                            RasDebugLevel = CSafeInt(strDbgLevel)
                            If RasDebugLevel <= 0 Then RasDebugOn = False
                            If RasDebugLevel = 0 Then dbg = dbg.Replace("RAS", "")
                        End If
                        ' A bare channel word anywhere in the text, matched as a case-insensitive
                        ' substring, enables that channel at level 1 when no tag already did, so
                        ' RD_DEBUG=RDC gives desktop level 1.
                        If Not RdDebugOn Then
                            If IsTagInString(dbg, "RDC") Then
                                ' always enabled if present
                                RdDebugOn = True
                                RdDebugLevel = 1
                            End If
                        End If
                        If Not WebDebugOn Then
                            If IsTagInString(dbg, "WEB") Then
                                ' always enabled if present
                                WebDebugOn = True
                                WebDebugLevel = 1
                            End If
                        End If
                        If Not RasDebugOn Then
                            If IsTagInString(dbg, "RAS") Then
                                ' always enabled if present
                                RasDebugOn = True
                                RasDebugLevel = 1
                            End If
                        End If
                        ' MEM, FILE and MSG are substring tests too, so RDC FILE MEM gives desktop
                        ' level 1 with file logging and a memory prefix.
                        MemDebugOn = IsTagInString(dbg, "MEM")
                        FileDebugOn = IsTagInString(dbg, "FILE")
                        MsgDebugOn = IsTagInString(dbg, "MSG")

                        ' AUTO asks the user every time the settings are parsed; Yes enables all
                        ' channels at level 999 with file logging and no message boxes, No keeps
                        ' whatever was parsed.
                        If IsTagInString(dbg, "AUTO") Then
                            Dim txt As String
                            txt = Path2File(Application.ExecutablePath)
                            ' get validation from user
                            Dim result As DialogResult = MessageBox.Show(txt & ControlChars.NewLine & ControlChars.NewLine &
                              "Enable DEBUG output for this GardeFen session ?",
                              "GardeFen Debug Mode", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                            If result = DialogResult.Yes Then
                                ' Enable debug
                                RdDebugOn = True
                                RdDebugLevel = 999
                                WebDebugOn = True
                                WebDebugLevel = 999
                                RasDebugOn = True
                                RasDebugLevel = 999
                                FileDebugOn = True
                                MsgDebugOn = False
                            End If
                        End If
                End Select
            End If

            ' Cheapest exit once settings are known and nothing is enabled; empty messages are
            ' dropped too.
            If Not RdDebugOn AndAlso Not WebDebugOn AndAlso Not RasDebugOn Then Exit Sub
            If DebugMessage = "" Then Exit Sub

            Dim LevelStr As String = ""
            Dim strDebugMess As String

            ' The caller picks the channel; each channel is tested against its own on-flag and
            ' level, and levels 0 and 1 share the (1) prefix while 4 and above share (4+).
            If WebMode Then
                ' WEB API Configuration in execution only if specified
                If Not WebDebugOn Then
                    Exit Sub
                End If

                ' Configuration in execution 
                If DebugLevel > WebDebugLevel Then
                    Exit Sub
                End If
                Select Case DebugLevel
                    Case 0, 1
                        LevelStr = "WEB(1): "
                    Case 2
                        LevelStr = "WEB(2): "
                    Case 3
                        LevelStr = "WEB(3): "
                    Case Else
                        LevelStr = "WEB(4+): "
                End Select

            ElseIf RasMode Then
                ' RAS Client (obsolete) Configuration in execution only if specified
                If Not RasDebugOn Then Exit Sub

                ' Configuration in execution
                If DebugLevel > RasDebugLevel Then
                    Exit Sub
                End If
                Select Case DebugLevel
                    Case 0, 1
                        LevelStr = "RAS(1): "
                    Case 2
                        LevelStr = "RAS(2): "
                    Case 3
                        LevelStr = "RAS(3): "
                    Case Else
                        LevelStr = "RAS(4+): "
                End Select
            Else
                ' Desktop GardeFen Configuration in execution only if specified
                If Not RdDebugOn Then Exit Sub

                ' Configuration in execution
                If DebugLevel > RdDebugLevel Then
                    Exit Sub
                End If
                Select Case DebugLevel
                    Case 0, 1
                        LevelStr = "RDC(1): "
                    Case 2
                        LevelStr = "RDC(2): "
                    Case 3
                        LevelStr = "RDC(3): "
                    Case Else
                        LevelStr = "RDC(4+): "
                End Select
            End If

            strDebugMess = LevelStr & DebugMessage

            Dim MemUsage As String
            If MemDebugOn Then
                ' WorkingSet is the process's physical memory in bytes at this moment.
                MemUsage = "[MEM: " & My.Application.Info.WorkingSet & "] "

                strDebugMess = MemUsage & strDebugMess
            End If

            OutputDebugString(strDebugMess)

            If FileDebugOn Then
                Try
                    ' First use picks RD_DEBUG_FILE if set, otherwise RD_DEBUG.LOG on the current
                    ' user's desktop.
                    If _TEMP_DEBUG_FILE Is Nothing Then
                        Dim customFile As String = Environ("RD_DEBUG_FILE")
                        If customFile <> "" Then
                            _TEMP_DEBUG_FILE = customFile
                        Else
                            _TEMP_DEBUG_FILE = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "RD_DEBUG.LOG")
                        End If
                    End If
                    ' The file is opened in shared append mode and closed again for every line, so
                    ' other programs can read it meanwhile and each line is on disk once written.
                    Dim Fnum As Integer = FreeFile()
                    FileOpen(Fnum, _TEMP_DEBUG_FILE, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
                    ' Now is turned into text with current-culture rules.
                    PrintLine(Fnum, "[" & Now & "] " & strDebugMess)              'Write text
                    FileClose(Fnum)
                Catch ex As Exception
                    Dim dbg As String = "RD_Output_Debug: " & ex.Message
                    ' File errors go only to the debugger; the message itself was already written
                    ' there.
                    OutputDebugString(dbg)
                End Try
            End If

            If MsgDebugOn Then
                ' One modal box per message: each traced call blocks until the box is dismissed.
                MsgBox(strDebugMess, MsgBoxStyle.Information, "RD Debug Message")
            End If
        Catch ex As Exception
            Dim dbg As String = "RD_Output_Debug: " & ex.Message
            OutputDebugString(dbg)
        End Try
    End Sub

    ''' <summary>
    ''' Shorthand for the desktop channel at level 1 without an early level test; ErrHandler logs
    ''' its report through it.
    ''' </summary>
    Public Sub DBG(ByVal DebugMessage As String)
        RD_Output_Debug(DebugMessage, 1, False, False)
    End Sub

    Public Sub DBG(ByVal message As String, ByVal ParamArray a() As String)
        message = _ReplaceParams(message, a)
        RD_Output_Debug(message, 1, False, False)
    End Sub

    ''' <summary>
    ''' Replaces every %1 with the first parameter, %2 with the second and so on; unused
    ''' placeholders stay, and a Nothing parameter removes its placeholder because
    ''' StringBuilder.Replace treats Nothing as empty. open %1 in %2 with a.txt and dir gives open
    ''' a.txt in dir.
    ''' </summary>
    Private Function _ReplaceParams(ByVal message As String, ByVal ParamArray params() As String) As String
        If params Is Nothing OrElse params.Length = 0 Then
            Return message
        End If

        Dim sb As New StringBuilder()
        sb.Append(message)

        Dim i As Integer = 0
        For Each param As String In params
            i += 1
            sb.Replace("%" & i.ToString(), param)
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Throttle shared by every caller of this overload: True on the first call and then whenever
    ''' at least msecs have passed since the last True; otherwise the function ends without a Return
    ''' and yields False.
    ''' </summary>
    Public Function ExecuteOnlyEvery(ByVal msecs As Integer) As Boolean
        ' The literal #12:00:00 AM# equals the default Date value, which marks that no call has
        ' happened yet.
        If OLD_CODE_DATE = #12:00:00 AM# Then
            OLD_CODE_DATE = Now()
            Return True
        Else
            If ((Now - OLD_CODE_DATE).TotalMilliseconds >= msecs) Then
                OLD_CODE_DATE = Now()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Time of the last True answer of the single-throttle overload.
    ''' </summary>
    Private OLD_CODE_DATE As Date

    ''' <summary>
    ''' Same throttle kept separately per ID, so different IDs never hold each other back.
    ''' </summary>
    Public Function ExecuteOnlyEvery(ByVal ID As String, ByVal msecs As Integer) As Boolean
        Dim dt As Date
        If (OLD_CODE_DATEList Is Nothing) Then
            OLD_CODE_DATEList = New Dictionary(Of String, Date)()
        End If
        dt = #12:00:00 AM#
        ' A missing key leaves dt at the default Date, which is treated as a first call.
        OLD_CODE_DATEList.TryGetValue(ID, dt)

        If dt = #12:00:00 AM# Then
            dt = Now()
            OLD_CODE_DATEList.Add(ID, dt)
            Return True
        Else
            If ((Now - dt).TotalMilliseconds >= msecs) Then
                OLD_CODE_DATEList(ID) = Now()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Created on first use by the per-ID throttle; entries are never removed.
    ''' </summary>
    Private OLD_CODE_DATEList As Dictionary(Of String, Date)

    ''' <summary>
    ''' Accepts only true and false in any letter case, not the wider word list of Str2Bool, and
    ''' does not trim.
    ''' </summary>
    Public Function IsBoolean(ByVal val As String) As Boolean
        Select Case val.ToLowerInvariant()
            Case S_YES, S_NO
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Returns True if the pattern is a valid regular expression.
    ''' </summary>
    Public Function IsValidRegularExpression(ByVal regex As String) As Boolean
        ' Constructing the Regex validates the pattern; a throwing constructor leaves the function
        ' at its default False.
        Try
            Dim reg As New Regex(regex)
            Return True
        Catch
            ' bad pattern for some reason...
        End Try
    End Function

    ''' <summary>
    ''' With UseCommonWillcards the pattern is a file-style mask: * and ? are wildcards, a leading !
    ''' negates, and a comma list combines masks. Without it the pattern is a plain regular
    ''' expression. Matching ignores case in both modes.
    ''' </summary>
    Public Function IsRegExpMatching(ByVal str As String, ByVal regexp As String, ByVal UseCommonWillcards As Boolean) As Boolean
        Dim Result As Boolean = False
        If UseCommonWillcards Then
            ' Es: *.csv, *.txt will match both csv and txt file 
            If regexp.Contains(",") Then
                ' List rule: any ! item whose mask the text matches returns False at once;
                ' otherwise any item that matches, including a ! item that did not exclude the
                ' text, makes the result True. So *.txt,!temp* rejects temp1.txt and accepts
                ' a.txt, and a.csv is accepted through the ! item.
                Dim list As String() = regexp.Split(","c)
                For Each item As String In list
                    If item = "" Then Continue For
                    Dim res As Boolean = IsRegExpMatching(str, item, UseCommonWillcards)
                    If item.StartsWith("!") And (res = False) Then Return False
                    If res Then Result = True
                Next
                Return Result
            End If
        End If

        Dim newRegExp As String = regexp
        Dim negate As Boolean = False
        If UseCommonWillcards Then
            ' !*.csv: will match every file not ending in csv
            If newRegExp.StartsWith("!") Then
                negate = True
                newRegExp = newRegExp.Substring(1)
            End If
            ' *xxx -> .*xxx$
            If newRegExp.StartsWith("*") = False Then
                ' Masks not starting with * are anchored at the start and masks not ending with *
                ' at the end, so *.csv becomes .*.csv$ after the wildcard replacement below.
                If newRegExp.StartsWith("^") = False Then
                    newRegExp = "^" & newRegExp
                End If
            End If
            If newRegExp.EndsWith("*") = False Then
                If newRegExp.EndsWith("$") = False Then
                    newRegExp = newRegExp & "$"
                End If
            End If
            ' ???.csv -> ....csv
            newRegExp = newRegExp.Replace("?", ".")
            ' * becomes .* so it matches any run of characters, including none.
            newRegExp = newRegExp.Replace("*", ".*")
        End If
        ' Singleline lets . also match line breaks, so masks apply across multi-line text.
        Dim regExpr As New Regex(newRegExp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If negate Then
            Return Not regExpr.IsMatch(str)
        End If
        Return regExpr.IsMatch(str)
    End Function

    ''' <summary>
    ''' Clamp for any IComparable value; value and limits must be of comparable types, since
    ''' CompareTo of a boxed Integer throws when given a Double. OutOfRange is set on every path: 12
    ''' in 0..10 gives 10 and True.
    ''' </summary>
    Public Function KeepInRange(ByVal value As Object, ByVal lowLimit As Object, ByVal highLimit As Object, Optional ByRef OutOfRange As Boolean = False) As Object
        Dim value1 As IComparable = DirectCast(value, IComparable)
        If value1.CompareTo(lowLimit) < 0 Then
            OutOfRange = True
            Return lowLimit
        End If
        If value1.CompareTo(highLimit) > 0 Then
            OutOfRange = True
            Return highLimit
        End If
        OutOfRange = False
        Return value
    End Function

    ''' <summary>
    ''' Typed alternative to IIf that avoids Object results and casts; both texts are still
    ''' evaluated by the caller before the call.
    ''' </summary>
    Public Function IIfStr(ByVal condition As Boolean, ByVal trueText As String, ByVal falseText As String) As String
        If condition Then
            Return trueText
        Else
            Return falseText
        End If
    End Function

    ''' <summary>
    ''' Remove CRLF, CR or LF and spaces at beginning and end
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TrimCrLf(ByVal str As String) As String
        Dim result As String
        ' Trim with CR and LF removes any mix of them at both ends, then VB Trim removes spaces:
        ' CRLF, space, x, space, CRLF ends as x. Tabs are not removed.
        result = str.Trim(vbCrLf.ToCharArray())
        result = Trim(result)
        Return result
    End Function

    ''' <summary>
    ''' Case-insensitive replace string
    ''' </summary>
    ''' <param name="input"></param>
    ''' <param name="search"></param>
    ''' <param name="replacement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReplaceCaseInsensitive(ByVal input As String, ByVal search As String, ByVal replacement As String) As String
        ' The search text is escaped so regex symbols match literally, and $ in the replacement is
        ' doubled so it is inserted as is instead of naming a group: replacing . with $ in A.b.a
        ' gives A$b$a.
        Return Regex.Replace(input, Regex.Escape(search), replacement.Replace("$", "$$"), RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' CONFIGURATOR ONLY 
    ''' Appends a tag (like [NOCASE]) to a string if it is not already
    ''' present (case-insensitive check), so that directives can be kept
    ''' in the string itself.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    Public Function AddTagInString(ByVal str As String, ByVal tag As String) As String
        If str = "" Then
            Return tag
        End If
        If tag = "" Then
            Return str
        End If
        If str.IndexOf(tag, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return str
        End If
        Return str & tag
    End Function

    Public Function RemoveTagInString(ByVal str As String, ByVal tag As String) As String
        If str = "" Then
            Return ""
        End If
        If tag = "" Then
            Return str
        End If
        Return str.Replace(tag, "")
    End Function

    Public Function RemoveTagValueInString(ByVal str As String, ByVal tag As String) As String
        If str = "" Then
            Return ""
        End If
        If tag = "" Then
            Return str
        End If
        Dim value As String = ""
        If DecodeTagInString(str, tag, value) Then
            Select Case tag.Chars(0)
                Case "("c
                    Return RemoveTagInString(str, tag & value & ")")
                Case "{"c
                    Return RemoveTagInString(str, tag & value & "}")
                Case "["c
                    Return RemoveTagInString(str, tag & value & "]")
                Case "<"c
                    Return RemoveTagInString(str, tag & value & ">")
            End Select
        End If
        Return str
    End Function

    Public Function IsTagInString(ByVal str As String, ByVal tag As String) As Boolean
        Dim result As Boolean
        If str = "" Then
            result = False
        ElseIf tag = "" Then
            result = False
        ElseIf str.IndexOf(tag, StringComparison.OrdinalIgnoreCase) >= 0 Then
            ' case insensitive version 
            result = True
        End If
        Return result
    End Function

    Public Function IsTagInString(ByVal str As String, ByVal tag As String()) As Boolean
        Dim result As Boolean
        If str = "" Then
            result = False
        ElseIf tag Is Nothing Then
            result = False
        Else
            For Each t As String In tag
                ' case insensitive version 
                If IsTagInString(str, t) Then
                    Return True
                End If
            Next
        End If
        Return result
    End Function

    Public Function IsTagInStringCS(ByVal str As String, ByVal tag As String) As Boolean
        Dim result As Boolean
        If str = "" Then
            result = False
        ElseIf tag = "" Then
            result = False
        ElseIf str.IndexOf(tag) >= 0 Then
            ' case sensitive version 
            result = True
        End If
        Return result
    End Function

    Public Function DecodeTagInString(ByVal str As String, ByVal tag As String, ByRef value As String) As Boolean
        If str = "" Then
            Return False
        End If
        If tag = "" Then
            Return False
        End If

        Dim taglen As Integer = tag.Length
        Dim startpos As Integer = str.IndexOf(tag, StringComparison.OrdinalIgnoreCase)
        If startpos < 0 Then
            Return False
        End If
        Dim OpenedToken As Char
        Dim ClosedToken As Char

        OpenedToken = tag.Chars(0)
        Select Case OpenedToken
            Case "("c
                ClosedToken = ")"c
            Case "{"c
                ClosedToken = "}"c
            Case "["c
                ClosedToken = "]"c
            Case "<"c
                ClosedToken = ">"c
            Case Else
                Return False
        End Select

        Dim endpos As Integer = str.IndexOf(ClosedToken, startpos + taglen)
        If endpos < 0 Then
            Return False
        End If
        value = str.Substring(startpos + taglen, endpos - startpos - taglen)
        If value.IndexOf(OpenedToken) >= 0 Then
            Dim pos2 As Integer = 1
            Dim i As Integer
            For i = startpos + taglen To str.Length - 1
                If str.Chars(i) = OpenedToken Then
                    pos2 += 1
                End If
                If str.Chars(i) = ClosedToken Then
                    pos2 -= 1
                End If
                If pos2 = 0 Then
                    Exit For
                End If
            Next
            If pos2 <> 0 Then
                Return False
            End If

            value = str.Substring(startpos + taglen, i - startpos - taglen)
        End If
        Return True
    End Function

    Public Function DecodeTagInStringInt(ByVal str As String, ByVal tag As String, ByRef value As Integer) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue) Then
            value = CSafeInt(txtvalue)
            Return True
        End If
    End Function

    Public Function DecodeTagInStringDbl(ByVal str As String, ByVal tag As String, ByRef value As Double) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue) Then
            value = CSafeDbl(txtvalue)
            Return True
        End If
    End Function

    Public Function DecodeTagInStringBool(ByVal str As String, ByVal tag As String, ByRef value As Boolean) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue) Then
            value = CSafeBool(txtvalue)
            Return True
        End If
    End Function

    Public Function IsTagInList(ByVal item As String, ByVal list As String, ByVal sep As String) As Boolean
        If String.IsNullOrWhiteSpace(list) Then
            Return False
        End If
        If sep = "" Then
            sep = ","
        End If
        Dim items As String() = list.Split(CChar(sep))
        For Each iitem As String In items
            If StrComp(item, iitem.Trim, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private StringHashTable As Hashtable
    Private Const TagHashTableMaxSize_Def As Integer = 2048
    Private Const TagHashTableThreshold_Def As Integer = TagHashTableMaxSize_Def - 2
    ''' <summary>
    ''' RDC Configuration only
    ''' Cached version of IsTagInString: results are kept per string and tag
    ''' to avoid searching again what was already checked.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    Public Function IsTagInString(ByVal str As String, ByVal tag As String, ByVal Cached As Boolean) As Boolean
        If Not Cached Then
            Return IsTagInString(str, tag)
        End If
        If str = "" Then
            Return False
        End If
        If tag = "" Then
            Return False
        End If

        If StringHashTable Is Nothing Then
            StringHashTable = New Hashtable(TagHashTableMaxSize_Def, StringComparer.InvariantCulture)
        End If

        SyncLock StringHashTable.SyncRoot
            If StringHashTable.Count >= TagHashTableThreshold_Def Then
                ' Make room (max cache entries = Max textentries + (item ID * params))
                StringHashTable.Clear()

                Dim dbg As String = "RDCFusion: Cleared IsTagInString() Cache (2K entries)"
                OutputDebugString(dbg)
            End If

            If StringHashTable.ContainsKey(str) Then
                Dim tagHashTbl As Hashtable = DirectCast(StringHashTable.Item(str), Hashtable)
                If tagHashTbl.ContainsKey(tag) Then
                    Return CBool(tagHashTbl.Item(tag))
                Else
                    Dim result As Boolean = IsTagInString(str, tag)
                    tagHashTbl.Add(tag, result)
                    Return result
                End If
            Else
                Dim newitem As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)
                Dim result As Boolean = IsTagInString(str, tag)
                newitem.Add(tag, result)
                StringHashTable.Add(str, newitem)
                Return result

            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' RDC Configuration only
    ''' Cached version of DecodeTagInString: returns the cached value
    ''' if the tag was already decoded in the string.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="tag"></param>
    ''' <param name="value"></param>
    ''' <param name="Cached"></param>
    ''' <returns></returns>
    Public Function DecodeTagInString(ByVal str As String, ByVal tag As String, ByRef value As String, ByVal Cached As Boolean) As Boolean
        If Not Cached Then
            Return DecodeTagInString(str, tag, value)
        End If
        If str = "" Then
            Return False
        End If
        If tag = "" Then
            Return False
        End If

        If StringHashTable Is Nothing Then
            StringHashTable = New Hashtable(TagHashTableMaxSize_Def, StringComparer.InvariantCulture)
        End If

        SyncLock StringHashTable.SyncRoot
            If StringHashTable.Count >= TagHashTableThreshold_Def Then
                ' Make room (max cache entries = Max textentries + (item ID * params))
                StringHashTable.Clear()

                Dim dbg As String = "RDCFusion: Cleared DecodeTagInString() Cache (2K entries)"
                OutputDebugString(dbg)
            End If

            If StringHashTable.ContainsKey(str) Then
                Dim tagHashTbl As Hashtable = DirectCast(StringHashTable.Item(str), Hashtable)
                If tagHashTbl.ContainsKey(tag) Then
                    Dim obj As Object = tagHashTbl.Item(tag)
                    If obj Is Nothing Then
                        Return False
                    Else
                        value = CStr(obj)
                        Return True
                    End If
                Else
                    Dim result As Boolean = DecodeTagInString(str, tag, value)
                    If result Then
                        tagHashTbl.Add(tag, value)
                    Else
                        tagHashTbl.Add(tag, Nothing)
                    End If
                    Return result
                End If
            Else
                Dim newitem As Hashtable = New Hashtable(StringComparer.InvariantCultureIgnoreCase)
                Dim result As Boolean = DecodeTagInString(str, tag, value)
                If result Then
                    newitem.Add(tag, value)
                Else
                    newitem.Add(tag, Nothing)
                End If
                StringHashTable.Add(str, newitem)
                Return result

            End If
        End SyncLock
    End Function

    Public Function DecodeTagInStringInt(ByVal str As String, ByVal tag As String, ByRef value As Integer, ByVal Cached As Boolean) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue, Cached) Then
            value = CSafeInt(txtvalue)
            Return True
        End If
    End Function

    Public Function DecodeTagInStringDbl(ByVal str As String, ByVal tag As String, ByRef value As Double, ByVal Cached As Boolean) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue, Cached) Then
            value = CSafeDbl(txtvalue)
            Return True
        End If
    End Function

    Public Function DecodeTagInStringBool(ByVal str As String, ByVal tag As String, ByRef value As Boolean, ByVal Cached As Boolean) As Boolean
        Dim txtvalue As String = ""

        If DecodeTagInString(str, tag, txtvalue, Cached) Then
            value = CSafeBool(txtvalue)
            Return True
        End If
    End Function

    Public Function ExtractStrBetweenChars(ByVal str As String, ByVal FromChar As String, ByVal ToChar As String) As String
        Dim startpos As Integer
        Dim endpos As Integer

        If str Is Nothing Then
            Return ""
        End If

        If FromChar = "" Then
            startpos = 0
        Else
            startpos = str.ToUpperInvariant().IndexOf(FromChar.ToUpperInvariant())
            If startpos < 0 Then
                Return ""
            End If
            startpos += FromChar.Length
        End If

        If ToChar = "" Then
            endpos = str.Length - 1
        Else
            endpos = str.ToUpperInvariant().IndexOf(ToChar.ToUpperInvariant(), startpos)
            If endpos < 0 Then
                Return ""
            End If
            endpos -= 1
        End If

        If endpos < startpos Then
            Return ""
        End If

        Return str.Substring(startpos, endpos - startpos + 1)
    End Function

    ''' <summary>
    ''' Extracts the substring between the first FromChar and the last ToChar
    ''' (markers excluded)
    ''' </summary>
    ''' <param name="str">raw data</param>
    ''' <param name="FromChar">start marker</param>
    ''' <param name="ToChar">end marker</param>
    ''' <returns>extracted data</returns>
    ''' <remarks></remarks>
    Public Function ExtractStrWideFromTo(ByVal str As String, ByVal FromChar As String, ByVal ToChar As String) As String
        Dim startpos As Integer
        Dim endpos As Integer

        If str Is Nothing Then
            Return ""
        End If

        If FromChar = "" Then
            startpos = 0
        Else
            startpos = str.ToUpperInvariant().IndexOf(FromChar.ToUpperInvariant())
            If startpos < 0 Then
                Return ""
            End If
            startpos += FromChar.Length
        End If

        If ToChar = "" Then
            endpos = str.Length - 1
        Else
            endpos = str.ToUpperInvariant().LastIndexOf(ToChar.ToUpperInvariant())
            If endpos < 0 Then
                Return ""
            End If
            endpos -= 1
        End If

        If endpos < startpos Then
            Return ""
        End If

        Return str.Substring(startpos, endpos - startpos + 1)
    End Function

    ''' <summary>
    ''' Extracts a substring between the property specified and the first separator;
    ''' a leading "=" is stripped out (unless the whole string ends with "=")
    ''' </summary>
    ''' <param name="str">input string</param>
    ''' <param name="PropertyName">property name</param>
    ''' <param name="CharSeparators">chars that end the extraction</param>
    ''' <returns>property value</returns>
    ''' <remarks></remarks>
    Public Function ExtractStrPropertyValue(ByVal str As String, ByVal PropertyName As String, ByVal CharSeparators As String) As String
        Dim startpos As Integer
        Dim endpos As Integer
        Dim PropertyValue As String = ""

        If str Is Nothing Then
            Return ""
        End If

        startpos = str.ToUpperInvariant().IndexOf(PropertyName.ToUpperInvariant())
        If startpos < 0 Then
            Return ""
        Else
            startpos += PropertyName.Length
            For endpos = startpos To str.Length - 1
                If CharSeparators.Contains(str.Chars(endpos)) Then Exit For
            Next
        End If

        PropertyValue = str.Substring(startpos, endpos - startpos)
        If Not str.EndsWith("=") Then
            If PropertyValue.StartsWith("=") Then
                PropertyValue = PropertyValue.Substring(1)
            End If
        End If

        Return PropertyValue
    End Function

    Public Function ExtractStrOutsideChars(ByVal str As String, ByVal FromChar As String, ByRef ToChar As String) As String
        Dim startpos As Integer
        Dim endpos As Integer

        If str Is Nothing Then
            Return ""
        End If

        If FromChar = "" Then
            startpos = 0
        Else
            startpos = str.ToUpperInvariant().IndexOf(FromChar.ToUpperInvariant())
            If startpos < 0 Then
                Return str
            End If
        End If

        If ToChar = "" Then
            endpos = str.Length - 1
        Else
            endpos = str.ToUpperInvariant().IndexOf(ToChar.ToUpperInvariant(), Math.Max(startpos, startpos + FromChar.Length - 1))
            If endpos < 0 Then
                Return str
            End If
            endpos += ToChar.Length
        End If

        If endpos < startpos Then
            Return str
        End If

        Return str.Substring(0, startpos) & str.Substring(endpos)
    End Function

    Public Function ExtractStrAfterChar(ByVal str As String, ByVal LastChar As String) As String
        Dim startpos As Integer

        If str Is Nothing Then
            Return ""
        End If

        startpos = str.ToUpperInvariant().IndexOf(LastChar.ToUpperInvariant())
        If startpos < 0 Then
            Return ""
        End If

        Return str.Substring(startpos + 1)
    End Function

    Public Function IsSameString(ByVal str1 As String, ByVal str2 As String) As Boolean
        Return IsSameString(str1, str2, True)
    End Function

    Public Function IsSameString(ByVal str1 As String, ByVal str2 As String, ByVal ignoreCase As Boolean) As Boolean
        If (ignoreCase) Then
            Return String.Equals(str1, str2, StringComparison.InvariantCultureIgnoreCase)
        End If
        Return String.Equals(str1, str2)
    End Function

    Public Function IsSameStringAutoLike(ByVal str1 As String, ByVal str2 As String) As Boolean
        Dim result As Boolean = False
        If IsTagInString(str2, "*") OrElse IsTagInString(str2, "?") Then
            result = StringsUtil.SafeToLower(str1) Like StringsUtil.SafeToLower(str2)
            Return result
        End If
        If (IsTagInString(str1, "*") Or IsTagInString(str1, "?")) Then
            result = StringsUtil.SafeToLower(str2) Like StringsUtil.SafeToLower(str1)
            Return result
        End If
        result = IsSameString(str1, str2, True)
        Return result
    End Function

    Public Function DecodeUrlParamList(ByVal UrlParamList As String, ByRef OutPropNum As Integer, ByRef OutPropNameArray As String(), ByRef OutPropValArray As String()) As Boolean

        Dim values As String()
        Dim value As String

        OutPropNum = 0
        ReDim OutPropNameArray(0)
        ReDim OutPropValArray(0)

        If UrlParamList = "" Then
            Return False
        End If
        values = Split(UrlParamList, "&")
        For Each value In values
            If value = "" Then
                Continue For
            End If
            ReDim Preserve OutPropNameArray(OutPropNum)
            ReDim Preserve OutPropValArray(OutPropNum)

            If IsTagInString(value, "=") Then
                Dim pair As String() = Split(value, "=")
                OutPropNameArray(OutPropNum) = pair(0).Trim()
                OutPropValArray(OutPropNum) = pair(1)
            Else
                OutPropNameArray(OutPropNum) = value.Trim()
                OutPropValArray(OutPropNum) = ""
            End If
            OutPropNum += 1
        Next
        Return True
    End Function

    Public Function DecodeParamList(ByVal UrlParamList As String, ByRef OutPropNum As Integer, ByRef OutPropNameArray As String(), ByRef OutPropValArray As String()) As Boolean
        Dim result As Boolean

        If IsTagInString(UrlParamList, "&") Then
            result = DecodeUrlParamList(UrlParamList, OutPropNum, OutPropNameArray, OutPropValArray)
        ElseIf IsTagInString(UrlParamList, "|") Then
            result = DecodeUrlParamList(UrlParamList.Replace("|", "&"), OutPropNum, OutPropNameArray, OutPropValArray)
        ElseIf IsTagInString(UrlParamList, ";") Then
            result = DecodeUrlParamList(UrlParamList.Replace(";", "&"), OutPropNum, OutPropNameArray, OutPropValArray)
        ElseIf IsTagInString(UrlParamList, ",") Then
            result = DecodeUrlParamList(UrlParamList.Replace(",", "&"), OutPropNum, OutPropNameArray, OutPropValArray)
        End If

        Return result
    End Function

    Public Function IsHTMLText(ByVal str As String) As Boolean
        Dim result As Boolean

        If str Is Nothing OrElse str = "" Then
            result = False
        ElseIf (Not IsTagInString(str, "<")) OrElse (Not IsTagInString(str, ">")) Then
            result = False
        ElseIf (IsTagInString(str, "<<")) OrElse (IsTagInString(str, ">>")) Then
            result = False
        Else
            Return Regex.IsMatch(str, "<[a-zA-Z](.|\n)*?>")
        End If

        Return result
    End Function

    Public Function ContainsFileResource(ByVal str As String) As Boolean
        If str Is Nothing Then
            Return False
        End If
        If str.Trim() = "" Then
            Return False
        End If
        If Not IsTagInString(str, ".") Then
            Return False
        End If
        If IsTagInString(str, ".rdx") Then
            Return True
        End If
        If IsTagInString(str, ".txt") Then
            Return True
        End If
        If IsTagInString(str, ".dat") Then
            Return True
        End If
        If IsTagInString(str, ".tmp") Then
            Return True
        End If
        If IsTagInString(str, ".xml") Then
            Return True
        End If
        If IsTagInString(str, ".html") Then
            Return True
        End If
        If IsTagInString(str, ".hml") Then
            Return True
        End If
        If IsTagInString(str, ".zip") Then
            Return True
        End If
        If IsTagInString(str, ".dft") Then
            Return True
        End If
        If IsTagInString(str, ".asm") Then
            Return True
        End If
        If IsTagInString(str, ".par") Then
            Return True
        End If
        If IsTagInString(str, ".psm") Then
            Return True
        End If
        If IsTagInString(str, ".pwd") Then
            Return True
        End If
        If IsTagInString(str, ".cfg") Then
            Return True
        End If
        If IsTagInString(str, ".sldprt") Then
            Return True
        End If
        If IsTagInString(str, ".sldasm") Then
            Return True
        End If
        If IsTagInString(str, ".slddrw") Then
            Return True
        End If
        If IsTagInString(str, ".sldblk") Then
            Return True
        End If
        If IsTagInString(str, ".iam") Then
            Return True
        End If
        If IsTagInString(str, ".idv") Then
            Return True
        End If
        If IsTagInString(str, ".ipt") Then
            Return True
        End If
        If IsTagInString(str, ".dwg") Then
            Return True
        End If
        If IsTagInString(str, ".dxf") Then
            Return True
        End If
        If IsTagInString(str, ".mdb") Then
            Return True
        End If
        If IsTagInString(str, ".doc") Then
            Return True
        End If
        If IsTagInString(str, ".dot") Then
            Return True
        End If
        If IsTagInString(str, ".ppt") Then
            Return True
        End If
        If IsTagInString(str, ".xls") Then
            Return True
        End If
        If IsTagInString(str, ".csv") Then
            Return True
        End If
        If IsTagInString(str, ".pdf") Then
            Return True
        End If
        If IsTagInString(str, ".bmp") Then
            Return True
        End If
        If IsTagInString(str, ".tiff") Then
            Return True
        End If
        If IsTagInString(str, ".jpg") Then
            Return True
        End If
        If IsTagInString(str, ".jpeg") Then
            Return True
        End If
        If IsTagInString(str, ".gif") Then
            Return True
        End If
        If IsTagInString(str, ".png") Then
            Return True
        End If
        If IsTagInString(str, ".ico") Then
            Return True
        End If

        Return False
    End Function


#End Region

#Region "File and Directory function"

    Public Function FileExist(ByVal sFileName As String) As Boolean
        Return File.Exists(sFileName)
    End Function

    Public Function FastFileExist(ByVal sFileName As String) As Boolean
        Dim ret As Long
        ret = API_Win.GetFileAttributes(sFileName)

        If ret < 0 Or ret = -1 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Safely (recoverable with timeout failure) return information if a file exists
    ''' NOTE: local files answer fast, while UNC NAS storage may be slow
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="TimeoutMSec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FileExistTimeout(ByVal path As String, ByVal TimeoutMSec As Integer) As Boolean
        Dim FileExistsByAbort As Boolean = False
        Dim thread As Thread = Nothing
        Dim ThreadTimeoutWorker As New FileExistThreadClass(path)
        thread = New Thread(AddressOf ThreadTimeoutWorker.FileExist)
        thread.Name = "FileExistWorkerClass"
        thread.SetApartmentState(ApartmentState.MTA)
        thread.Start()
        FileExistsByAbort = thread.Join(TimeoutMSec)
        If (Not FileExistsByAbort) Then
            thread.Abort()
            Return False
        End If
        Return ThreadTimeoutWorker.Exist
    End Function

    Public Class FileExistThreadClass
        Private m_Path As String
        Private m_Exist As Boolean
        Public Sub New(ByVal path As String)
            m_Path = path
        End Sub
        Public ReadOnly Property Exist As Boolean
            Get
                Return m_Exist
            End Get
        End Property
        Public Sub FileExist()
            m_Exist = VBNetUtility.FastFileExist(m_Path)
        End Sub
    End Class

    Public Function FileReadOnly(ByVal sFileName As String) As Boolean
        If sFileName = "" Then Return False
        On Error GoTo L0
        FileReadOnly = (GetAttr(sFileName) And vbReadOnly) <> 0
L0:
        Err.Clear()
    End Function

    Public Function IsFileLocked(ByVal fileName As String, ByVal TimeOutMSec As Integer) As Boolean
        If fileName = "" Then
            Return False
        End If
        Dim stream As FileStream = Nothing
        Dim ContinueIn As Integer
        Try
            ContinueIn = TimeOutMSec \ 50
            For i As Integer = 1 To ContinueIn \ 2
                Thread.Sleep(50)
            Next
            stream = File.Open(fileName, FileMode.Open)
            stream.Close()
            Return False
        Catch e1 As Exception ' the file is unavailable because it is:
            ' still being written to
            ' or being processed by another thread
            ' or does not exist (has already been processed)
            If Not FileExist(fileName) Then Return False

            ' A file that no longer exists was already reported as not locked; an existing one
            ' is tried again after each sleep of the second half and is True if it stays locked.
            For i As Integer = 1 To ContinueIn \ 2
                Thread.Sleep(50)
                If Not IsFileLocked(fileName, 0) Then Return False
            Next
            Return True
        End Try
    End Function

    Public Function FolderExist(ByVal sFolderName As String) As Boolean
        If sFolderName = "" Then Return False

        Return Directory.Exists(sFolderName)
    End Function

    Public Function ExtendFileName(ByVal fileName As String, ByVal extendStr As String) As String
        ' extension preserved method
        If fileName = "" Then
            Return Nothing
        End If
        If extendStr = "" Then
            Return fileName
        End If
        Dim pos As Integer = fileName.LastIndexOf(".")
        If pos <= 0 Then
            Return fileName & extendStr
        End If
        Return StringsUtil.Left(fileName, pos) & extendStr & fileName.Substring(pos)
    End Function

    Public Function StripExt(ByVal s As String) As String
        If s = "" Then Return s

        Dim i As Integer = s.LastIndexOf(".")
        If i <= 0 Then Return s
        Return StringsUtil.Left(s, i)
    End Function

    Public Function SplitFileExt(ByVal FullPath As String, ByRef Extension As String) As String
        If FullPath = "" Then
            Extension = ""
            Return FullPath
        End If
        Dim i As Integer = FullPath.LastIndexOf(".")
        If i < 0 Then
            Extension = ""
            '## Not changed
            Return FullPath
        End If
        If i = 0 Then
            Extension = FullPath
            Return ""
        End If
        Extension = FullPath.Substring(i)
        Return StringsUtil.Left(FullPath, i)
    End Function

    Public Function GetTempFileName() As String
        Return Path.GetTempFileName()
    End Function

    Public Function File2Ext(ByVal s As String) As String
        If s = "" Then
            Return ""
        End If
        s = Path2File(s)
        Dim pos As Integer = InStrRev(s, ".", -1, CompareMethod.Text)
        If pos = 0 Then
            Return ""
        End If
        Return LCase(Mid(s, pos + 1))
    End Function

    Public Function File2Ext(ByVal s As String, ByVal LowerCase As Boolean) As String
        If s = "" Then
            Return ""
        End If
        s = Path2File(s)
        Dim pos As Integer = InStrRev(s, ".", -1, CompareMethod.Text)
        If pos = 0 Then
            Return ""
        End If
        If LowerCase Then
            Return LCase(Mid(s, pos + 1))
        Else
            Return Mid(s, pos + 1)
        End If
    End Function

    Public Function File2Base(ByVal s As String) As String
        Dim pos As Integer

        If s = "" Then
            Return ""
        End If
        s = Path2File(s)
        ' find last "." not first
        pos = InStrRev(s, ".", -1, CompareMethod.Text)
        If pos = 0 Then
            Return s
        End If
        Return StringsUtil.Left(s, pos - 1)
    End Function

    Public Function Path2File(ByVal s As String) As String
        Dim val As String
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim delim As String

        If s = "" Then
            Return ""
        End If

        If s.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            delim = "/"
        Else
            delim = "\"
        End If

        val = s
        pos1 = 0
        pos2 = 0

        Do
            pos1 = pos2
            pos2 = InStr((pos2 + 1), s, delim, CompareMethod.Text)
        Loop While (pos2 <> 0)

        If pos1 <> 0 Then
            val = Mid(s, pos1 + 1)
        End If
        Return val
    End Function

    Public Function ValidateDir(ByVal tmpPath As String) As String
        If tmpPath = "" Then Return ""

        ' ADD BACK "/" or "\" at the end of PATH
        If tmpPath.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            If tmpPath.EndsWith("/") = False Then
                tmpPath = (tmpPath & "/")
            End If
        Else
            If tmpPath.EndsWith("\") = False Then
                tmpPath = (tmpPath & "\")
            End If
        End If
        Return tmpPath
    End Function

    Public Function ValidateWebDir(ByVal tmpPath As String) As String
        If tmpPath = "" Then Return ""

        ' ADD BACK "/" at the end of PATH
        tmpPath = PathToWebSlash(tmpPath)
        If tmpPath.EndsWith("/") = False Then
            tmpPath = tmpPath & "/"
        End If
        Return tmpPath
    End Function

    Public Function PathToWinSlash(ByVal tmpPath As String) As String
        Return tmpPath.Replace("/", "\")
    End Function

    Public Function PathToWebSlash(ByVal tmpPath As String) As String
        Return tmpPath.Replace("\", "/")
    End Function

    Public Function StripCharsFromPathStart(ByVal tmpPath As String, ByVal CharsToRemove As String) As String
        If tmpPath = "" Then Return tmpPath

        ' REMOVE CHARS from START before PATH
        While IsTagInString(CharsToRemove, tmpPath.Substring(0, 1))
            tmpPath = tmpPath.Substring(1)
            If (tmpPath = "") Then Return ""
        End While
        Return tmpPath
    End Function

    Public Function IsFileWithoutPath(ByVal tmpFile As String) As Boolean
        'if there is path delimiter than its resolvable
        If tmpFile.Contains("\") Then Return False
        If tmpFile.Contains("/") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' return a boolean value indicating if the first parameter (full path)
    ''' is ending with the pathname specified in the second parameter (short or long)
    ''' if second parameter does not contain a path delimiter than
    ''' this procedure check only against file name ignoring the path
    ''' </summary>
    ''' <param name="FullPath"></param>
    ''' <param name="ShortPath"></param>
    ''' <returns></returns>
    Public Function PathEndWith(ByVal FullPath As String, ByVal ShortPath As String) As Boolean
        Dim IsOK As Boolean

        ' NOK if string longer than full string
        If Len(FullPath) < Len(ShortPath) Then Return IsOK
        ' OK if short path does not specify full name
        If IsFileWithoutPath(ShortPath) Then Return IsSameFileName(FullPath, ShortPath)

        If StrComp(StringsUtil.Right(FullPath, Len(ShortPath)), ShortPath, CompareMethod.Text) = 0 Then
            IsOK = True
        End If

        Return IsOK
    End Function

    Public Function DirExist(ByVal sDirName As String) As Boolean
        On Error GoTo L0
        Dim Result As Boolean = False
        If Len(sDirName) = 0 Then Return Result
        If IsDirectory(sDirName) Then
            Result = True
        End If
L0:
        Return Result
    End Function

    Public Function IsDirectory(ByVal sFullPath As String) As Boolean
        On Error Resume Next
        IsDirectory = IIf((GetAttr(sFullPath) And 16) > 0, True, False)
        Err.Clear()
    End Function

    ''' <summary>
    ''' create directory, but return false if it already exists
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDir(ByVal path As String) As Boolean
        If path = "" Then Return False
        If DirExist(path) Then
            ' Directory already exist
            Return False
        End If

        Directory.CreateDirectory(path)
        Return True
    End Function

    Public Function IsEmptyDirectory(ByVal sFullPath As String) As Boolean
        On Error Resume Next
        Dim IsEmpty As Boolean
        Dim tmp As String
        If (GetAttr(sFullPath) And vbDirectory) = 0 Then Return IsEmpty
        tmp = Dir(ValidateDir(sFullPath), vbDirectory)
        Do While Len(tmp)
            tmp = Trim(Replace(tmp, ".", ""))
            If Len(tmp) Then Return IsEmpty
            tmp = Dir()
        Loop
        IsEmpty = True
        Err.Clear()
        Return IsEmpty
    End Function

    Public Function IsSameFileName(ByVal File1 As String, ByVal File2 As String) As Boolean
        Dim path1 As String
        Dim path2 As String

        path1 = Path2File(File1)
        path2 = Path2File(File2)

        If StrComp(path1, path2, CompareMethod.Text) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsSameFilePath(ByVal file1 As String, ByVal file2 As String, Optional ByVal bMSDosPathName As Boolean = False) As Boolean
        Dim sFullpath1 As String
        Dim sFullpath2 As String
        IsSameFilePath = False

        If bMSDosPathName Then
            sFullpath1 = GetLongPathName(file1)
            sFullpath2 = GetLongPathName(file2)
        Else
            sFullpath1 = file1
            sFullpath2 = file2
        End If

        If String.Compare(sFullpath1, sFullpath2, StringComparison.CurrentCultureIgnoreCase) = 0 Then
            IsSameFilePath = True
        End If
    End Function

    Public Function IsSameFileDir(ByVal file1 As String, ByVal file2 As String, Optional ByVal bMSDosPathName As Boolean = False) As Boolean
        Dim sDir1 As String
        Dim sDir2 As String

        sDir1 = Path2Dir(file1)
        sDir2 = Path2Dir(file2)

        Return IsSameFolderPath(sDir1, sDir2, bMSDosPathName)
    End Function

    Public Function IsSameFolderPath(ByVal dir1 As String, ByVal dir2 As String, Optional ByVal bMSDosPathName As Boolean = False) As Boolean

        Dim sDir1 As String
        Dim sDir2 As String

        sDir1 = ValidateDir(dir1) & "$.$"
        sDir2 = ValidateDir(dir2) & "$.$"
        ' $.$ is used to avoid ending "\"

        Return IsSameFilePath(sDir1, sDir2, bMSDosPathName)
    End Function

    Public Function IsSameFileBase(ByVal File1 As String, ByVal File2 As String) As Boolean
        Dim base1 As String
        Dim base2 As String
        base1 = File2Base(Path2File(File1))
        base2 = File2Base(Path2File(File2))

        If String.Compare(base1, base2, StringComparison.CurrentCultureIgnoreCase) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsSameFileExt(ByVal File1 As String, ByVal File2 As String) As Boolean
        If File2Ext(File1, True) = File2Ext(File2, True) Then Return True
        Return False
    End Function

    Public Function IsSameFolder(ByVal path1 As String, ByVal Path2 As String) As Boolean
        Dim dir1 As String
        Dim dir2 As String

        dir1 = UnqualifyPath(Path2Dir(path1))
        dir2 = UnqualifyPath(Path2Dir(Path2))

        If StrComp(dir1, dir2, CompareMethod.Text) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsSameFileContent(ByVal File1 As String, ByVal File2 As String) As Boolean
        Try
            Dim finfo As FileInfo = New FileInfo(File1)
            Dim finfo2 As FileInfo = New FileInfo(File2)

            If Not finfo.Exists Then Return False
            If Not finfo2.Exists Then Return False
            If Not finfo.Length = finfo2.Length Then Return False
            If finfo.LastWriteTime <> finfo2.LastWriteTime Then Return False
            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Return the size of a file
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FileSize(ByVal FilePath As String) As Long
        Dim fi As FileInfo = New FileInfo(FilePath)
        Return fi.Length
    End Function

    ''' <summary>
    ''' Format a file size in b, Kb, Mb or Gb
    ''' </summary>
    ''' <param name="FileSizeBytes">Input file size in Bytes</param>
    ''' <returns>String representation of file size</returns>
    ''' <remarks>
    ''' Formatting of file size is same as Windows File Explorer
    ''' this routines accept one parameter (in bytes) and returns a string.
    ''' which contains bytes (b ), kilo-bytes(Kb), Mega-bytes(Mb) or Giga-bytes(Gb)
    ''' </remarks> 
    Public Function FormatFileSize(ByVal FileSizeBytes As Long) As String
        Dim sizes As String() = {"b", "Kb", "Mb", "Gb"}
        Dim Result As Decimal = FileSizeBytes
        Dim Order As Integer = 0
        While Result > 1024
            Result = Decimal.Round((Result / 1024), 2)
            Order = Order + 1
            If (Order >= sizes.Length - 1) Then Exit While
        End While
        Return Result.ToString + " " + sizes(Order)
    End Function

    Public Function Path2Dir(ByVal s As String) As String
        If s Is Nothing Then Return ""
        If s.Length = 0 Then Return ""
        Dim pos As Integer
        'strip file name
        Dim delim As String = "\"
        If s.ToLowerInvariant().StartsWith("http://") Then
            delim = "/"
        End If
        If StringsUtil.Right(s, 1) = delim Then
            'Assume specified only directory path
            Return s
        End If
        'strip all before the LAST (\) and leave the delimiter
        pos = s.LastIndexOf(delim)
        If pos < 0 Then
            Return ""
        End If

        ' without a dot after the last delimiter the path is assumed to be a folder
        If Not (s.Substring(pos).Contains(".")) Then
            Return UnqualifyPath(s) & delim
        End If
        Return s.Substring(0, pos + 1)
    End Function

    Public Function UnqualifyPath(ByVal sPath As String) As String
        If Len(sPath) > 0 Then
            If StringsUtil.Right(sPath, 1) = "\" Or StringsUtil.Right(sPath, 1) = "/" Then
                Return StringsUtil.Left(sPath, Len(sPath) - 1)
            End If
        End If
        Return sPath
    End Function

    ''' <summary>
    ''' return the parent directory of the path specified 
    ''' es. C:\Temp\test\test.dir -> C:\Temp\test
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParentPath(ByVal sPath As String) As String
        ParentPath = sPath
        If Len(sPath) <= 3 Then Return sPath

        If StringsUtil.Left(sPath, 2) = "\\" Then
            'Unc path
            If InStr(1, Mid(UnqualifyPath(sPath), 3), "\") = 0 Then
                'Ok parent is - (machine)
                Return ParentPath
            End If
        End If

        Return ValidateDir(Path2Dir(UnqualifyPath(sPath) & ".dir"))
    End Function

    Public Function ChangeExt(ByVal FullPath As String, ByVal NewExt As String) As String
        If NewExt.Length > 0 Then
            If NewExt.Substring(0, 1) = "." Then
                NewExt = NewExt.Substring(1)
            End If
        End If
        Dim i As Integer = FullPath.LastIndexOf(".", FullPath.Length)
        If i <= 0 Then
            If Len(NewExt) > 0 Then
                Return FullPath & "." & NewExt
            End If
            Return FullPath
        End If
        If Len(NewExt) > 0 Then
            Return FullPath.Substring(0, i + 1) & NewExt
        End If
        Return FullPath.Substring(0, i)
    End Function

    Public Function ChangeFolder(ByVal file As String, ByVal newFolder As String) As String
        Return ValidateDir(newFolder) & Path2File(file)
    End Function

    Public Function ChangeBase(ByVal FullPath As String, ByVal NewBase As String, ByVal Append As Boolean) As String
        Dim dir As String
        Dim ext As String
        Dim base As String
        Dim val As String
        val = ""
        If NewBase = "" Then Return FullPath

        dir = Path2Dir(FullPath)
        ext = File2Ext(FullPath)
        base = File2Base(FullPath)

        If Append Then
            base = base & NewBase
        Else
            base = NewBase
        End If

        If dir <> "" Then
            val &= ValidateDir(dir)
        End If
        val &= base

        If ext <> "" Then
            val = (val & ("." & ext))
        End If

        Return val
    End Function

    Public Function ChangeDir(ByVal FullPath As String, ByVal NewFolder As String) As String
        Return ValidateDir(NewFolder) & Path2File(FullPath)
    End Function

    Public Function GetLongPath(ByVal shortPath As String) As String
        Dim sbPath As New [StringBuilder](256)
        Dim nResult As Integer = API_FOLDERS.GetLongPathName(shortPath, sbPath, sbPath.Capacity)
        If nResult <> 0 Then
            Return sbPath.ToString()
        End If
        Return ""
    End Function

    Public Function GetShortPath(ByVal longPath As String) As String
        Dim sbPath As New [StringBuilder](256)
        Dim nResult As Integer = API_FOLDERS.GetShortPathName(longPath, sbPath, sbPath.Capacity)
        If nResult <> 0 Then
            Return sbPath.ToString()
        End If
        Return ""
    End Function

    Public Function GetLongPathName(ByVal shortName As String) As String
        Dim myFile As String

        If Len(shortName) < 1 Then Return ""

        If StringsUtil.Right(shortName, 1) = "\" Then shortName = StringsUtil.Left(shortName, Len(shortName) - 1)

        shortName = shortName & "\"

        Dim ptr As Integer = InStr(4, shortName, "\")

        Dim longtmp As String = ""

        While ptr > 0
            'First check normal file 
            myFile = Dir(StringsUtil.Left(shortName, ptr - 1), vbNormal)
            'Then check Directory
            If myFile = "" Then myFile = Dir(StringsUtil.Left(shortName, ptr - 1), vbDirectory)
            If myFile = "" Then myFile = Dir(StringsUtil.Left(shortName, ptr - 1), vbHidden)
            If myFile = "" Then myFile = Dir(StringsUtil.Left(shortName, ptr - 1), vbSystem)
            'Finally error
            If myFile = "" Then Return ""
            longtmp = longtmp & "\" & myFile
            ptr = InStr(ptr + 1, shortName, "\")
        End While

        Return StringsUtil.Left(shortName, 2) & longtmp
    End Function

    Public Function RestoreLongDirName(ByVal sDir As String) As String
        If IsDirectory(sDir) Then
            Return ValidateDir(GetLongPathName(sDir))
        End If

        Return sDir
    End Function

    Public Function LastFolderName(ByVal sPath As String) As String
        Dim tmpPath As String
        Dim pos As Integer
        If sPath Is Nothing Then
            Return ""
        End If
        If (sPath = "") Then Return ""
        If (Len(sPath) <= 3) Then Return ""

        tmpPath = sPath.Replace("/", "\")
        If File2Ext(tmpPath) <> "" Then
            tmpPath = Path2Dir(sPath)
        End If

        tmpPath = UnqualifyPath(tmpPath)
        pos = tmpPath.LastIndexOf("\")
        If pos <= 0 Then
            Return tmpPath
        End If
        Return tmpPath.Substring(pos + 1)
    End Function

    Public Function MaxLength(ByVal str As String, ByVal length As Integer) As String
        If str Is Nothing Then
            Return ""
        End If

        If str = "" Then Return ""

        ' Cut string
        If str.Length > length Then
            Return str.Substring(0, length)
        Else
            Return str
        End If
    End Function

    Public Function TrimPathWithLeftEllipsis(ByVal str As String, ByVal maxlen As Integer) As String
        If str = "" Then
            Return str
        End If
        If str.Length < maxlen Or str.Length < 6 Then
            Return str
        End If
        Return StringUtil.StringLeft(str, 3) & "..." & StringUtil.StringRight(str, maxlen - 6)
    End Function

    Public Function GetAllFiles(ByVal Path As String, ByVal filter As String, ByVal recurse As Boolean) As String()
        ' Directory.GetFiles() with SearchOption.AllDirectories throws as soon as
        ' it meets a directory without access rights, so this version gets
        ' the files folder by folder.
        Dim result As New List(Of String)()
        Dim NativeNTFormat As Boolean
        ' multiple file spec. filter separated by ";"
        If filter = "" Then
            filter = "*.*"
        ElseIf filter.Contains(";") Then
            Dim filters As String() = filter.Split(New Char() {";"c})
            For Each f As String In filters
                If f = "" Then
                    Continue For
                End If
                result.AddRange(GetAllFiles(Path, f, recurse))
            Next

            Return result.ToArray()
        End If

        ' native format test
        If Len(Path) >= 258 Then
            If Not Path.StartsWith("\\?\") Then
                NativeNTFormat = True
                Path = "\\?\" & Path
            End If
        End If

        result.AddRange(Directory.GetFiles(Path, filter))
        If recurse Then
            Dim steps As String()
            steps = GetAllFolders(Path, False)
            For pos As Integer = 0 To steps.Length - 1
                result.AddRange(GetAllFiles(steps(pos), filter, True))
            Next
        End If

        If NativeNTFormat Then
            For line As Integer = 0 To result.Count - 1
                If result(line).StartsWith("\\?\") Then
                    result(line) = result(line).Substring(4)
                End If
            Next
        End If

        Return result.ToArray()
    End Function

    Public Function GetAllFolders(ByVal Path As String, Optional ByVal recurse As Boolean = False) As String()
        Dim NativeNTFormat As Boolean
        Dim LastCharIsSpace As Boolean
        ' native format test
        If Len(Path) >= 258 Then
            If Not Path.StartsWith("\\?\") Then
                Path = "\\?\" & Path
            End If
        End If
        NativeNTFormat = Path.StartsWith("\\?\")
        LastCharIsSpace = Path.EndsWith(" ")
        If Not recurse Then
            If LastCharIsSpace OrElse NativeNTFormat Then
                Return EnumerateFileSystemFolders_API(Path)
            Else
                Return Directory.GetDirectories(Path)
            End If
        End If

        Dim result As New List(Of String)()
        Dim steps As String()
        steps = GetAllFolders(Path, False)
        For pos As Integer = 0 To steps.Length - 1
            result.Add(steps(pos))
            result.AddRange(GetAllFolders(steps(pos), True))
        Next
        If NativeNTFormat Then
            For line As Integer = 0 To result.Count - 1
                If result(line).StartsWith("\\?\") Then
                    result(line) = result(line).Substring(4)
                End If
            Next
        End If

        Return result.ToArray()

    End Function

    Public Function GetAllFiles_API(ByVal Path As String, ByVal filter As String, ByVal recurse As Boolean) As String()
        ' Same as GetAllFiles, but enumerates through the Win32 API
        ' to support long and UNC paths.
        Dim LisDir As New List(Of String)()
        ' native format test
        Dim NativeNTFormat, NativeNTFormatUNC As Boolean
        If Len(Path) >= 258 Then
            If Not Path.StartsWith("\\?\") Then
                NativeNTFormat = True
                If Path.StartsWith("\\") Then
                    NativeNTFormatUNC = True
                    Path = "\\?\UNC" & Path.Substring(1)
                Else
                    Path = "\\?\" & Path
                End If

            End If
        End If

        Dim LisFiles As New List(Of String)()
        Dim LisRecurse As New List(Of String)()
        EnumerateFileSystem_API(Path, filter, LisFiles, LisRecurse)
        LisDir.AddRange(LisFiles)

        If recurse Then
            For Each subPath As String In LisRecurse
                LisDir.AddRange(GetAllFiles_API(subPath, filter, True))
            Next
        End If

        If NativeNTFormat Then

            For line As Integer = 0 To LisDir.Count - 1
                If LisDir(line).StartsWith("\\?\") Then
                    If NativeNTFormatUNC Then
                        LisDir(line) = LisDir(line).Replace("\\?\UNC\", "\\")
                    Else
                        LisDir(line) = LisDir(line).Substring(4)
                    End If
                End If
            Next

        End If

        Return LisDir.ToArray()
    End Function

    Public Function GetAllFolders_API(ByVal Path As String, Optional ByVal recurse As Boolean = False) As String()
        Dim NativeNTFormat, NativeNTFormatUNC, LastCharIsSpace As Boolean
        ' native format test
        If Len(Path) >= 258 Then
            If Not Path.StartsWith("\\?\") Then
                NativeNTFormat = True
                If Path.StartsWith("\\") Then
                    NativeNTFormatUNC = True
                    Path = "\\?\UNC" & Path.Substring(1)
                Else
                    Path = "\\?\" & Path
                End If

            End If
        End If
        NativeNTFormat = Path.StartsWith("\\?\")
        LastCharIsSpace = Path.EndsWith(" ")
        If Not recurse Then
            Return EnumerateFileSystemFolders_API(Path)
        End If

        Dim result As New List(Of String)()
        Dim steps As String()
        steps = GetAllFolders(Path, False)
        For pos As Integer = 0 To steps.Length - 1
            result.Add(steps(pos))
            result.AddRange(GetAllFolders(steps(pos), True))
        Next

        If NativeNTFormat Then
            For line As Integer = 0 To result.Count - 1
                If result(line).StartsWith("\\?\") Then
                    If NativeNTFormatUNC Then
                        result(line) = result(line).Replace("\\?\UNC\", "\\")
                    Else
                        result(line) = result(line).Substring(4)
                    End If
                End If
            Next
        End If

        Return result.ToArray()

    End Function

    Public Sub EnumerateFileSystem_API(ByVal Path As String, ByVal FileFilter As String, ByRef Files As List(Of String), ByRef Folders As List(Of String))
        Dim findData As New API_Win.WIN32_FIND_DATA()
        Dim findHandle As IntPtr, searchPath As String
        Files = New List(Of String)()
        Folders = New List(Of String)()
        searchPath = Path
        If Not searchPath.EndsWith("\") Then searchPath &= "\"
        searchPath &= "*"
        findHandle = API_Win.FindFirstFile(searchPath, findData)
        If findHandle.ToInt64 <> -1 Then
            Do
                Select Case findData.cFileName
                    Case ".", ".."
                        Continue Do
                End Select
                Dim fullPath As String = System.IO.Path.Combine(Path, findData.cFileName)
                Dim bIsDirFlag As Boolean = (findData.dwFileAttributes And &H10) = &H10
                If bIsDirFlag Then
                    Folders.Add(fullPath)
                Else
                    If FileFilter <> "" Then
                        Dim itemOK As Boolean = False
                        For Each item As String In FileFilter.Split(";"c)
                            If IsSameStringAutoLike(findData.cFileName, item) Then itemOK = True : Exit For
                        Next
                        If Not itemOK Then Continue Do
                    End If
                    Files.Add(fullPath)
                End If
            Loop While API_Win.FindNextFile(findHandle, findData)
        End If
        API_Win.FindClose(findHandle)
    End Sub

    Public Function EnumerateFileSystemFolders_API(ByVal Path As String) As String()
        Dim findData As New API_Win.WIN32_FIND_DATA()
        Dim findHandle As IntPtr
        Dim FilesOrFolders As New List(Of String)()

        Dim searchPath As String = Path
        If Not searchPath.EndsWith("\") Then searchPath &= "\"
        searchPath &= "*"
        findHandle = API_Win.FindFirstFile(searchPath, findData)
        If findHandle.ToInt64 <> -1 Then
            Do
                Dim bIsDirFlag As Boolean = (findData.dwFileAttributes And &H10) = &H10
                If Not bIsDirFlag Then
                    Continue Do
                End If
                Select Case findData.cFileName
                    Case ".", ".."
                        Continue Do
                End Select
                Dim fullPath As String = System.IO.Path.Combine(Path, findData.cFileName)
                FilesOrFolders.Add(fullPath)
            Loop While API_Win.FindNextFile(findHandle, findData)
        End If
        API_Win.FindClose(findHandle)
        Return FilesOrFolders.ToArray()
    End Function

    Public Function IsAbsolutePath(ByVal Filename As String) As Boolean
        Return IsFullPathName(Filename)
    End Function

    Public Function IsFullPathName(ByVal Filename As String) As Boolean
        'C:\ System-drivename + ":\"
        '\\ UNC path
        If String.IsNullOrEmpty(Filename) Then
            Return False
        End If
        If Filename.Length < 3 Then
            Return False
        End If
        If Filename.Length > 255 Then
            Return False
        End If

        Dim tmpPath As String = Filename.Replace("/", "\")
        If tmpPath.Substring(1, 2) = ":\" Then Return True
        If Filename.StartsWith("\\") Then Return True
        Return False
    End Function


    Public Function IsValidFilePath(ByVal pathString As String) As Boolean
        If pathString = "" Then Return False
        If pathString.Length <= 3 Then Return False
        If Not pathString.Contains("\") Then Return False

        Dim bValid As Boolean

        Try
            ' Test for valid rooted file name
            If Regex.IsMatch(pathString,
             "^(([a-zA-Z]:|\\)\\)?(((\.)|(\.\.)|([^\\/:\*\?""\|<>\. ](([^\\/:\*\?""\|<>\. ])|([^\\/:\*\?""\|<>]*[^\\/:\*\?""\|<>\. ]))?))\\)*[^\\/:\*\?""\|<>\. ](([^\\/:\*\?""\|<>\. ])|([^\\/:\*\?""\|<>]*[^\\/:\*\?""\|<>\. ]))?$") Then

                If Not (System.IO.Path.GetPathRoot(pathString).Length >= 248) Then
                    bValid = True
                Else
                    bValid = False
                End If

            Else
                ' Invalid rooted file name
                bValid = False
            End If
        Catch
            bValid = False
        End Try

        Return bValid
    End Function

    Public Function GetStructuredRepoFromFilename(ByVal filename As String, ByVal partitionLength As Integer, ByVal partitionDelimiter As String) As String
        ' Function that computes the structured path including partitions
        ' from the filename and the partitionLength property of the repository.
        ' The partitionDelimiter is used to truncate the filename. If the delimiter
        ' is not present in the filename, it has no effect.
        If String.IsNullOrEmpty(filename) Then Return filename
        filename = Path.GetFileNameWithoutExtension(filename)
        If partitionLength <= 0 Then Return filename
        If Not String.IsNullOrEmpty(partitionDelimiter) Then
            Dim index As Integer = filename.IndexOf(partitionDelimiter)
            If (index <> -1) Then
                filename = filename.Substring(0, index)
            End If
        End If
        Dim partitions As List(Of String) = New List(Of String)()
        Dim iterator As Integer
        'setup the reserved partition names on windows
        Dim reservedPartitions As HashSet(Of String) = New HashSet(Of String)(New String() {"con", "prn", "nul", "com1", "com2", "com3", "com4", "com5", "com6", "com7", "com8", "com9", "lpt1", "lpt2", "lpt3", "lpt4", "lpt5", "lpt6", "lpt7", "lpt8", "lpt9"})
        For iterator = 0 To filename.Length Step partitionLength
            Dim partition As String = filename.Substring(iterator, Math.Min(partitionLength, filename.Length - iterator))
            If reservedPartitions.Contains(partition.ToLower()) Then partition += "-"
            partitions.Add(partition)
        Next
        ' avoid the case when the partition length is a multiple of the total filename length
        If String.IsNullOrEmpty(partitions(partitions.Count - 1)) Then
            partitions.RemoveAt(partitions.Count - 1)
        End If
        Return Join(partitions.ToArray(), CStr(IO.Path.DirectorySeparatorChar))
    End Function

    Public Function CopyToFolder(ByVal SourceFile As String, ByVal DestFolder As String, ByVal WriteOptimizations As Boolean) As Boolean
        Dim DestFile As String = ChangeDir(SourceFile, DestFolder)
        If IsSameFolder(SourceFile, DestFolder) Then
            Return False
        End If
        If WriteOptimizations Then
            If IsSameFileContent(SourceFile, DestFile) Then
                'Avoid saving if not needed
                Exit Function
            End If
        End If
        IO.File.Copy(SourceFile, ChangeDir(SourceFile, DestFolder), True)
        Return True
    End Function

    Public Function CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, ByVal Overwrite As Boolean, Optional ByVal RemoveReadOnly As Boolean = False) As Boolean
        Dim SourceDir As New DirectoryInfo(SourcePath)
        Dim DestDir As New DirectoryInfo(DestPath)

        If SourceDir.Exists() Then
            'Check if the target directory exists, if not, create it.
            If Not DestDir.Parent.Exists() Then
                Throw New DirectoryNotFoundException("Destination directory does not exist: " + DestDir.Parent.FullName)
            End If
            If Not DestDir.Exists() Then
                DestDir.Create()
            End If

            'Copy all the files to the new location.
            For Each File As FileInfo In SourceDir.GetFiles()
                If Overwrite Then
                    File.CopyTo(Path.Combine(DestDir.FullName, File.Name), True)
                Else
                    If Not IO.File.Exists(Path.Combine(DestDir.FullName, File.Name)) Then
                        File.CopyTo(Path.Combine(DestDir.FullName, File.Name), False)
                    End If
                End If
                If RemoveReadOnly Then
                    Dim DestFile As String = Path.Combine(DestDir.FullName, File.Name)
                    IO.File.SetAttributes(DestFile, IO.File.GetAttributes(DestFile) And Not FileAttributes.ReadOnly)
                End If
            Next

            'Copy all Sub directories to the new location.
            For Each Dir As DirectoryInfo In SourceDir.GetDirectories()
                CopyDirectory(Dir.FullName, Path.Combine(DestDir.FullName, Dir.Name), Overwrite, RemoveReadOnly)
            Next
        Else
            Throw New DirectoryNotFoundException("Source directory does not exist: " + SourceDir.FullName)
        End If
        Return True
    End Function

    Public Function RelativePath(ByVal sBasePathList As String, ByVal sFile As String) As String
        ' file names may be given by the user without path:
        ' in this case they are supposed to be relative
        If sFile Is Nothing Then Return String.Empty
        If IsFullPathName(sFile) = False Then Return sFile

        Dim sBasePaths As String() = sBasePathList.Split(New [Char]() {";"c})
        For Each sBasePath As String In sBasePaths
            If sBasePath = "" Then Continue For
            sBasePath = ValidateDir(sBasePath)
            If sBasePath.Length > ValidateDir(Path2Dir(sFile)).Length Then Continue For
            If sFile.ToLowerInvariant().StartsWith(sBasePath.ToLowerInvariant()) Then
                sFile = sFile.Substring(sBasePath.Length)
                Return sFile
            End If
        Next

        Return sFile
    End Function

    Public Function MakeDir(ByVal path As String) As Boolean
        ' can raise exception, so handle it gracefully
        If path = "" Then Return False
        Try
            My.Computer.FileSystem.CreateDirectory(path)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function ClearDir(ByVal path As String, ByVal recursive As Boolean) As Boolean
        If path = "" Then Return False
        If IsEmptyDirectory(path) Then Return False
        Try
            Directory.Delete(path, recursive)
            Return MakeDir(path)
        Catch
            Return False
        End Try
    End Function

    Public Function MakeOrClearDir(ByVal path As String) As Boolean
        If DirExist(path) Then Return ClearDir(path, True)
        Return MakeDir(path)
    End Function

    Public Function DirectorySize(ByVal path As String, ByVal recursive As Boolean) As Long
        Dim Size As Long = 0
        Dim ThisDir As New DirectoryInfo(path)
        ' Add file sizes.
        Dim Files As IO.FileInfo() = ThisDir.GetFiles()
        For Each File As IO.FileInfo In Files
            Size += File.Length
        Next

        If recursive Then

            ' Add subdirectory sizes.
            Dim Dirs As DirectoryInfo() = ThisDir.GetDirectories()
            For Each Dir As DirectoryInfo In Dirs
                Size = Size + DirectorySize(Dir.FullName, True)
            Next

        End If

        Return Size
    End Function

    ''' <summary>
    ''' Test if file is already exclusively locked by another owner
    ''' </summary>
    ''' <param name="fileFullPathName">FULL path name of the file to test</param>
    ''' <returns>true if the file is locked</returns>
    Public Function IsLockedByApplication(ByVal fileFullPathName As String) As Boolean

        If Not FileExist(fileFullPathName) Then
            Return False
        End If

        Dim locked As Boolean = False
        Dim stream As FileStream = Nothing
        Try

            stream = New FileStream(fileFullPathName, FileMode.Open, FileAccess.Read, FileShare.None)

        Catch ex As Exception
            locked = True
        Finally
            If Not stream Is Nothing Then
                stream.Close()
                stream.Dispose()
            End If
        End Try
        Return locked

    End Function

    ''' <summary>
    ''' Check if a file is read only.
    ''' </summary>
    ''' <param name="fileName">The string to check.</param>
    ''' <returns>True if the file is readonly otherwise False.</returns>
    ''' <remarks></remarks>
    Public Function IsReadOnly(ByVal fileName As String) As Boolean

        Dim result As Boolean = False
        Try
            If Not File.Exists(fileName) Then
                Return False
            End If
            result = (File.GetAttributes(fileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
        Catch

            ' ignored
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Check if a file is "hidden".
    ''' </summary>
    ''' <param name="fileName">The string to check.</param>
    ''' <returns>True if the file is hidden otherwise False.</returns>
    ''' <remarks></remarks>
    Public Function IsHiddenFile(ByVal fileName As String) As Boolean

        Dim result As Boolean = False

        Try
            If Not File.Exists(fileName) Then
                Return False
            End If

            result = (File.GetAttributes(fileName) And FileAttributes.Hidden) = FileAttributes.Hidden
        Catch

            ' ignored
        End Try
        Return result

    End Function

#End Region

#Region "Network function"

    Public Function GetUNCPath(ByVal pathName As String) As String
        'If the pathName is a local drive-mapping, then attempt to resolve the actual server 
        'and share it is mapped to, otherwise we will attempt to resolve using the legacy 
        'Lanmanager registry key used on Windows 9x.  
        Const lMaxPath As Integer = 520
        Dim sUNC As String = String.Empty
        If Mid(pathName, 2, 1) = ":" Then
            Dim sDeviceLocal As String = New String(ControlChars.NullChar, lMaxPath)
            Dim lLength As Integer = lMaxPath

            Dim returl As Integer = WNetGetConnection(StringsUtil.Left(pathName, 2), sDeviceLocal, lLength)
            If returl = 0 Then
                sDeviceLocal = Trim(StringsUtil.Left(sDeviceLocal, InStr(sDeviceLocal, vbNullChar) - 1))
                sUNC = sDeviceLocal & Mid(pathName, 3)
                Return sUNC
            End If
        End If

        Dim sComputerName As String = New String(ControlChars.NullChar, 255)
        Dim lComputerNameLength As Integer = sComputerName.Length
        Dim lret As Integer
        lret = GetComputerName(sComputerName, lComputerNameLength)
        If lret <> 1 Then
            Return pathName
        End If

        sComputerName = StringsUtil.Left(sComputerName, InStr(sComputerName, vbNullChar) - 1).Trim()
        Dim sRegKey As String = "SYSTEM\CurrentControlSet\Services\LanmanServer\Shares"
        Dim iValue As Integer

        lret = RegOpenKey(HKEY_LOCAL_MACHINE, sRegKey, iValue)
        If (lret <> 0) Then
            Return pathName
        End If

        Dim lPos As Integer = 0
        Dim bIsFirstValue As Boolean = True
        Dim bFoundMatch As Boolean = False
        Dim sGroup As String, bUNCFound As Boolean

        Do While Not bFoundMatch
            Dim sValueName As String = New String(ControlChars.NullChar, 1024)
            Dim iValueNameLen As Integer = sValueName.Length
            Dim sData As String = New String(ControlChars.NullChar, 500)
            Dim iData As Integer = sData.Length
            Dim iType As Integer

            lret = RegEnumValue(iValue, lPos, sValueName, iValueNameLen, 0, iType, sData, iData)
            If (lret <> 0) Then
                If bIsFirstValue Then
                    lPos = -1
                    bIsFirstValue = False
                Else
                    bFoundMatch = True
                End If
            Else

                sGroup = ValidateDir(GetPath(sData))

                If (bIsFirstValue) Then
                    bUNCFound = (String.Compare(sGroup, pathName, StringComparison.CurrentCultureIgnoreCase) = 0)
                    sGroup = ""
                Else
                    bUNCFound = (String.Compare(sGroup, StringsUtil.Left(pathName, sGroup.Length), StringComparison.CurrentCultureIgnoreCase) = 0)

                    sGroup = Mid(pathName, sGroup.Length + 1)

                End If
                If (bUNCFound) Then
                    'exit loop, appropriate Path is resolved (or best match) 
                    bFoundMatch = True

                    sValueName = StringsUtil.Left(sValueName, iValueNameLen)
                    sUNC = ValidateDir("\\" & sComputerName & "\" & sValueName) & sGroup
                End If
            End If

            lPos = lPos + 1
        Loop

        Call RegCloseKey(iValue)

        'Fall back to be Path, if the UNC was not found 
        If (String.IsNullOrEmpty(sUNC)) Then
            sUNC = pathName
        End If

        Return sUNC
    End Function

    Private Function GetPath(ByVal st As String) As String
        Dim sTemp As String = ""
        Dim iLen As Integer
        Dim iStartPos As Integer = InStr(st, "Path")
        If (iStartPos > 0) Then
            Dim iEndPos As Integer = InStr(iStartPos, st, vbNullChar)
            iLen = iEndPos - iStartPos

            sTemp = Mid(st, iStartPos, iLen)
            Dim iEqualPos As Integer = InStr(sTemp, "=")
            If (iEqualPos > 0) Then sTemp = Mid(sTemp, iEqualPos + 1)
        End If
        Return sTemp
    End Function

#End Region

#Region "Uniquenumber counter Function"

    Private SERIALIZEDCOUNTER As Integer
    Public Function GetUniqueNumber(Optional ByVal InitialSeedValue As Integer = -1) As Integer
        ' INCREASINGLY unique number serialized for the whole session
        If InitialSeedValue < 0 Then
            SERIALIZEDCOUNTER = SERIALIZEDCOUNTER + 1
            Return SERIALIZEDCOUNTER
        Else
            ' initialize the seed value in case of user request
            SERIALIZEDCOUNTER = InitialSeedValue
            Return SERIALIZEDCOUNTER
        End If
    End Function

#End Region

#Region "Binary, Bytes, Structure & Array Function"

    ''' <summary>
    ''' remove value from array
    ''' </summary>
    ''' <param name="StringArray">string array</param>
    ''' <param name="iPos">index</param>
    ''' <remarks></remarks>
    Public Sub RemoveStringArrayAtPos(ByRef StringArray() As String, ByVal iPos As Integer)
        Dim i As Integer

        If iPos >= StringArray.Length Or iPos < 0 Then
            Exit Sub
        End If
        'entry to remove
        For i = 0 To StringArray.Length - 1
            If i > iPos Then        'entries after given position to dec
                StringArray(i - 1) = StringArray(i)
            End If
        Next

        ReDim Preserve StringArray(StringArray.Length - 2)
    End Sub

    Public Function StringArrayToString(ByVal StringArray() As String, ByVal sSep As String) As String
        If StringArray Is Nothing Then
            Return ""
        End If
        Return String.Join(sSep, StringArray)
    End Function

    Public Sub AppendToStringArray(ByRef StringArray() As String, ByVal value As String)
        Dim len As Integer
        len = StringArray.Length
        ReDim Preserve StringArray(len)
        StringArray(len) = value
    End Sub

    Public Function AppendRowToStringTable(ByVal StrTable As String()(), ByVal row As String()) As String()()
        Dim len As Integer
        len = StrTable.GetLength(0)
        ReDim Preserve StrTable(len)
        StrTable(len) = row

        Return StrTable
    End Function

    Public Function StringTableToString(ByVal StrTable As String()()) As String
        Dim r As Integer
        Dim MaxRows As Integer
        Dim ColCount As Integer
        StringTableToString = ""
        Dim sRow As String()

        MaxRows = StrTable.GetLength(0)

        For r = 0 To MaxRows - 1
            sRow = StrTable(r)
            ColCount = sRow.Length

            If StringTableToString <> "" Then
                StringTableToString = StringTableToString & "§"
            End If
            StringTableToString = StringTableToString & StringArrayToString(sRow, "|")
        Next

        Return StringTableToString

    End Function

    Public Function StringToStringTable(ByVal StrTable As String) As String()()
        StringToStringTable = New String()() {}

        Dim sRows As String() = StrTable.Split("§"c)
        ReDim StringToStringTable(sRows.Length - 1)
        Dim rows As String()() = StringToStringTable

        Dim r As Integer
        For Each sCols As String In sRows
            rows(r) = sCols.Split("|"c)
            r += 1
        Next


        Return StringToStringTable

    End Function

    ''' <summary>
    ''' Simple CSV parser: splits the content in rows and columns.
    ''' Lines starting with ";" are kept whole as comments,
    ''' quotes delimit values and \" is an escaped quote.
    ''' Es.
    ''' ;"Col1","Col2"
    ''' "value1",value2
    ''' </summary>
    ''' <param name="ContentData"></param>
    ''' <param name="RowSepChar">optional extra row separator</param>
    ''' <param name="ColSepChar">column separator</param>
    ''' <param name="NormalizedColumnCount">rows are padded to this column count</param>
    ''' <returns></returns>
    Public Function ImportStringTableFromCSV(ByVal ContentData As String, ByVal RowSepChar As String, ByVal ColSepChar As String, ByVal NormalizedColumnCount As Integer) As String()()

        ' EOL treated as CrLf, Lf and optionally a custom char is supported too

        Dim StrTable As String()() = New String()() {}
        Dim ContentRows As String()

        Dim CsvCellSeparators As String() = {ControlChars.CrLf, ControlChars.Lf}
        'normalize with the custom char (if specified)
        If RowSepChar <> "" Then
            CsvCellSeparators = {ControlChars.CrLf, ControlChars.Lf, RowSepChar}
        End If
        ContentRows =
         ContentData.Split(CsvCellSeparators, StringSplitOptions.RemoveEmptyEntries)

        For Each line As String In ContentRows
            If line = "" Then Continue For
            Dim InsideQuote As Boolean = False
            Dim list As New List(Of String)
            Dim sb As New StringBuilder
            If line.StartsWith(";") Then
                list.Add(line)
            Else
                line = line.Replace("\""", "§")
                For Each i In line
                    If CStr(i) = ColSepChar AndAlso Not InsideQuote Then
                        Dim strRaw As String = sb.ToString().Replace("§", """").Trim()
                        list.Add(strRaw)
                        sb = New StringBuilder
                    ElseIf i = """"c Then
                        InsideQuote = Not InsideQuote
                    Else
                        sb.Append(i)
                    End If
                Next

                If sb.Length > 0 Then
                    Dim strRaw As String = sb.ToString().Replace("§", """").Trim()
                    list.Add(strRaw)
                End If
            End If

            While list.Count < NormalizedColumnCount
                list.Add("")
            End While
            ' variable column count per row is currently allowed only in last column
            StrTable = AppendRowToStringTable(StrTable, list.ToArray())
        Next

        Return StrTable

    End Function

    Public Function ImportStringArrayFromText(ByVal ContentData As String, ByVal RowSepChar As String) As String()
        Dim ContentRows As String()
        Dim CsvCellSeparators As String() = {ControlChars.CrLf, ControlChars.Lf}
        'normalize with the custom char (if specified)
        If RowSepChar <> "" Then
            CsvCellSeparators = {ControlChars.CrLf, ControlChars.Lf, RowSepChar}
        End If
        ContentRows =
         ContentData.Split(CsvCellSeparators, StringSplitOptions.RemoveEmptyEntries)

        Return ContentRows
    End Function

#End Region

#Region "Others"

    ''' <summary>
    ''' test if any argument of the array contains the flag (case-insensitive)
    ''' </summary>
    Public Function ArgsContainsFlag(ByVal args As String(), ByVal flag As String) As Boolean
        If (args.Length = 0) Then
            Return False
        End If
        Dim sCmdLine As String
        For Each sCmdLine In args
            If IsTagInString(sCmdLine, flag) Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function ExtractArgumentFromCmdLine(ByVal CmdLine As String, ByVal ArgName As String) As String
        Dim i As Integer = CmdLine.IndexOf(ArgName, StringComparison.InvariantCultureIgnoreCase)
        Dim strDataOut As String
        If i < 0 Then
            Return ""
        End If

        i += ArgName.Length
        Dim InsideQuote As Boolean
        strDataOut = ""
        Dim c As Char
        For j As Integer = i To CmdLine.Length - 1
            c = CmdLine.Chars(j)
            If c = ChrW(34) Then
                'found quote to out quote data inside
                InsideQuote = Not InsideQuote
                strDataOut = strDataOut & c
                Continue For
            End If
            If Not InsideQuote And c = " "c Then
                ' exit from end of argument
                Exit For
            End If
            strDataOut = strDataOut & c
        Next

        Return StringUtil.RemoveQuote(strDataOut).Trim()
    End Function

    ''' <summary>
    ''' warns the user that the procedure is not complete
    ''' </summary>
    Public Sub Nop(ByVal func As String, ByVal perc As Integer, Optional ByVal msg As String = "")
        MessageBox.Show("Procedure not fully implemented," & " actually completed " & perc & "%" & ControlChars.CrLf & msg, func, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Function GetCultureInfo(ByVal CultureId As String) As IFormatProvider
        Dim result As IFormatProvider = Nothing
        Select Case CultureId
            Case ""
                Return CultureInfo.CurrentCulture
            Case "-", "INV", "IV"
                Return CultureInfo.InvariantCulture
        End Select
        Static TEMP_CULTURE As Hashtable = New Hashtable(8)
        If CultureId.Length = 2 Then
            Select Case CultureId.ToLowerInvariant()
                Case "en", "us"
                    CultureId = "en-US"
                Case Else
                    CultureId = CultureId & "-" & CultureId.ToUpperInvariant()
            End Select
        End If
        If TEMP_CULTURE.ContainsKey(CultureId) Then
            Return CType(TEMP_CULTURE(CultureId), IFormatProvider)
        Else
            result = New CultureInfo(CultureId, False)
            TEMP_CULTURE.Add(CultureId, result)
            Return result
        End If
    End Function

    Public Function GetLines(ByVal str As String, Optional ByVal removeEmptyLines As Boolean = False) As String()
        Return str.Split(New String() {vbCrLf, vbCr, vbLf}, CType(IIf(removeEmptyLines, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None), StringSplitOptions))
    End Function
#End Region
End Module
