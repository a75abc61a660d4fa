Imports System.IO
Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports BRIDAVEX.Base.DB.Executive
Imports BRIDAVEX.Utilities.Importing

Public Class ImportTests
    ''' <summary>
    ''' Opens the product database the current settings name and returns the first column of the
    ''' first row as Long; used both for COUNT(*) and, once, to read a stored number.
    ''' </summary>
    Private Shared Function Count(ByVal sql As String) As Long
        Using cn = Access.OpenProductDb()
            Return CLng(Access.Command(cn, sql).ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub ImportStdRegistersTheCategoryAndItsDocumentsOnce()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "imp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The test changes three global settings, so all three are saved first and restored in
        ' Finally.
        Dim oldServer As String = Settings.DBServer, oldName As String = Settings.DBName, oldStd As String = Settings.StandardFolder
        Try
            ' Creates a local database "reg" inside the temporary folder and points DBName at it;
            ' StandardFolder is set to the same folder, the folder the document paths checked
            ' below are built from.
            DBCreator.ConnectDB(dir, "reg", "", "", Nothing, Settings.eTargetPlatform.LOCAL, False)
            Settings.DBName = "reg"
            Settings.StandardFolder = dir
            Dim smp As String = Path.Combine(dir, "screws.smp")
            ' The .smp holds one category with one numeric length property in mm and two
            ' documents, M6 and M8, whose values for property 1 are 6 and 8.
            File.WriteAllText(smp,
                "<smap type=""PART"" partGuid=""{P1}"" partVersion=""1"">" &
                "<category guid=""{C1}"" version=""1"" branch=""Screws"" norm=""1"" catalog=""1"" specification=""Hex screw"">" &
                "<prop id=""1"" guid=""{D}"" name=""d"" class=""NUMERIC"" unitClass=""LENGTH"" unit=""MM""/>" &
                "<doc file=""m6.par"" guid=""{G6}"" version=""1"" name=""M6""><val prop=""1"" num=""6"" str=""6""/></doc>" &
                "<doc file=""m8.par"" guid=""{G8}"" version=""1"" name=""M8""><val prop=""1"" num=""8"" str=""8""/></doc>" &
                "</category></smap>")

            Dim errors As New List(Of String)
            ' Errors are collected through the event rather than thrown, so the test can assert
            ' that the list is empty.
            Dim imp As New Import(False)
            AddHandler imp.ErrorOccurred, Sub(f As String, m As String) errors.Add(f & ": " & m)
            imp.Import_STD(New CountableWrapStringDict(New String() {smp}), True, False, "register", False)
            ' A second run with the version check finds both documents registered already.
            imp.Import_STD(New CountableWrapStringDict(New String() {smp}), True, False, "register", False)

            Assert.Empty(errors)
            ' After two runs there is still one category row, two document rows and one property
            ' link, so the second run added nothing.
            Assert.Equal(1L, Count("SELECT COUNT(*) FROM categories WHERE aguid = '{C1}'"))
            Assert.Equal(2L, Count("SELECT COUNT(*) FROM documents"))
            Assert.Equal(1L, Count("SELECT COUNT(*) FROM cats_prop"))
            ' The document named "M8" is stored with partfile "M8", and its property value keeps
            ' the number 8 from the file.
            Assert.Equal(8L, Count("SELECT numval FROM prop_vals v JOIN documents d ON d.id_doc = v.id_doc WHERE d.partfile = 'M8'"))
            ' Looking a document up by its full path under the standard folder and by its GUID and
            ' version gives the same id.
            Assert.Equal(DB.DBDoc.Get_DocID_By_FilePath(Path.Combine(dir, "m6.par")), DB.DBDoc.Get_DocID_By_GUIDVer("{G6}", 1))
        Finally
            Settings.DBServer = oldServer : Settings.DBName = oldName : Settings.StandardFolder = oldStd
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ImportStdReportsACategoryThatCannotBeWritten()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "imp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim oldServer As String = Settings.DBServer, oldName As String = Settings.DBName, oldStd As String = Settings.StandardFolder
        Try
            ' The product database named in the settings does not exist.
            Settings.DBServer = dir
            ' DBServer points at the temporary folder, which holds no database named "missing".
            Settings.DBName = "missing"
            Settings.StandardFolder = dir
            Dim smp As String = Path.Combine(dir, "screws.smp")
            File.WriteAllText(smp,
                "<smap type=""PART"" partGuid=""{P1}"" partVersion=""1"">" &
                "<category guid=""{C1}"" version=""1"" branch=""Screws"" norm=""1"" catalog=""1"" specification=""Hex screw"">" &
                "<doc file=""m6.par"" guid=""{G6}"" version=""1"" name=""M6""/>" &
                "</category></smap>")

            Dim errors As New List(Of String)
            Dim imp As New Import(False)
            ' Only the file name is recorded, so the check below can compare the list directly
            ' with the input file names.
            AddHandler imp.ErrorOccurred, Sub(f As String, m As String) errors.Add(f)
            imp.Import_STD(New CountableWrapStringDict(New String() {smp}), True, False, "register", False)

            ' The failure to write the category is reported once, through ErrorOccurred, naming
            ' the .smp file, instead of being thrown out of Import_STD.
            Assert.Equal(New String() {smp}, errors.ToArray())
        Finally
            Settings.DBServer = oldServer : Settings.DBName = oldName : Settings.StandardFolder = oldStd
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
