Imports System.IO
Imports System.Net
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
End Class
