Option Compare Text

Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.IO

Imports RDAppContext = GardeFen.Configurator.RDAppContext
Imports RDFoundationModel = GardeFen.Configurator.RDFoundationModel
Imports RDGlobalsRD = GardeFen.Configurator.RDAppContext.GlobalsRD

Imports VBNetUtility = GardeFen.VisualBasic.Utility.VBNetUtility

Partial Public Class RDBasicFunctions

#Region " Files IO functions "

    ''' <summary>
    ''' Opens the file with the system default ANSI code page, but the third argument lets a byte
    ''' order mark at the start of the file override it. The whole content comes back as one string,
    ''' line breaks included.
    ''' </summary>
    <Description("Read a text file into string")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReadTextFile(ByVal TxtFileName As String, ByVal env As RDFoundationModel.FMRuntimeEnv) As String
        ResolveFile(TxtFileName, env)
        Dim sr As StreamReader = New StreamReader(TxtFileName, System.Text.Encoding.Default, True)
        Dim str As String = sr.ReadToEnd
        sr.Close()
        Return str
    End Function

    ''' <summary>
    ''' Each byte becomes one Integer from 0 to 255. Only as many bytes as the file holds are
    ''' returned, so asking for 100 bytes of a 40-byte file gives 40 values.
    ''' </summary>
    <Description("Read binary file header into integer array, Use ByteSize <= 0 to read the entire file")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReadBinaryFile(ByVal BinFileName As String, ByVal NumBytes As Integer, ByVal env As RDFoundationModel.FMRuntimeEnv) As Integer()
        ResolveFile(BinFileName, env)
        If Not FileExist(BinFileName) Then
            Throw New System.Exception("File not found: " + BinFileName)
        End If

        Dim ReadArr() As Byte
        If NumBytes <= 0 Then
            'read all the file
            ReadArr = IO.File.ReadAllBytes(BinFileName)
        Else
            Dim st As Stream = New FileStream(BinFileName, FileMode.Open, FileAccess.Read)
            Dim br As BinaryReader = New BinaryReader(st)
            Dim length As Long = NumBytes
            ReadArr = br.ReadBytes(NumBytes)
            br.Close()
            st.Close()
        End If
        ' GetUpperBound gives -1 for an empty byte array, so an empty file gives an empty Integer
        ' array. CopyTo widens each Byte into the matching Integer slot.
        Dim ReadArrInt((ReadArr.GetUpperBound(0))) As Integer
        ReadArr.CopyTo(ReadArrInt, 0)

        Return ReadArrInt
    End Function

    ''' <summary>
    ''' The text is written to a temporary file and parsed by ReadMatrixFromFile with a Nothing env.
    ''' Any delimiter, comment or parse rule that applies to files therefore applies to the string
    ''' too.
    ''' </summary>
    <Description("Read a matrix of double values from string (encoded as in file)")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function ReadMatrixFromString(ByVal DataString As String) As Double()()
        ' create a temporary file
        Dim templatePath = System.IO.Path.GetTempFileName()
        Try
            'write the string to file
            Dim writer As New StreamWriter(templatePath)
            writer.Write(DataString)
            writer.Flush()
            writer.Close()
            writer = Nothing
            Return ReadMatrixFromFile(templatePath, Nothing)
        Catch ex As Exception
            Throw ex
        Finally
            ' GetTempFileName has already created the file, so it is deleted here whether the
            ' parse succeeds or throws.
            File.Delete(templatePath)
        End Try
    End Function

    ''' <summary>
    ''' Each data line becomes one row of doubles, and rows may differ in length. Example: "1;2|3"
    ''' gives the row {1, 2, 3}.
    ''' </summary>
    <Description("Read a matrix of double values from file")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReadMatrixFromFile(ByVal TxtFileName As String, ByVal env As RDFoundationModel.FMRuntimeEnv) As Double()()
        ResolveFile(TxtFileName, env)

        Dim sr As StreamReader = New StreamReader(TxtFileName)
        Dim inputStr As String
        Dim inputStr2 As String
        Dim oneStr As String
        Dim oneNum As Double
        Dim i, n, iLine As Integer
        ' With no data lines this empty outer array is returned as it is, so a file of only blanks
        ' and comments gives zero rows.
        Dim ret(-1)() As Double
        Dim Delim As String = " ;|:#" + vbTab
        Dim sepDelim() As Char = Delim.ToCharArray

        Dim oneLine() As String = Nothing

        Do
            inputStr = sr.ReadLine
            If inputStr Is Nothing Then Exit Do

            inputStr = inputStr.Trim
            ' Blank lines and lines whose trimmed text starts with ";" or "'" are skipped and do
            ' not advance iLine.
            If inputStr.Length = 0 Then
            ElseIf inputStr.Substring(0, 1) = ";" Then 'commented line
            ElseIf inputStr.Substring(0, 1) = "'" Then 'commented line (VB style)
            Else
                'a valid line for data table
                iLine += 1
                ReDim Preserve ret(iLine - 1)
                'extract all the tokens separated by Delim characters
                Do
                    ' Tabs become spaces and runs of spaces shrink to one, repeating until nothing
                    ' changes. After this step a single space is the only whitespace left between
                    ' tokens.
                    inputStr2 = inputStr
                    inputStr = inputStr.Replace(vbTab, " ")
                    inputStr = inputStr.Replace("  ", " ")
                Loop Until inputStr = inputStr2

                inputStr = inputStr.Trim
                ' A space on either side of any delimiter is absorbed into one §. Example: "1 | 2"
                ' becomes "1§2" instead of leaving extra empty fields.
                Do
                    inputStr2 = inputStr
                    For i = 0 To Delim.Length - 1
                        inputStr = inputStr.Replace(sepDelim(i) + " ", "§")
                        inputStr = inputStr.Replace(" " + sepDelim(i), "§")
                    Next
                Loop Until inputStr = inputStr2

                ' Any delimiter left, including a lone space, now becomes §. Two delimiters in a
                ' row such as ";;" become "§§" and so leave an empty field, which still goes to
                ' CSafeDbl.
                For i = 0 To Delim.Length - 1
                    inputStr = inputStr.Replace(sepDelim(i), "§"c)
                Next

                'parsing terminated: I'll get the numbers on on array cells
                oneLine = inputStr.Split("§".ToCharArray)
                'resize the line array
                n = oneLine.Length
                ' The inner array of a new row starts as Nothing. ReDim Preserve creates it with
                ' exactly the number of tokens found on that line.
                ReDim Preserve ret(iLine - 1)(n - 1)
                For i = 0 To n - 1
                    oneStr = oneLine(i)
                    'here do a double convert
                    Try
                        'try a direct conversion
                        oneNum = VBNetUtility.CSafeDbl(oneStr)
                        ret(iLine - 1)(i) = oneNum
                    Catch ex As Exception
                        ' The message shows the raw token text so the bad cell can be found in the
                        ' file.
                        Throw New System.Exception("Cant convert [" + oneStr + "] to numeric value")
                    End Try
                Next
            End If
        Loop
        sr.Close()

        Return ret
    End Function

    ''' <summary>
    ''' Uses the same tokenizing as ReadMatrixFromFile, but every field is kept as text with no
    ''' conversion.
    ''' </summary>
    <Description("Read a table of values from file using curstom separators")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function ReadTableFromFile(ByVal TxtFileName As String, ByVal Sep As String, ByVal env As RDFoundationModel.FMRuntimeEnv) As String()()

        ResolveFile(TxtFileName, env)

        Dim sr As StreamReader = New StreamReader(TxtFileName)
        Dim inputStr As String
        Dim inputStr2 As String
        Dim oneStr As String
        Dim i, n, iLine As Integer
        Dim ret(-1)() As String
        Dim Delim As String = " ;|:#" & vbTab
        ' A non-empty Sep replaces the whole default delimiter set. A Nothing Sep compares equal
        ' to "" in VB, so it also keeps the defaults.
        If Sep <> "" Then
            Delim = Sep
        End If
        Dim sepDelim() As Char = Delim.ToCharArray

        Dim oneLine() As String = Nothing

        Do
            inputStr = sr.ReadLine
            If inputStr Is Nothing Then Exit Do

            inputStr = inputStr.Trim
            If inputStr.Length = 0 Then
            ElseIf inputStr.Substring(0, 1) = ";" Then 'commented line
            ElseIf inputStr.Substring(0, 1) = "'" Then 'commented line
            Else
                'a valid line for data table
                iLine += 1
                ReDim Preserve ret(iLine - 1)
                'extract all the tokens separated by Delim characters
                Do
                    inputStr2 = inputStr
                    ' This runs even when Sep is custom, so tabs and repeated spaces inside a
                    ' field are still reduced. With Sep "," the field "a<tab>b" comes back as "a
                    ' b".
                    inputStr = inputStr.Replace(vbTab, " ")
                    inputStr = inputStr.Replace("  ", " ")
                Loop Until inputStr = inputStr2

                inputStr = inputStr.Trim
                Do
                    inputStr2 = inputStr
                    For i = 0 To Delim.Length - 1
                        inputStr = inputStr.Replace(sepDelim(i) + " ", "§")
                        inputStr = inputStr.Replace(" " + sepDelim(i), "§")
                    Next
                Loop Until inputStr = inputStr2

                For i = 0 To Delim.Length - 1
                    inputStr = inputStr.Replace(sepDelim(i), "§"c)
                Next

                'parsing terminated: I'll get the numbers on on array cells
                oneLine = inputStr.Split("§".ToCharArray)
                'resize the line array
                n = oneLine.Length
                ReDim Preserve ret(iLine - 1)(n - 1)
                For i = 0 To n - 1
                    oneStr = oneLine(i)
                    'here do not perform any conversion
                    ret(iLine - 1)(i) = oneStr
                Next
            End If
        Loop
        sr.Close()

        Return ret

    End Function

    ''' <summary>
    ''' iLine is 1-based and counts every physical line, blank and comment lines included. An iLine
    ''' of 0 or less returns "", and a line past the end of the file gives Nothing.
    ''' </summary>
    <Description("Return a string by line index from a textfile Lookup Table")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(3)> _
    Public Shared Function LookupTableStr(ByVal TxtFileName As String, ByVal iLine As Integer, ByVal env As RDFoundationModel.FMRuntimeEnv) As String
        ResolveFile(TxtFileName, env)
        Dim sr As StreamReader = New StreamReader(TxtFileName)
        Dim inputStr As String = ""
        Dim iActual As Integer = 0
        'read up to required line number
        While (iActual < iLine)
            inputStr = sr.ReadLine()
            iActual += 1
        End While
        sr.Close()
        Return inputStr
    End Function

    ''' <summary>
    ''' Unlike LookupTableStr, only non-empty lines whose first character is not ";" are counted.
    ''' The check runs before any trim, so an indented ";" line still counts as a row.
    ''' </summary>
    <Description("Return a double by line index from a textfile Lookup Table")> _
    <Category("Files/Import")> _
    <RDAppContext.LicenseLevel(2)> _
    Public Shared Function LookupTableVal(ByVal TxtFileName As String, ByVal iLine As Integer, ByVal env As RDFoundationModel.FMRuntimeEnv) As Double
        ResolveFile(TxtFileName, env)
        Dim sr As StreamReader = New StreamReader(TxtFileName)
        Dim inputStr As String = ""
        Dim iActual As Integer = 0
        'read up to required line number
        While (iActual < iLine)
            inputStr = sr.ReadLine()
            If inputStr Is Nothing Then Exit While
            If inputStr.Length > 0 AndAlso Not inputStr.Substring(0, 1) = ";" Then
                iActual += 1
            End If
        End While
        sr.Close()
        'here remove trailing comments
        Dim pos As Integer
        ' Text from the first ";", "#" or ":" onward is dropped, but only at index 1 or later.
        ' Example: "3.5 ; gain" becomes "3.5 ", which CDbl still accepts.
        pos = inputStr.IndexOf(";")
        If pos > 0 Then
            inputStr = inputStr.Substring(0, pos)
        End If
        pos = inputStr.IndexOf("#")
        If pos > 0 Then
            inputStr = inputStr.Substring(0, pos)
        End If
        pos = inputStr.IndexOf(":")
        If pos > 0 Then
            inputStr = inputStr.Substring(0, pos)
        End If
        'now cast to double
        Dim str As String = inputStr
        ' CDbl follows the current culture for the decimal separator. An empty line, or one that
        ' starts with "#" or ":", fails here and is reported with its text.
        Try
            'try a direct conversion
            Return CDbl(str)
        Catch ex As Exception
            Throw New System.Exception("Cant convert [" + str + "] to numeric value")
        End Try
    End Function

#End Region

End Class
