Option Compare Text

Imports System.IO
Imports System.ComponentModel
Imports System.Reflection
Imports System.CodeDom.Compiler
Imports System.Security.Cryptography
Imports System.Security
Imports GardeFen.Configurator
Imports GardeFen.Configurator.RDAppContext.Globals.Enumerate
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext

Imports GardeFen.VisualBasic.Utility

Partial Public Class RDBasicFunctions

    ''' <summary>
    ''' Hive names are upper-cased first, so "hklm64" works. The plain names open the root the
    ''' Registry class exposes, while the 64 and 32 suffixes use OpenBaseKey with an explicit
    ''' RegistryView to read that view of the registry whatever the process bitness.
    ''' </summary>
    <Description("Read from system registry the indicated key, (hive param can be one of HKCU, HKLM, HKCR, HKLM64, HKLM32, ...)"),
     Category("System"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level2)>
    Public Shared Function ReadRegistry(hive As String, keypath As String, keyname As String, defvalue As String) As String
        ' The subkey (kcu) and the two base keys (k64, k32) are kept separately so the Finally
        ' block can close each one that was opened.
        Dim kcu As Microsoft.Win32.RegistryKey = Nothing
        Dim k64 As Microsoft.Win32.RegistryKey = Nothing
        Dim k32 As Microsoft.Win32.RegistryKey = Nothing
        Try
            Select Case hive.ToUpperInvariant
                Case "HKCU"
                    kcu = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keypath, False)
                Case "HKCU64"
                    k64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)
                    kcu = k64.OpenSubKey(keypath, False)
                Case "HKCU32"
                    k32 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry32)
                    kcu = k32.OpenSubKey(keypath, False)
                Case "HKLM"
                    kcu = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keypath, False)
                Case "HKLM64"
                    k64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                    kcu = k64.OpenSubKey(keypath, False)
                Case "HKLM32"
                    k32 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
                    kcu = k32.OpenSubKey(keypath, False)
                Case "HKCR"
                    kcu = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keypath, False)
                Case Else
                    ' This exception escapes the filtered Catch below, so an unknown hive reaches
                    ' the caller instead of turning into defvalue.
                    Throw New ArgumentOutOfRangeException("hive", "Valid values for hive parameter are: HKCU, HKCU64, HKCU32, HKLM, HKLM64, HKLM32, HKCR")
            End Select
            ' OpenSubKey returns Nothing for a missing path, so a wrong keypath yields defvalue
            ' rather than an error.
            If kcu Is Nothing Then Return defvalue
            ' GetValue returns defvalue when the value name is absent. A DWORD becomes its decimal
            ' text through CStr, while a multi-string value fails CStr and ends in the Catch,
            ' returning defvalue.
            Return CStr(kcu.GetValue(keyname, defvalue))
        Catch ex As Exception When Not TypeOf ex Is ArgumentOutOfRangeException
            Return defvalue
        Finally
            ' Finally also runs after both Return statements. The subkey is closed before the base
            ' keys it was opened from.
            If kcu IsNot Nothing Then kcu.Close()
            If k64 IsNot Nothing Then k64.Close()
            If k32 IsNot Nothing Then k32.Close()
        End Try
    End Function

    ''' <summary>
    ''' The text goes to env.Eval with a "T$" prefix. A non-empty error message from the evaluator
    ''' becomes an exception, otherwise the FMValue result is returned as text.
    ''' </summary>
    <Description("Evaluate a string constant containing expression tags using format ${expression}"),
     Category("System"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level2)>
    Public Shared Function EvalTags(value As String,
                                    env As FMRuntimeEnv) As String
        Dim errMessage As String = ""
        Dim result As FMValue = Nothing

        result = env.Eval("T$" + value, errMessage)
        If errMessage <> "" Then Throw New System.Exception(errMessage)
        Return result.ToString
    End Function

    ''' <summary>
    ''' Maps the full generated source to its compiled Evaluate method, so repeating a command skips
    ''' compilation. It is shared by all threads and only touched inside the SyncLock in EvalVBNet.
    ''' </summary>
    Private Shared ReadOnly EvalVBNetCache As New Dictionary(Of String, MethodInfo)

    ''' <summary>
    ''' The command becomes the expression of a Return inside a generated Evaluate(Param() As
    ''' Object) function, so it can refer to its arguments as Param(0), Param(1) and so on. The
    ''' result comes back as text.
    ''' </summary>
    <Description("Evaluate a generic VBNet expression as string"),
     Category("System"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level2)>
    Public Shared Function EvalVBNet(command As String, ParamArray Param As FMValue()) As String
        Dim providerOptions As New Dictionary(Of String, String) From {
            {"CompilerVersion", "v3.5"}}
        ' The assembly is built and loaded in memory, with no executable output.
        Dim compilerparams As New CompilerParameters() With {
            .GenerateExecutable = False,
            .GenerateInMemory = True
        }

        ' Fix functionality for not *.Net aware statements
        command = command.Replace("CInt(", "CSafeInt(")
        ' String.Replace is ordinal, so only this exact casing is rewritten. A lowercase "cint("
        ' still compiles to the built-in CInt, and "CInt(" inside a string literal in the command
        ' is rewritten too.
        command = command.Replace("CDbl(", "CSafeDbl(")

        ' Option Strict Off allows late-bound use of the Object parameters. The inner Catch adds
        ' the stack trace to the message. CSafeInt and CSafeDbl return 0 for an empty string, and
        ' On Error Resume Next makes a failed conversion fall through to the default 0, so
        ' CSafeInt("12") is 12 and CSafeInt("abc") is 0.
        Dim Helper As String = "Option strict Off" & System.Environment.NewLine &
                               "Imports System" & System.Environment.NewLine &
                               "Imports Microsoft.VisualBasic" & System.Environment.NewLine &
                               "Namespace ns " & System.Environment.NewLine &
                               "Public Class class1" & System.Environment.NewLine &
                               "Public Shared Function Evaluate(byval Param() as Object)" & System.Environment.NewLine &
                               "try" & System.Environment.NewLine &
                               "Return " & command & System.Environment.NewLine &
                               "Catch ex as Exception" & System.Environment.NewLine &
                               "Throw new Exception(ex.Message + "" "" + ex.StackTrace)" & System.Environment.NewLine &
                               "End Try" & System.Environment.NewLine &
                               "End Function" & System.Environment.NewLine &
                               "private Shared Function CSafeInt(byval val as String) as Integer" & System.Environment.NewLine &
                               "if val = """" then return 0" & System.Environment.NewLine &
                               "on error resume next" & System.Environment.NewLine &
                               "return CInt(val)" & System.Environment.NewLine &
                               "End Function" & System.Environment.NewLine &
                               "private Shared Function CSafeDbl(byval val as String) as Double" & System.Environment.NewLine &
                               "if val = """" then return 0" & System.Environment.NewLine &
                               "on error resume next" & System.Environment.NewLine &
                               "return CDbl(val)" & System.Environment.NewLine &
                               "End Function" & System.Environment.NewLine &
                               "End Class" & System.Environment.NewLine &
                               "End Namespace"

        ' Lookup and compilation both happen under the lock, so concurrent calls with the same
        ' command compile it only once.
        Dim theMethodInfo As MethodInfo = Nothing
        SyncLock EvalVBNetCache
            If Not EvalVBNetCache.TryGetValue(Helper, theMethodInfo) Then
                Using provider As New Microsoft.VisualBasic.VBCodeProvider(providerOptions)
                    Dim compilerResults As CompilerResults = provider.CompileAssemblyFromSource(compilerparams, Helper)
                    ' Only the first compiler error is reported. Nothing is cached on failure, so
                    ' the same text is compiled again on the next call.
                    If compilerResults.Errors.Count > 0 Then Throw New System.Exception("Invalid VBNetExpression: " & compilerResults.Errors(0).ErrorText)
                    ' "ns.class1" and "Evaluate" must match the names written into Helper above.
                    theMethodInfo = compilerResults.CompiledAssembly.GetType("ns.class1").GetMethod("Evaluate")
                End Using
                EvalVBNetCache.Add(Helper, theMethodInfo)
            End If
        End SyncLock
        ' With no arguments the bound is -1, giving an empty array.
        Dim paramValues(Param.Count - 1) As Object
        For i As Integer = 0 To Param.Count - 1
            paramValues(i) = FMValue.ToDotNetObject(Param(i), GetType(Object))
        Next
        ' paramValues is wrapped in a one-element Object array because Evaluate takes a single
        ' array parameter. Passing it unwrapped would spread it into separate arguments. The
        ' target is Nothing because Evaluate is Shared.
        Dim result As Object = theMethodInfo.Invoke(Nothing, New Object() {paramValues})
        If result Is Nothing Then
            Return ""
        Else
            ' Convert.ToString formats numbers and dates with the current culture.
            Return Convert.ToString(result)
        End If
    End Function

    ''' <summary>
    ''' The dialog is owned by the window FormUtility returns as top foreground, so it opens in
    ''' front of it. Any result other than OK gives an empty string.
    ''' </summary>
    <Description("Ask user to select a folder from disk"),
     Category("Interaction"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level1)>
    Public Shared Function UIGetFolder(title As String) As String
        Dim fdlg As New DirectoryDialog
        ' This shell browse flag makes the dialog list files as well as folders.
        fdlg.BrowseFor = DirectoryDialog.BrowseForTypes.BIF_BROWSEINCLUDEFILES
        fdlg.Title = title
        If fdlg.ShowDialog(FormUtility.GetTopForegroundWin32Window) = DialogResult.OK Then
            Return fdlg.Selected
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' InputBox blocks this thread, so a background task finds the prompt by its caption and makes
    ''' it topmost. Cancel returns an empty string.
    ''' </summary>
    <Description("Ask user to enter a value"),
     Category("Interaction"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level1)>
    Public Shared Function UIGetValue(prompt As String, value As String) As String
        ' The caption is also the FindWindow search key, so both uses must stay identical.
        Dim caption As String = "SolidEdge Design Configurator - Prompt"
        Task.Run(
            Sub()
                ' The 100 ms pause gives InputBox time to create its window. If the window is not
                ' up yet, FindWindow returns 0 and nothing is changed. The task is never awaited.
                VisualBasic.Utility.SysUtility.Sleep(100)
                Dim hwnd As Integer
                Dim classname As String = Nothing
                hwnd = VisualBasic.Utility.API_Win.FindWindow(classname, caption)
                If hwnd <> 0 Then VisualBasic.Utility.API_Win.SetWindowTopMost(hwnd)
            End Sub)
        Return InputBox(prompt, caption, value)
    End Function

    <Description("Returns an globally unique GUID (22 chars), use hexLong=True to generate a full HEX GUID (36 chars)"),
     Category("Misc"),
     RDAppContext.LicenseLevelAttribute(LicenseLevel.Level2)>
    Public Shared Function CreateGUID(Optional ByVal hexLong As Boolean = False) As String
        ' The flag is inverted before the call, so the default CreateGUID() passes True.
        Return KeygenUtils.CreateGUID(Not hexLong)
    End Function

    <Description("Returns a carriage return + line feed"),
     Category("Misc")>
    Public Shared Function CrLf() As String
        Return vbCrLf
    End Function

    <Description("Returns a single carriage return"),
     Category("Misc")>
    Public Shared Function Cr() As String
        ' Cr, Lf, QtCh and TabCh return character codes 13, 10, 34 and 9.
        Return ChrW(13)
    End Function

    <Description("Returns a single line feed"),
     Category("Misc")>
    Public Shared Function Lf() As String
        Return ChrW(10)
    End Function

    <Description("Returns a double quote char"),
     Category("Misc")>
    Public Shared Function QtCh() As String
        Return ChrW(34)
    End Function

    <Description("Returns a TAB char"),
     Category("Misc")>
    Public Shared Function TabCh() As String
        Return ChrW(9)
    End Function

    <Description("Returns the Pi constant"),
     Category("Misc")>
    Public Shared Function Pi() As Double
        Return System.Math.PI
    End Function

    ' The generator behind Rnd keeps its state per thread, so each thread seeds it once.
    <ThreadStatic> Private Shared RndSeeded As Boolean

    <Description("Generate a random decimal number from 0 to 1"),
     Category("Misc")>
    Public Shared Function Rnd() As Double
        ' Randomize seeds from the system timer. The ThreadStatic flag makes this happen once per
        ' thread.
        If Not RndSeeded Then
            Randomize()
            RndSeeded = True
        End If
        ' The full qualification is needed because the bare name Rnd here would call this function
        ' recursively. The value lies in [0,1).
        Return Microsoft.VisualBasic.Rnd
    End Function

    <Description("Generate a random integer number from lowerbound to upperbound"),
     Category("Misc")>
    Public Shared Function RndInt(lowerbound As Integer, upperbound As Integer) As Integer
        ' Both bounds are included. For 1 to 6 the width is 6: Rnd 0 gives 1, and Rnd 0.99 gives
        ' Floor(5.94)+1 = 6.
        Return Math.Floor(Rnd() * (upperbound - lowerbound + 1)) + lowerbound
    End Function

    <Description("Generate an empty value (uninitialized) from an existing value irregardless of it's type"),
     Category("Misc")>
    Public Shared Function EmptyValue(val As FMValue) As FMValue
        ' Clear is applied to val and val itself is returned, whatever type it held.
        val.Clear()
        Return val
    End Function

    <Description("Analyze the first argument as a numeric index and return corresponding parameter, empty=0 (index 0-based)"),
     Category("Misc")>
    Public Shared Function Choice(test As String, ParamArray valuelist As String()) As String
        ' valuelist is indexed from 0, so "2" with (a,b,c) gives c. An index past the end throws
        ' IndexOutOfRangeException.
        Dim index As Integer = CSafeInt(test)
        Return valuelist(index)
    End Function

    <Description("Check if the first string argument is equal to one of the following arguments with case insensitive comparison and pattern matching *,?"),
     Category("Misc")>
    Public Shared Function IsAnyOf(test As String, ParamArray valuelist As String()) As Boolean
        ' The message counts test as one of the two arguments. At least one candidate is required.
        If valuelist.Length = 0 Then Throw New System.Exception("At least two arguments must be specified")
        For Each value As String In valuelist
            ' The first matching candidate returns True immediately.
            If IsSameStringAutoLike(test, value) Then Return True
        Next
        Return False
    End Function

    <Description("Check if the first numeric argument is equal to one of the following arguments."),
     Category("Misc")>
    Public Shared Function IsAnyOfNum(test As Double, ParamArray valuelist As Double()) As Boolean
        If valuelist.Length = 0 Then Throw New System.Exception("At least two arguments must be specified")
        For Each value As Double In valuelist
            ' Doubles are compared exactly, so 0.1+0.2 does not match 0.3.
            If test = value Then Return True
        Next
        Return False
    End Function

    <Description("Analyze the first argument as a value index in the second vector argument and return corresponding parameter (index 0-based)"),
     Category("Misc")>
    Public Shared Function SelectCase(test As String, list As FMValue, ParamArray valuelist As String()) As String
        Dim valueset() As String = {}
        Select Case list.SubType
            Case GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Type
                If Not list.IsBaseType(GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD.E_BASETYPE.String_) Then Throw New System.Exception("List argument can be a base type but of string type only, with elements separated by |")
                valueset = list.ToString.Split("|"c)
            Case GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.List
                If list.List.ItemListTypeName.ToLowerInvariant() <> "string" Then Throw New System.Exception("List of choices can be of string only")
                valueset = list.List.ToStringArray
            Case GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Structure
                Throw New System.Exception("List argument cannot be a structure")
        End Select
        Dim index As Integer
        For Each value As String In valueset
            ' Under Option Compare Text, Like ignores case and accepts *, ?, # and [ ] patterns.
            ' valuelist must be at least as long as the matched position.
            If test Like value Then Return valuelist(index)
            index += 1
        Next
        Return ""
    End Function

    <Description("Convert a sequence of bits to integer for bitmask operations, ie. (true, false, true) = 5"),
     Category("Misc")>
    Public Shared Function BitMask(ParamArray bitlist As Boolean()) As Integer
        Dim mask As Integer
        Dim count As Integer = bitlist.Length
        If count = 0 Then Throw New System.Exception("At least a bit argument must be specified")
        Dim i As Integer
        For i = 0 To count - 1
            mask += IIf(bitlist(i), System.Math.Pow(2, count - i - 1), 0)
        Next
        Return mask
    End Function

    <Description("Get a sequential integer number incremented between each call of the desired quantity, Use inc=0 to get again the same value, use inc=-1 to reset the value"),
     Category("Misc")>
    Public Shared Function GetNextNumber(ByVal increment As Integer) As Integer
        ' One Static counter is shared by every caller in the process. Calls with 1, 1, 0 and -1
        ' return 1, 2, 2 and 0, and any negative increment resets it.
        Static Number As Integer = 0
        If increment < 0 Then
            Number = 0
        Else
            Number += increment
        End If
        Return Number
    End Function

#Region " Private Methods "
    ''' <summary>
    ''' Builds a jagged table of zeros with a separate array per row. A rows value of 0 gives an
    ''' empty outer array.
    ''' </summary>
    Private Shared Function EmptyTableDbl(rows As Integer, cols As Integer) As Double()()
        Dim result(rows - 1)() As Double
        Dim row As Integer
        For row = 1 To rows
            ' The loop is 1-based, so row-1 is the index. ReDim gives each row a fresh zeroed
            ' array.
            ReDim result(row - 1)(cols - 1)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds a copy with one column fewer. Positions before col are copied, and later ones shift
    ''' left, so row [1,2,3] without col 1 becomes [1,3]. The shape comes from row 0.
    ''' </summary>
    Private Shared Function RemoveColFromMx(matrix()() As Double, col As Integer) As Double()()
        Dim row As Integer
        Dim colpos As Integer
        Dim rows As Integer = matrix.GetLength(0)
        Dim cols As Integer = matrix(0).GetLength(0)
        If col > cols - 1 Then Throw New System.Exception("col is out of bound")
        Dim result()() As Double = EmptyTableDbl(rows, cols - 1)
        For row = 0 To rows - 1
            For colpos = 0 To cols - 2
                ' A row shorter than row 0 makes indexing fail, and the empty Catch leaves that
                ' element 0.
                Try
                    If colpos < col Then
                        result(row)(colpos) = matrix(row)(colpos)
                    Else
                        result(row)(colpos) = matrix(row)(colpos + 1)
                    End If
                Catch ex As Exception
                End Try
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same scheme by rows: the row at the given index is dropped and later rows move up.
    ''' Determinant and Inverse build their minors from this and RemoveColFromMx.
    ''' </summary>
    Private Shared Function RemoveRowFromMx(matrix()() As Double, row As Integer) As Double()()
        Dim rowpos As Integer
        Dim colpos As Integer
        Dim rows As Integer = matrix.GetLength(0)
        Dim cols As Integer = matrix(0).GetLength(0)
        If row > rows - 1 Then Throw New System.Exception("row is out of bound")
        Dim result()() As Double = EmptyTableDbl(rows - 1, cols)
        For rowpos = 0 To rows - 2
            For colpos = 0 To cols - 1
                Try
                    If rowpos < row Then
                        result(rowpos)(colpos) = matrix(rowpos)(colpos)
                    Else
                        result(rowpos)(colpos) = matrix(rowpos + 1)(colpos)
                    End If
                Catch ex As Exception
                End Try
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' fileName is replaced only when it does not exist as given and GetResourceFile returns a path
    ''' that exists. Otherwise, including on any exception, the caller's name is unchanged.
    ''' </summary>
    Private Shared Sub ResolveFile(ByRef fileName As String,
                                   env As FMRuntimeEnv)
        Try
            If File.Exists(fileName) Then Exit Sub
            If env Is Nothing Then Exit Sub
            Dim resfile As String = GetResourceFile(fileName, env)
            If resfile <> "" AndAlso File.Exists(resfile) Then fileName = resfile
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
