Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The extension spring's report, written into the test's folder, lists the rows of the dialog's
' result list.
<Collection("The running host")>
Public Class ExtensionReportTests
    Inherits RunningHost

    <Fact>
    Public Sub TheExtensionSpringReportListsTheResultsTheDialogShows()
        SEERCommon.SEERReportClass.ReportFolder = mFolder
        SEERCommon.SEERReportClass.OpenReport = False
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New ExtensionSpring.frmExtensionSpring()
        lDialog.Show()
        Application.DoEvents()
        Press(lDialog, "btnCalculate")
        Press(lDialog, "btnSaveAs")

        Dim lHtml As String = File.ReadAllText(Directory.GetFiles(mFolder, "*_Report.html").Single())
        Dim lGrid As DataGridView = CType(lDialog.Controls.Find("SELResultDimensions", True)(0).Controls(0), DataGridView)
        For Each lRow As DataGridViewRow In lGrid.Rows
            Assert.Contains("<tr><td>" & WebUtility.HtmlEncode(CStr(lRow.Cells(0).Value)) & "</td><td>" & WebUtility.HtmlEncode(CStr(lRow.Cells(1).Value)) & "</td>", lHtml)
        Next
    End Sub

    ' The material section of a part whose material has a name but no values, and Create in edit
    ' mode with nothing selected, pass their error on instead of leaving a part-filled report or
    ' closing the dialog with nothing made.
    <Fact>
    Public Sub TheMaterialSectionAndCreatePassTheirErrorOn()
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New ExtensionSpring.frmExtensionSpring()
        lDialog.Show()
        Application.DoEvents()
        Dim lPart As Object = mHost.Documents.Add("SolidEdge.PartDocument")
        lPart.Properties.Item(7).Item(1).Value = "Steel"
        Dim lArgs() As Object = {New SEERCommon.SEERReportClass.SubSectionStructure(0) {}, New SEERCommon.SEERReportClass.RowStructure(0) {}, 0, -1}
        Dim lSection As MethodInfo = lDialog.GetType().GetMethod("InitializeReportFor_MaterialSE", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.Throws(Of TargetInvocationException)(Function() lSection.Invoke(lDialog, lArgs))

        lPart.Close(False)
        ExtensionSpring.modIOVariables.EditFlag = True
        Try
            Assert.ThrowsAny(Of Exception)(Function() lDialog.CreatePart())
        Finally
            ExtensionSpring.modIOVariables.EditFlag = False
        End Try
    End Sub
End Class
