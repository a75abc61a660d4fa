Imports System.Globalization
Imports System.Threading
Imports SEERModel
Imports Xunit

Public Class SpringsModelTests

    ' The spring routine writes the design's dimensions into the variables of the active part,
    ' as invariant number text whatever the user's decimal sign (here a comma).
    <Fact>
    Public Sub CreateModelEditsTheVariablesOfTheActivePart()
        ' The thread's culture is saved so the Finally can put it back for later tests, and the
        ' host is quit there even when an assertion fails.
        Dim lOld As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim lHost As New SolidEdgeHost.Application()
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Dim lDoc As Object = lHost.Documents.Add("SolidEdge.PartDocument")
            ' WireDia is a distance variable and Coils a plain number; the distance keeps its
            ' value in metres, so a formula of 2.5 reads back as 0.0025.
            lDoc.Variables.Add("WireDia", "1", SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance)
            lDoc.Variables.Add("Coils", "5")
            Dim lDims(1) As clsSpringsModel.dim_array
            lDims(0).dim_name = "WireDia" : lDims(0).dim_value = 2.5
            lDims(1).dim_name = "Coils" : lDims(1).dim_value = 8

            Assert.Equal(0S, New clsSpringsModel().RSE_CreateModel("Spring", lDims))

            ' Under de-DE a culture-formatted 2.5 would read 2,5; the formula must carry the
            ' invariant point.
            Assert.Equal("2.5", CStr(lDoc.Variables.Item("WireDia").Formula))
            Assert.Equal(0.0025, CDbl(lDoc.Variables.Item("WireDia").Value), 9)
            Assert.Equal(8.0, CDbl(lDoc.Variables.Item("Coils").Value), 9)
        Finally
            Thread.CurrentThread.CurrentCulture = lOld
            lHost.Quit()
        End Try
    End Sub

End Class
