Imports SEERCommon
Imports SEERModel

Namespace CompressionSpring
''' <summary>
''' The materials of the material list by position: the first entry is the one whose tensile
''' strength the user gives (the report shows it only for this entry).
''' </summary>
Friend Enum SpringMaterial As Short
    MusicWire = 0
End Enum

Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "Model"

    ''' <summary>
    ''' Writes the computed spring into the part the template made (parFileName is the active
    ''' part): wire diameter d, outside diameter D1, length L1 (at preload for view 1, at the
    ''' applied load for view 2), active coils n and total coils nt (two closed end coils), all in
    ''' mm. Returns 0, or the status of the model routine or the error number.
    ''' </summary>
    Function ModelABlock(ByRef parFileName As String) As Short
        Dim Obj As New clsSpringsModel
        Dim Array(5) As clsSpringsModel.dim_array
        Dim L1 As Double

        Try
            If modelView = 1 Then
                L1 = CompressionSpring.LengthAtPreloadResult
            Else
                L1 = CompressionSpring.LengthAtAppliedLoadResult
            End If
            Array(1).dim_name = "d"
            Array(1).dim_value = CompressionSpring.WireDiaResult * 1000
            Array(2).dim_name = "D1"
            Array(2).dim_value = CompressionSpring.OutsideDiameterResult * 1000
            Array(3).dim_name = "L1"
            Array(3).dim_value = L1 * 1000
            Array(4).dim_name = "n"
            Array(4).dim_value = CompressionSpring.ActiveCoilsResult
            Array(5).dim_name = "nt"
            Array(5).dim_value = CompressionSpring.ActiveCoilsResult + 2
            ModelABlock = Obj.RSE_CreateModel(parFileName, Array)
        Catch excp As Exception
            ModelABlock = Err.Number
        Finally
            Obj = Nothing
        End Try
    End Function

#End Region

#Region "Report Generation"

    ''' <summary>
    ''' An exception from writing the report is shown to the user. The failure reasons are reset
    ''' to a single element only after CreateReport succeeds.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim SEERReportObj As New SEERReportClass("DTSEERV19")
        Dim lReportHeader As SEERReportClass.ReportHeaderStructure
        Dim lSubSection(0) As SEERReportClass.SubSectionStructure
        Dim lRows(0) As SEERReportClass.RowStructure

        Try
            InitializeReportClass(lReportHeader, lSubSection, lRows)
            SEERReportObj.CreateReport(lReportHeader, lSubSection, lRows)
            ReDim FailReasonStringsForReport(0)
        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the sections in report order. Every section leaves one spare slot at the end of both
    ''' arrays, which is not handed on.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure)
        Dim i As Integer = -1
        Dim SubSectionsStructure(0) As SEERReportClass.SubSectionStructure
        Dim Rowstructure(0) As SEERReportClass.RowStructure
        Dim lReportHeaderClass As SEERReportClass.ReportHeaderStructure

        Try
            InitializeReportFor_Header(lReportHeaderClass)
            InitializeReportFor_Inputs(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_MaterialDT(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_MaterialSE(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_Guide(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_Results(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_FailureReasons(SubSectionsStructure, Rowstructure, i + 1, i)
            ReDim lSubSection(UBound(SubSectionsStructure) - 1)
            ReDim lRows(UBound(Rowstructure) - 1)
            Array.Copy(SubSectionsStructure, lSubSection, UBound(SubSectionsStructure))
            Array.Copy(Rowstructure, lRows, UBound(Rowstructure))
            lReportHeader = lReportHeaderClass
        Catch excp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' In edit mode the selected occurrence's part file is opened only to read its summary
    ''' properties; otherwise these fields are empty.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERReportClass.ReportHeaderStructure)
        Dim MyApplication As SolidEdge.Framework.Interop.Application
        Dim SumInfo As SolidEdge.Framework.Interop.SummaryInfo
        Dim objAssmdoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim partdoc As SolidEdge.Part.Interop.PartDocument
        Dim partDocName As String

        Try
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            lReportHeader.DateCreated = Now
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = stdChoosen
            lReportHeader.Author = ""
            lReportHeader.FileName = ""
            lReportHeader.Title = ""
            lReportHeader.DocumentNumber = ""
            lReportHeader.RevisionNumber = ""
            lReportHeader.ProjectName = ""

            If EditFlag = True Then
                MyApplication = GetObject(, "SolidEdge.Application")
                objAssmdoc = MyApplication.ActiveDocument
                partDocName = CType(objAssmdoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                partdoc = MyApplication.Documents.Open(partDocName)
                SumInfo = partdoc.SummaryInfo
                lReportHeader.FileName = partDocName
                lReportHeader.Author = SumInfo.Author
                lReportHeader.Title = SumInfo.Title
                lReportHeader.DocumentNumber = SumInfo.DocumentNumber
                lReportHeader.RevisionNumber = SumInfo.RevisionNumber
                lReportHeader.ProjectName = SumInfo.ProjectName
                Me.Focus()
                partdoc.Close(False)
                partdoc = Nothing
                objAssmdoc.Activate()
            End If
        Catch excp As Exception

        Finally
            ' A part opened above and not yet closed is closed unsaved, and the assembly is
            ' active again.
            If partdoc IsNot Nothing Then
                partdoc.Close(False)
                objAssmdoc.Activate()
            End If
            SumInfo = Nothing
            MyApplication = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The input rows the guide shows (the rows of SELInputs and SELGeneralParameters whose flag
    ''' is 0), with the values in the document's units.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            doc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            Dim lSubSectionIndex As Integer = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = frmInput1.Text
            lSubSection(lSubSectionIndex).SubSectionType = SEERReportClass.SubSection.InputSection
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            Dim lLastRowIndex As Integer = lRowsStartIndex - 1
            Dim t As SEERReportClass.SubSection = lSubSection(lSubSectionIndex).SubSectionType
            Dim p As Integer = CompressionSpring.UOM.LengthPrecision
            AddInputRow(lRows, lLastRowIndex, t, WireDiaFlag, SELInputs_row1, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.WireDia, p))
            AddInputRow(lRows, lLastRowIndex, t, SpringIndexFlag, SELInputs_row2, regionalObj.FormatNumber(CompressionSpring.SpringIndex, ""))
            AddInputRow(lRows, lLastRowIndex, t, ActiveCoilFlag, SELInputs_row3, regionalObj.FormatNumber(CompressionSpring.ActiveCoils, ""))
            AddInputRow(lRows, lLastRowIndex, t, OutsideDiameterFlag, SELInputs_row4, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.OutsideDiameter, p))
            AddInputRow(lRows, lLastRowIndex, t, MeanDiameterFlag, SELInputs_row5, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MeanDiameter, p))
            AddInputRow(lRows, lLastRowIndex, t, InsideDiameterFlag, SELInputs_row6, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.InsideDiameter, p))
            AddInputRow(lRows, lLastRowIndex, t, UnloadedLengthFlag, SELInputs_row7, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.UnloadedLength, p))
            AddInputRow(lRows, lLastRowIndex, t, LengthAtAppliedLoadFlag, SELInputs_row8, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtAppliedLoad, p))
            AddInputRow(lRows, lLastRowIndex, t, LengthAtPreloadFlag, SELInputs_row9, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtPreload, p))
            AddInputRow(lRows, lLastRowIndex, t, RequiredCompressionFlag, SELInputs_row10, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.RequiredCompression, p))
            AddInputRow(lRows, lLastRowIndex, t, PreloadFlag, SELInputs_row11, doc.UnitsOfMeasure.FormatUnit(26, CompressionSpring.Preload))
            AddInputRow(lRows, lLastRowIndex, t, AppliedLoadFlag, SELInputs_row12, doc.UnitsOfMeasure.FormatUnit(26, CompressionSpring.AppliedLoad))
            AddInputRow(lRows, lLastRowIndex, t, MinInsideDiameterFlag, SELGeneralParameters_row1, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MinInsideDiameter, p))
            AddInputRow(lRows, lLastRowIndex, t, MaxOutsideDiameterFlag, SELGeneralParameters_row2, doc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MaxOutsideDiameter, p))
            lRowsLastIndex = lLastRowIndex
        Catch excp As Exception
            lRowsLastIndex = UBound(lRows) - 1
        End Try
    End Sub

    ''' <summary>A row of the input section, written only when the guide shows it (flag 0).</summary>
    Private Sub AddInputRow(ByRef lRows() As SEERReportClass.RowStructure, ByRef lLastRowIndex As Integer, ByVal sectionType As SEERReportClass.SubSection,
                            ByVal flag As AddRowAsPerGuide, ByVal text As String, ByVal value As String)
        If flag <> 0 Then Exit Sub
        lLastRowIndex = lLastRowIndex + 1
        lRows(lLastRowIndex).SubSectionType = sectionType
        lRows(lLastRowIndex).RowText = text
        lRows(lLastRowIndex).RowValue = value
        lRows(lLastRowIndex).RowUnit = ""
        ReDim Preserve lRows(UBound(lRows) + 1)
    End Sub

#End Region

End Class
End Namespace
