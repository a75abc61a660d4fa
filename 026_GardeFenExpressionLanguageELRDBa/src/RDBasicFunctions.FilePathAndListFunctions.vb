Option Compare Text

Imports ExcelDataReader
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDFoundationModel
Imports System.ComponentModel
Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Public Class RDBasicFunctions

    ''' <summary>
    ''' Both iRow and iCol are 1-based. The file is read only as far as the wanted row.
    ''' </summary>
    <Description("Return a value from a 2D Lookup table into a text file"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(2)> _
    Public Shared Function LookupTableVal2D(TxtFileName As String,
                                            iRow As Integer, iCol As Integer,
                                            env As FMRuntimeEnv) As Double
        'Seek a given row in the file, and returns the value at given column index
        ResolveFile(TxtFileName, env)
        Dim oStream As New IO.StreamReader(TxtFileName)
        Dim iCurRow As Integer   'Current row during read loop
        Dim sRow As String = "" 'Read file line
        Dim sPrev As String = "" 'Previous read file line
        Dim i As Integer
        Dim sSeps As String = " ;|:#" & vbTab
        Dim cSeps() As Char = sSeps.ToCharArray
        Dim aVals() As String = Nothing
        Dim sVal As String
        Dim dVal As Double

        'Sequentially read each line
        iCurRow = 0
        Do While iCurRow < iRow
            sRow = oStream.ReadLine   'Read a row
            If sRow Is Nothing Then Exit Do
            ' Only empty lines and lines whose very first character is ";" are not counted, so
            ' iRow is 1-based over data lines. An indented comment counts as a row because
            ' this check runs before any trim.
            If sRow.Length > 0 AndAlso sRow.Substring(0, 1) <> ";" Then iCurRow += 1
        Loop
        oStream.Close()
        If sRow Is Nothing Then Throw New Exception("Row " & iRow & " not found in " & TxtFileName)

        'Parse sRow into fields
        sRow = sRow.Trim
        aVals = sRow.Split(cSeps, MAX_DIGITS)
        ' Every separator becomes §, then runs collapse to one, so empty fields vanish.
        ' Example: "10  ;20|30" becomes "10§20§30".
        For i = 0 To sSeps.Length - 1
            sRow = sRow.Replace(cSeps(i), "§"c)
        Next
        'Replace multiple sep with single sep
        Do
            sPrev = sRow
            sRow = sRow.Replace("§§", "§")
        Loop Until sPrev = sRow
        ' Capping the split at iCol + 1 leaves the wanted field at index iCol - 1, with
        ' everything after it lumped into the last element.
        aVals = sRow.Split("§".ToCharArray, iCol + 1)

        'iCol is 1-based
        sVal = aVals(iCol - 1)
        ' CDbl follows the current culture, so the decimal separator in the file must match
        ' it. On failure the raw field text is reported and the original exception is not
        ' kept.
        Try
            dVal = CDbl(sVal)
            Return dVal
        Catch ex As Exception
            Throw New Exception("Cant convert [" & sVal & "] to numeric value")
        End Try
    End Function

    ''' <summary>
    ''' Returns the chosen field of the first line whose first field equals Key, or "" when no
    ''' line does.
    ''' </summary>
    <Description("Return a string from a Lookup table into a text file using the first column as key"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(2)> _
    Public Shared Function LookupTableByKey(TxtFileName As String,
                            Key As String,
                            Optional iCol As Integer = Nothing,
                            Optional env As FMRuntimeEnv = Nothing) As String
        'Seek a given line in the file starting with some key
        'iCol specify which field to return, if not given automatically extract text after key
        'iCol can be specified empty and non zero with CX syntax
        ResolveFile(TxtFileName, env)
        Dim oStream As New IO.StreamReader(TxtFileName)
        Dim sRow As String = "" 'Read file line
        Dim sPrev As String = "" 'Previous read file line
        Dim sVal As String = ""   'Result value
        Dim i As Integer
        Dim sSeps As String = " ;|:#" & vbTab
        Dim cSeps() As Char = sSeps.ToCharArray
        Dim cc As Char
        Dim aVals() As String = Nothing

        Try
            Do
                sRow = oStream.ReadLine   'Read a row
                If sRow Is Nothing Then Exit Do
                sRow = sRow.Trim

                ' Lines are trimmed first, so an indented ";" still marks a comment here.
                If sRow.StartsWith(";") Then Continue Do

                ' This is only a case-insensitive substring filter. The exact match against the
                ' first field happens below, so a line holding the key elsewhere is parsed and
                ' then skipped.
                If sRow.IndexOf(Key, StringComparison.InvariantCultureIgnoreCase) < 0 Then Continue Do

                'Change all separators to §
                Dim s1 As String = ""
                Dim mute As Boolean = False
                ' A quote character toggles a quoted span and is itself dropped. Separators inside
                ' a quoted span are kept as they are. Example: KEY "a b";c becomes KEY§a b§c.
                For i = 0 To sRow.Length - 1
                    cc = sRow.Chars(i)
                    'Parse quotes to avoid replacement inside a string
                    If cc = """"c Then
                        mute = Not mute
                    Else
                        'Convert to § only if not in a string
                        If mute Then
                            s1 &= CStr(cc)
                        Else
                            If sSeps.Contains(CStr(cc)) Then
                                s1 &= "§"
                            Else
                                s1 &= CStr(cc)
                            End If
                        End If
                    End If
                Next

                sRow = s1

                'Replace multiple sep with single sep
                Do
                    sPrev = sRow
                    sRow = sRow.Replace("§§", "§")
                Loop Until sPrev = sRow

                aVals = Nothing

                ' An Integer parameter defaulted to Nothing holds 0, so this branch also runs when
                ' 0 is passed. The split is capped at 2 so the whole rest of the line stays in
                ' aVals(1), with its separators still turned into § and its quote marks already
                ' removed.
                If iCol = Nothing Then
                    aVals = sRow.Split("§".ToCharArray, 2)
                Else
                    aVals = sRow.Split("§".ToCharArray)
                End If

                ' A line with no separator cannot hold a value. The key must equal the whole first
                ' field, ignoring case. The first such line wins and ends the loop, and "" is
                ' returned when no line matches.
                If aVals.Length < 2 Then Continue Do 'Discard lines with no separator

                'Compare first parts
                If String.Compare(Key, aVals(0), True) = 0 Then
                    'Get the right part
                    If iCol = Nothing Then
                        sVal = aVals(1)
                    Else
                        ' aVals(0) is the key itself, so iCol counts the fields after the key
                        ' starting at 1.
                        sVal = aVals(iCol)
                    End If
                    Exit Do
                End If
            Loop
        Finally
            oStream.Close()
        End Try
        Return sVal
    End Function

    <Description("Read a setting data from INI file, return '#MISSING#' if defval not available"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(3)> _
    Public Shared Function ReadIni(IniFile As String, Section As String, Key As String, defval As String, env As FMRuntimeEnv) As String
        ResolveFile(IniFile, env)
        Try
            ' A Nothing default is replaced by the text #MISSING#. That text is what the
            ' caller sees wherever IniManager falls back to the default.
            If defval Is Nothing Then
                'Defval not given, set to #missing#
                defval = "#MISSING#"
            End If
            Return VisualBasic.Utility.IniManager.ReadINI(IniFile, Section, Key, defval)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    <Description("Read data from INI file filling a structure with matching field names and default values"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(3)> _
    Public Shared Function ReadIniStruct(IniFile As String, Section As String, DefVal As FMValue, env As FMRuntimeEnv) As FMValue
        'Read all keys from the INI section and populate
        'Returns a structure of fields, by default assume the existing fields in defval to reflect same key names
        ResolveFile(IniFile, env)
        Try
            ' The existence check runs on the path after ResolveFile.
            If Not FileExist(IniFile) Then Throw New Exception("File not found: " & IniFile)
            'Get all keys and values and assign to fields
            Dim KeyStr() As String = New String() {}
            Dim ValStr() As String = New String() {}
            Dim i As Integer
            Dim n As Integer
            Dim fv As FMValue

            'Read keys and values
            n = IniManager.ReadINISectionKeysAndVals(IniFile, Section, KeyStr, ValStr)
            ' An empty or absent section is an error rather than an unchanged DefVal.
            If n = 0 Then Throw New Exception("This section have no keys defined: " & Section)
            fv = DefVal

            For i = 0 To UBound(KeyStr)
                ' Every INI value is added as a string field, whatever type the same field has
                ' in DefVal.
                fv.Structure.AddField(KeyStr(i), FMValue.NewString(ValStr(i)))
            Next
            Return fv
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    <Description("Read all sections available from INI file"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(3)> _
    Public Shared Function ReadIniSections(IniFile As String, env As FMRuntimeEnv) As String()
        ResolveFile(IniFile, env)
        Try
            Dim SectStr() As String = New String() {}

            'Read serction list
            IniManager.ReadINISectionNames(IniFile, SectStr)
            Return SectStr
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    <Description("Read all keys available from INI file giving a section name"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(3)> _
    Public Shared Function ReadIniKeys(IniFile As String, Section As String, env As FMRuntimeEnv) As String()
        'Read the key list from a giver INI and section name
        'Returns an array of Keys
        ResolveFile(IniFile, env)
        Try
            Dim KeyStr() As String = New String() {}

            'Read keys and values
            IniManager.ReadINISectionKeys(IniFile, Section, KeyStr)
            Return KeyStr
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    <Description("Convert a file from source to destination, return final filesize, available scripts: DATALOAD-TO-XML,BASE64-TO-BINARY"), _
    Category("Files/Import"), _
    LicenseLevelAttribute(3)> _
    Public Shared Function ConvertFileToFile(SourceDataOrFile As String, DestFile As String, Script As String, env As FMRuntimeEnv) As Integer
        'Convert a file to an another file
        'SourceDataOrFile is the source full path or data to convert
        'DestFile is the converted file
        '-Script can be:
        '(DATALOAD-TO-XML) unzip a DataLoad (compressed) data structure to XML The file is UTF8 encoded (Windows/TEXTWEB context)
        '(BASE64-TO-BINARY) decode from base-64 and create a binary file (Windows/TEXTWEB context)
        'Returns the final filesize

        'Allow specifying sourcefiles with LOCAL or URL paths
        Dim bIsFilename As Boolean = True
        Dim sData As String
        ' A string over 255 characters, or one where File2Ext finds no extension, is taken as
        ' the data itself and is never resolved or checked on disk. Only file names go through
        ' ResolveFile and the existence check.
        If SourceDataOrFile.Length > 255 OrElse File2Ext(SourceDataOrFile) = "" Then
            bIsFilename = False
        Else
            ResolveFile(SourceDataOrFile, env)
        End If

        If bIsFilename AndAlso Not FileExist(SourceDataOrFile) Then Throw New Exception("SourceFile not found: " & SourceDataOrFile)

        'Allow reading text or binary files
        If bIsFilename Then
            sData = ReadTextFile(SourceDataOrFile, env)
        Else
            sData = String.Intern(SourceDataOrFile)
        End If

        ' Script names match regardless of case.
        Select Case Script.ToUpperInvariant
            Case "DATALOAD-TO-XML"
                'Saves a string to a compressed file deflating it
                'Then reads the file back and decodes the XML structure and saves it to a file
                Dim sTempFile As String = System.IO.Path.GetTempFileName()
                ' The data is written through deflateStringToFile into the temporary file,
                ' then read back and passed to UnzipString. GetTempFileName creates that file,
                ' so it is deleted afterwards, whether or not DestFile was written.
                Try
                    ZipUtility.deflateStringToFile(sData, sTempFile)
                    Dim sXMLContent As String = UnzipString(ReadTextFile(sTempFile, env))
                    System.IO.File.WriteAllText(DestFile, sXMLContent, Encoding.UTF8)
                Finally
                    System.IO.File.Delete(sTempFile)
                End Try
                Return FileSize(DestFile)
            Case "BASE64-TO-BINARY"
                Dim barr() As Byte = ZipUtility.DecodeBase64ToByteArray(sData)
                Dim fs As FileStream = File.Create(DestFile)
                fs.Write(barr, 0, barr.Length)
                fs.Close()
                Return FileSize(DestFile)
            Case Else
                Throw New Exception("ConvertFileToFile: Unrecognized format:" & Script)
        End Select
    End Function

    <Description("Return a boolean true if file exist"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FileExist(FullPath As String) As Boolean
        Return File.Exists(FullPath)
    End Function

    <Description("Return a boolean true if folder exist"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FolderExist(Path As String) As Boolean
        Return System.IO.Directory.Exists(Path)
    End Function

    <Description("Return the size in bytes of the given file"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FileSize(File As String) As Integer
        ' CInt on the Long length throws OverflowException for files larger than
        ' Integer.MaxValue bytes, which is about 2 GiB.
        Return CInt(FileLen(File))
    End Function

    <Description("Return the size of the given file formatted as string"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(2)> _
    Public Shared Function FormattedFileSize(File As String) As String
        ' Integer division truncates at each step. Example: 1,572,864 bytes gives 1536 KB and
        ' 1 MB, so the result is 1.5 MBytes. Anything under 1 MB is shown as whole KB, and
        ' anything under 1024 bytes as 0 KBytes.
        Dim iBytes As Long = FileLen(File)
        Dim iKbytes As Long = iBytes \ 1024
        Dim iMbytes As Long = iKbytes \ 1024
        Dim dMbytes As Double = iKbytes / 1024
        If iMbytes > 0 Then Return CStr(Round(dMbytes, 2, False)) + " MBytes"
        Return CStr(iKbytes) + " KBytes"
    End Function

    <Description("Return if the file is older than a given amount of minutes"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FileOlderThan(File As String, minutes As Integer) As Boolean
        ' Abs makes a write time in the future count too. A file stamped ahead of the clock by
        ' more than the given minutes also reads as older. DateDiff counts minute boundaries
        ' crossed, not full elapsed minutes. A missing file yields the far-past default of
        ' GetLastWriteTime, so it reads as older.
        Return Abs(DateDiff(DateInterval.Minute, IO.File.GetLastWriteTime(File), DateTime.Now)) > minutes
    End Function

    <Description("Return the creation date of the given file"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FileCreationDate(File As String) As DateTime
        Return IO.File.GetCreationTime(File)
    End Function

    <Description("Return the last write date of the given file"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function FileLastWriteDate(File As String) As DateTime
        Return IO.File.GetLastWriteTime(File)
    End Function

    <Description("Return a list of all files in a given folder (filter can be like ""*.dft;*.par"")"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(2)> _
    Public Shared Function GetAllFiles(Path As String, filter As String, Optional recurse As Boolean = False) As String()
        Try
            ' A missing folder gives an empty array instead of an exception. GetAllFilesLFN
            ' has no such catch.
            Return VBNetUtility.GetAllFiles(Path, filter, recurse)
        Catch ex As IO.DirectoryNotFoundException
            Return New String() {} 'empty list
        End Try
    End Function

    <Description("Return a list of all files in a given folder (filter can be like ""*.dft;*.par""), Use LFN/API for extra long filename support"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(2)> _
    Public Shared Function GetAllFilesLFN(Path As String, filter As String, Optional recurse As Boolean = False) As String()
        Return VBNetUtility.GetAllFiles_API(Path, filter, recurse)
    End Function

    <Description("Return a list of  all sub-folders in a given folder"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(2)> _
    Public Shared Function GetAllFolders(Path As String, Optional recurse As Boolean = False) As String()
        Return VBNetUtility.GetAllFolders_API(Path, recurse)
    End Function

    <Description("Check if a file is locked by another application, optionally wait for some time until it is unlocked"), _
    Category("Files/Utility"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function IsFileLocked(FileName As String, TimeOutMSec As Integer) As Boolean
        'Tests if a file is lockd by another user
        'The file locked by DataLoad is NOT readable indeed
        Dim Is_Locked As Boolean
        Dim NumTests As Integer
        Dim i As Integer

        Try
            If FileExist(FileName) Then
                ' Half the timeout is spent before the first open attempt and the other half
                ' retrying after a failure. Example: 1000 ms gives 20 tests, so 10 sleeps of
                ' 50 ms before opening and 10 more, each followed by a retry, if it fails. A
                ' missing file skips both and returns False.
                NumTests = TimeOutMSec \ 50
                For i = 1 To NumTests \ 2
                    'Sleeps for TimeOutMSec maximum
                    System.Threading.Thread.Sleep(50)
                Next i
                ' File.Open with only a mode asks for read-write access with no sharing. Any
                ' other open handle, or a failure for another reason such as denied access,
                ' lands in the Catch and is reported as locked once every retry has failed.
                Dim Stream As FileStream = File.Open(FileName, FileMode.Open)
                Stream.Close()
                Is_Locked = False
            End If
        Catch
            For i = 1 To NumTests \ 2
                'Sleeps for TimeOutMSec maximum
                System.Threading.Thread.Sleep(50)
                If Not IsFileLocked(FileName, 0) Then Return False
            Next i
            Is_Locked = True
        End Try
        Return Is_Locked


    End Function

    <Description("Return true if the specified pathname is a directory"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(1)> _
    Public Shared Function IsDirectory(path As String) As Boolean
        Return VBNetUtility.IsDirectory(path)
    End Function

    <Description("Return true if the specified pathname is an empty directory"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(1)> _
    Public Shared Function IsEmptyDirectory(path As String) As Boolean
        Return VBNetUtility.IsEmptyDirectory(path)
    End Function

    <Description("Return true if the specified file is readonly"), _
    Category("Files/Utility"),
    LicenseLevelAttribute(1)> _
    Public Shared Function IsReadOnly(file As String) As Boolean
        Return VBNetUtility.FileReadOnly(file)
    End Function

    <Description("Retrieves the file name given it's full path"), _
    Category("Files/Path"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function Path2File(FullPath As String) As String
        Return VBNetUtility.Path2File(FullPath)
    End Function

    <Description("Retrieves the folder name given a full filename"), _
    Category("Files/Path"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function Path2Dir(FullPath As String) As String
        Return VBNetUtility.Path2Dir(FullPath)
    End Function

    <Description("Retrieve the file extension from a full filename"), _
    Category("Files/Path"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function File2Ext(FullPath As String) As String
        Return VBNetUtility.File2Ext(FullPath)
    End Function

    <Description("Retrieve the file base from a full filename"), _
    Category("Files/Path"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function File2Base(FullPath As String) As String
        Return VBNetUtility.File2Base(FullPath)
    End Function

    <Description("Change the extension of the given filename"), _
    Category("Files/Path"), _
    LicenseLevelAttribute(1)> _
    Public Shared Function ChangeExt(FullPath As String, NewExt As System.String) As System.String
        Return VBNetUtility.ChangeExt(FullPath, NewExt)
    End Function

    <Description("Change the base of the given filename"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function ChangeBase(FullPath As String, NewBase As System.String) As System.String
        Return VBNetUtility.ChangeBase(FullPath, NewBase, False)
    End Function

    <Description("Change the folder of the given path"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function ChangeFolder(FullPath As String, NewFolder As System.String) As System.String
        Return VBNetUtility.ChangeDir(FullPath, NewFolder)
    End Function

    <Description("Add a prefix to the given filename ([XXX]file.dat)"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function AddFilePrefix(FullPath As String, Prefix As System.String) As System.String
        Return VBNetUtility.ChangeBase(FullPath, Prefix & File2Base(FullPath), False)
    End Function

    <Description("Add a suffix to the given filename (file[XXX].dat)"), _
        Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function AddFileSuffix(FullPath As String, Suffix As System.String) As System.String
        Return VBNetUtility.ChangeBase(FullPath, Suffix, True)
    End Function

    <Description("Remove the drive qualifier from path (i.e. C:\a\b --> \a\b)"), _
    Category("Files/Path"),
    LicenseLevelAttribute(2)> _
    Public Shared Function StripDrive(FullPath As String) As System.String
        Dim p As Integer
        ' Index 0 would mean ":\" with no drive letter before it, so only p of 1 or more
        ' strips. Example: C:\a\b gives p = 1 and returns \a\b. Paths without ":\", such as
        ' UNC paths, come back unchanged.
        p = FullPath.IndexOf(":\")
        If p <= 0 Then Return FullPath 'No drive, unchanged
        Return FullPath.Substring(p + 1) 'Strip the drive
    End Function

    <Description("Remove the extension qualifier from path (i.e. C:\a\b.txt --> \a\b)"), _
    Category("Files/Path"),
    LicenseLevelAttribute(2)> _
    Public Shared Function StripExt(FullPath As String) As System.String
        Dim s As String = FullPath
        Dim i As Integer = StrIndexOfRev(s, ".", 0)
        If i <= 0 Then Return s 'No extension to strip
        Return s.Substring(0, i)
    End Function

    <Description("Ensure the path always terminating with a trailing backslash"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function ValidateDir(Path As String) As String
        Return VBNetUtility.ValidateDir(Path)
    End Function

    <Description("Ensure the path does not terminate with a trailing backslash"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function UnQualifyPath(Path As String) As String
        Return VBNetUtility.UnqualifyPath(Path)
    End Function

    <Description("Compose multimple path parts into a single full qualified path"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function ComposePath(ParamArray pathparts() As String) As String
        Dim sOut As String = ""
        For Each sCompPath As String In pathparts
            ' Path.Combine drops everything before a rooted part, so a later part like \x or
            ' C:\x restarts the path. The empty starting value is absorbed by the first
            ' Combine, and a Nothing part throws.
            sOut = IO.Path.Combine(sOut, sCompPath)
        Next
        Return sOut
    End Function

    <Description("Extract the last folder name from a given complete path"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function LastFolderName(path As String) As System.String
        Return VBNetUtility.LastFolderName(path)
    End Function

    <Description("Return the parent path from the given complete path"), _
    Category("Files/Path"),
    LicenseLevelAttribute(1)> _
    Public Shared Function ParentPath(path As String) As System.String
        Return VBNetUtility.ParentPath(path)
    End Function

    <Description("Returns the UNC path of the given path "), _
   Category("Files/Path"),
   LicenseLevelAttribute(1)> _
    Public Shared Function UNCPath(path As String) As String
        Return VBNetUtility.GetUNCPath(path)
    End Function

    <Description("Combines the two given paths into a single system path "), _
   Category("Files/Path"),
   LicenseLevelAttribute(1)> _
    Public Shared Function Combine(path1 As String, path2 As String) As String
        Return System.IO.Path.Combine(path1, path2)
    End Function


    <Description("Combines the two given paths into a single web path "), _
   Category("Files/Path"),
   LicenseLevelAttribute(2)> _
    Public Shared Function WebCombine(path1 As String, path2 As String) As String
        ' Every backslash becomes a slash, including any already inside path1 or path2.
        Return System.IO.Path.Combine(path1, path2).Replace("\", "/")
    End Function

    <Description("Returns an empty list of strings (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function EmptyListStr(items As Integer) As String()
        'Each item filled with ""
        Dim Lst() As String = New String(items - 1) {}
        ' A new String array holds Nothing in each slot, so this loop is what makes every item
        ' "". An items value of 0 gives an empty array; a value below 0 fails at the
        ' allocation.
        Dim n As Integer
        For n = 1 To items
            Lst(n - 1) = ""
        Next
        Return Lst
    End Function

    <Description("Returns an empty list of doubles (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function EmptyListDbl(items As Integer) As Double()
        'Each item filled with 0
        Dim Lst() As Double = New Double(items - 1) {}
        Dim n As Integer
        For n = 1 To items
            Lst(n - 1) = 0.0
        Next
        Return Lst
    End Function

    <Description("Returns an empty list of integers (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function EmptyListInt(items As Integer) As Integer()
        'Each item filled with 0
        Dim Lst() As Integer = New Integer(items - 1) {}
        Dim n As Integer
        For n = 1 To items
            Lst(n - 1) = 0
        Next
        Return Lst
    End Function

    <Description("Returns a filled list of strings (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function NewListStr(ParamArray valuelist As String()) As String()
        'items taken from the given value array
        Return valuelist
    End Function

    <Description("Returns an implicit list using arguments as list items"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function NewList(ParamArray values As FMValue()) As FMValue
        'Create a list from valued components, at least one value shoud be specified
        If values.Length = 0 Then Throw New Exception("NewList: At least a value should be specified.")

        'Get the reference sample
        Dim sample As FMValue = values(0)
        'Create a new temporary structure that implicitly defines the new type
        Dim MyList As FMValue = FMValue.EmptyListValue("ImplicitList", sample.TypeName)

        ' The list type comes from the first value only; the others are added as given.
        For i As Integer = 0 To values.Length - 1
            MyList.List.Add(values(i))
        Next
        Return MyList
    End Function
    <Description("Returns a filled list of doubles (index 0-based)"), _
    Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function NewListDbl(ParamArray valuelist As Double()) As Double()
        'items taken from the given value array
        Return valuelist
    End Function

    <Description("Returns a filled list of doubles (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function NewListInt(ParamArray valuelist As Integer()) As Integer()
        'items taken from the given value array
        Return valuelist
    End Function

    <Description("Returns an filled list of strings initialized to a given value (index 0-based)"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function FillListStr(items As Integer, value As String) As String()
        'Each item filled with given value
        Dim Lst() As String = New String(items - 1) {}
        Dim n As Integer
        For n = 1 To items
            Lst(n - 1) = value
        Next
        Return Lst
    End Function

    <Description("Returns a numeric sequence pattern with a specific range and step"), _
   Category("Data/Lists"), _
   LicenseLevelAttribute(2)> _
    Public Shared Function DecimalRange(StartRng As Double, StopRng As Double, StepIncr As Double) As Double()
        Dim i, items As Integer
        Dim v As Double
        Dim RetSingleton() As Double
        ' A zero step is replaced by 1. When start equals stop, one element comes back
        ' whatever the step is.
        If StepIncr = 0 Then StepIncr = 1
        If StartRng = StopRng Then
            'One element is returned
            ReDim RetSingleton(0)
            RetSingleton(0) = StartRng
            Return RetSingleton
        End If
        ' CInt rounds to the nearest integer, so the count can exceed what fits in the range.
        ' Example: 0 to 1 step 0.4 gives 1 / 0.4 + 1 = 3.5, rounded to 4 slots. The loop then
        ' stops after 0, 0.4 and 0.8.
        items = CInt((Abs(StopRng - StartRng) / Abs(StepIncr)) + 1)
        'Check if step is compatible with range
        If Not Sign(StopRng - StartRng) = Sign(StepIncr) Then Throw New Exception("Step in violating given range")

        ReDim RetSingleton(items - 1)
        v = StartRng
        For i = 1 To items
            RetSingleton(i - 1) = v
            v = v + StepIncr
            If (StepIncr > 0 AndAlso v > StopRng) OrElse (StepIncr < 0 AndAlso v < StopRng) Then Exit For
        Next
        ' After Exit For, i equals the number of values written, so this trims the unused
        ' slots. In the example above the array is cut from 4 to 3.
        ReDim Preserve RetSingleton(i - 1)
        Return RetSingleton
    End Function

    <Description("Returns an integer numeric counter with a specific range"), _
    Category("Data/Lists"), _
    LicenseLevelAttribute(2)> _
    Public Shared Function IntegerRange(StartRng As Integer, StopRng As Integer, Optional StepRng As Integer = 1) As Integer()
        'Sign of the incremental step counter
        Dim Inc As Integer
        'Basic list returned
        Dim Lst As List(Of Integer) = New List(Of Integer)
        'Current counter
        Dim iter As Integer

        'Define default sign
        If Sign(StopRng - StartRng) >= 0 Then Inc = 1 Else Inc = -1
        ' Any explicit step other than 0 or 1 replaces the default direction. A step whose
        ' sign is opposite to stop minus start makes the For loop run zero times and returns
        ' an empty array. A step of 1 on a descending range still counts down by 1.
        If StepRng <> 0 And StepRng <> 1 Then Inc = StepRng

        If StartRng = StopRng Then
            Lst.Add(StartRng)
            Return Lst.ToArray
        End If
        For iter = StartRng To StopRng Step Inc
            Lst.Add(iter)
        Next

        Return Lst.ToArray
    End Function

    <Description("Remove last element from a generic list"), _
     Category("Data/Lists"),
     LicenseLevelAttribute(2)> _
    Public Shared Function RemoveLastItem(list As FMValue) As FMValue
        'Remove the last item from the list
        If Not list.IsListType Then Throw New Exception("Only list values are accepted")
        If list.List.Count = 0 Then Return list

        ' The clone leaves the caller's list unchanged. An empty list is returned as the same
        ' value, not as a copy.
        Dim c As FMValue = list.Clone
        c.List.RemoveAt(c.List.Count - 1)
        Return c
    End Function

    <Description("*Remove last element from a list of doubles"), _
     Category("Data/Lists"),
     LicenseLevelAttribute(2)> _
    Public Shared Function RemoveLastDbl(DblList() As Double) As Double()
        Dim dLst(0) As Double
        ' Zero or one element both give a single 0.0, never an empty array. ReDim Preserve
        ' allocates a new array, so the caller's array keeps its length.
        If DblList.Length <= 1 Then Return dLst
        ReDim Preserve DblList(DblList.Length - 2)
        Return DblList
    End Function


End Class
