Imports System.Windows.Forms
Imports PriteRa
Imports Xunit

' The spur gear's final-values dialog over the host stand-in, as the advanced calculation opens it.
Public Class FinalizeResultTests

    ' The document shows lengths in inches: the module of 2 mm shows as 0.08 in and the centre
    ' distance of 20 + 40 teeth as 2.4 in. Apply hands them back in millimetres, as shown:
    ' 0.08 in = 2.032 mm and 2.4 in = 60.96 mm; the pressure angle stays 20 degrees.
    <Fact>
    Public Sub TheFinalValuesShownInInchesComeBackInMillimetres()
        Dim lHost As New SolidEdgeHost.Application()
        Try
            Dim lDoc As Object = lHost.Documents.Add("SolidEdge.PartDocument")
            CType(lDoc.UnitsOfMeasure, SolidEdgeHost.UnitsOfMeasure).Of(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance).Units = 0
            Using lForm As New frmFinalizeResult With {.TempZ1 = "20", .TempZ2 = "40", .TempMn = "2", .TempCD = "60", .TempHA = "0", .TempPA = "20",
                    .lblAC_NA = "Normal", .lblAC_StubbedGear = "Stub", .lblAC_LongGear = "Long"}
                lForm.Show()
                Application.DoEvents()
                Assert.Equal(0.08, CDbl(lForm.Controls.Find("txt_Mn", True)(0).Text))
                CType(lForm.Controls.Find("btn_Apply", True)(0), Button).PerformClick()
                Application.DoEvents()
                Assert.Equal(2.032, CDbl(lForm.TempMn), 6)
                Assert.Equal(60.96, CDbl(lForm.TempCD), 6)
                Assert.Equal(20.0, CDbl(lForm.TempPA), 6)
            End Using
        Finally
            lHost.Quit()
        End Try
    End Sub

    ' With no host running the dialog cannot show the values in the document's units; closing it
    ' leaves the values it was given.
    <Fact>
    Public Sub WithoutTheHostClosingKeepsTheGivenValues()
        Using lForm As New frmFinalizeResult With {.TempZ1 = "20", .TempZ2 = "40", .TempMn = "2", .TempCD = "60", .TempHA = "0", .TempPA = "20"}
            lForm.Show()
            Application.DoEvents()
            lForm.Close()
            Assert.Equal({"20", "40", "2", "60"}, {lForm.TempZ1, lForm.TempZ2, lForm.TempMn, lForm.TempCD})
        End Using
    End Sub

End Class
