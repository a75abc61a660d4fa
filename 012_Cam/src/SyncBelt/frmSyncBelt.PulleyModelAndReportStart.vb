' Builds, or rebuilds during an edit, the model of one belt pulley in Solid Edge, and gathers the
' data for the design report. When editing, ModelABlock first deletes the pulley's old groove
' pattern, groove cutout and simplified-model features, matching them by the system names stored
' from its previous build. It then passes the pulley's sizes to the model class and stores the new
' feature names for the next edit. During an edit it also moves EditPulleyNumber on, so repeated
' calls step through the pulleys in turn. StartReportWriting fills the report header and row
' tables through InitializeReportClass and its helpers, then creates the report from a template.
Imports SolidEdge.Constants
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly.Interop

Namespace SyncBelt
Partial Friend Class frmSyncBelt
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns 0 when the model call succeeds. Returns 1 when the model call reports failure,
	''' returns any other code, or anything throws. DroppingPulleyNum picks the pulley (1 to 3) only
	''' on a first build; in edit mode EditPulleyNumber picks it instead.
	''' </summary>
	Function ModelABlock(ByVal DroppingPulleyNum As Short) As Short
		Dim PuNoT, PuDiaT, PuOdmT, Hole As Double
        Dim ModelRet As Short, PulleyNum, GrooveDepth, GrooveBottomWidth, GrooveAngle, GrooveWidth As Double
        ' Read after the model call for the feature names that are stored per pulley further down.
        Dim SystemName As SEERModel.clsSyncBeltsModel.SystemNames
        Try
            ModelABlock = 0
            Dim swApp As SolidEdge.Framework.Interop.Application
            Dim Part As SolidEdge.Part.Interop.PartDocument
            Dim partModel As SolidEdge.Part.Interop.Model = Nothing
            Dim models As SolidEdge.Part.Interop.Models
            Dim ExtrudedCutoutObj As SolidEdge.Part.Interop.ExtrudedCutout
            Dim gROOVEPATTERNObject As SolidEdge.Part.Interop.Pattern
            Dim objextrudedProtrusions As SolidEdge.Part.Interop.ExtrudedProtrusion
            Dim objextrudedCutouts As SolidEdge.Part.Interop.ExtrudedCutout
            Dim SimplifiedModels As SolidEdge.Part.Interop.SimplifiedModels
            Dim SimplifiedModel As SolidEdge.Part.Interop.SimplifiedModel
            ' Only indexes 1 to 4 are filled below; element 0 is left at its default.
            Dim DimElement(4) As SEERModel.clsSyncBeltsModel.dim_array

            Dim SEERModel As SEERModel.clsSyncBeltsModel
            Dim FeatureCount As Short
            SEERModel = New SEERModel.clsSyncBeltsModel
            ' In edit mode the old features of the pulley being edited are removed before the new
            ' ones are built. Each deletion matches on the SystemName stored from the last
            ' successful build of that pulley.
            If EditFlag = True Then
                ' Lets the form process pending window messages between the long Solid Edge calls.
                System.Windows.Forms.Application.DoEvents()
                ' Attaches to the running Solid Edge instance; if none is running GetObject raises
                ' an error, which the Catch turns into a return of 1. The active document is used
                ' as a part document here.
                swApp = GetObject(, "SolidEdge.Application")
                Part = swApp.ActiveDocument
                models = Part.Models
                Dim modelcount As Short
                ' The loop leaves partModel set to the last model in the collection. With no
                ' models it stays Nothing, the next line throws, and the function returns 1.
                For modelcount = 1 To models.Count
                    partModel = models.Item(modelcount)
                Next modelcount
                Dim i, j, k, L, M As Integer
                Dim ExtCutCount As Integer
                i = 1
                Dim PatternCount As Integer = partModel.Patterns.Count
                System.Windows.Forms.Application.DoEvents()
                ' Only the first pattern whose name matches the stored one for EditPulleyNumber is
                ' deleted, and the loop then stops at once. An EditPulleyNumber outside 1 to 3
                ' deletes nothing.
                For i = 1 To PatternCount
                    gROOVEPATTERNObject = partModel.Patterns.Item((i))
                    If EditPulleyNumber = 1 Then
                        If gROOVEPATTERNObject.SystemName = EditGroovePatternName1 Then
                            gROOVEPATTERNObject.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 2 Then
                        If gROOVEPATTERNObject.SystemName = EditGroovePatternName2 Then
                            gROOVEPATTERNObject.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 3 Then
                        If gROOVEPATTERNObject.SystemName = EditGroovePatternName3 Then
                            gROOVEPATTERNObject.Delete()
                            Exit For
                        End If
                    End If
                Next i
                i = 1
                Dim PartCutoutCount As Integer = partModel.ExtrudedCutouts.Count
                i = 1
                ' Same rule for the groove cutout: the first name match for the current pulley is
                ' deleted, then the loop ends.
                For i = 1 To PartCutoutCount
                    ExtrudedCutoutObj = partModel.ExtrudedCutouts.Item((i))
                    If EditPulleyNumber = 1 Then
                        If ExtrudedCutoutObj.SystemName = EditGrooveFeatureName1 Then
                            ExtrudedCutoutObj.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 2 Then
                        If ExtrudedCutoutObj.SystemName = EditGrooveFeatureName2 Then
                            ExtrudedCutoutObj.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 3 Then
                        If ExtrudedCutoutObj.SystemName = EditGrooveFeatureName3 Then
                            ExtrudedCutoutObj.Delete()
                            Exit For
                        End If
                    End If
                Next i
                System.Windows.Forms.Application.DoEvents()

                SimplifiedModels = Part.SimplifiedModels
                Dim simplifiedmodelCount As Integer
                ' Every simplified model is searched, and in each one at most one protrusion and
                ' one cutout with the stored names are deleted.
                For simplifiedmodelCount = 1 To SimplifiedModels.Count
                    SimplifiedModel = SimplifiedModels.Item(simplifiedmodelCount)
                    FeatureCount = SimplifiedModel.Features.Count

                    ExtCutCount = SimplifiedModel.ExtrudedProtrusions.Count
                    If ExtCutCount <> 0 Then
                        Dim TotalExtCutCount As Integer = ExtCutCount
                        For L = 1 To TotalExtCutCount
                            objextrudedProtrusions = SimplifiedModel.ExtrudedProtrusions.Item(L)
                            If EditPulleyNumber = 1 Then
                                If objextrudedProtrusions.SystemName = EditSimplyExtProtName1 Then
                                    objextrudedProtrusions.Delete()
                                    Exit For
                                End If
                            ElseIf EditPulleyNumber = 2 Then
                                If objextrudedProtrusions.SystemName = EditSimplyExtProtName2 Then
                                    objextrudedProtrusions.Delete()
                                    Exit For
                                End If
                            ElseIf EditPulleyNumber = 3 Then
                                If objextrudedProtrusions.SystemName = EditSimplyExtProtName3 Then
                                    objextrudedProtrusions.Delete()
                                    Exit For
                                End If
                            End If
                        Next L
                    End If

                    ExtCutCount = SimplifiedModel.ExtrudedCutouts.Count
                    System.Windows.Forms.Application.DoEvents()
                    If ExtCutCount <> 0 Then
                        Dim TotalExtCutCount = ExtCutCount
                        For L = 1 To TotalExtCutCount
                            objextrudedCutouts = SimplifiedModel.ExtrudedCutouts.Item(L)
                            If EditPulleyNumber = 1 Then
                                If objextrudedCutouts.SystemName = EditSimplyCutoutName1 Then
                                    objextrudedCutouts.Delete()
                                    Exit For
                                End If
                            ElseIf EditPulleyNumber = 2 Then
                                If objextrudedCutouts.SystemName = EditSimplyCutoutName2 Then
                                    objextrudedCutouts.Delete()
                                    Exit For
                                End If
                            ElseIf EditPulleyNumber = 3 Then
                                If objextrudedCutouts.SystemName = EditSimplyCutoutName3 Then
                                    objextrudedCutouts.Delete()
                                    Exit For
                                End If
                            End If
                        Next L
                    End If
                Next simplifiedmodelCount
            End If

            ' 57.29577951308232 is 180/π, so the groove angle goes from radians to degrees; for
            ' example 0.5236 rad gives about 30.
            GrooveAngle = SyncBelt.GrooveAngleResult * 57.29577951308232
            ' Depth and bottom width are passed unscaled, while the width and the diameters below
            ' are multiplied by MeterToMilli.
            GrooveDepth = SyncBelt.GrooveDepthResult
            GrooveBottomWidth = SyncBelt.GrooveBottomWidthResult
            GrooveWidth = SyncBelt.NominalPulleyWidthResult * MeterToMilli

            ' A first build uses DroppingPulleyNum and an edit uses EditPulleyNumber; the value 1,
            ' 2 or 3 selects SyncBelt(0), (1) or (2). Any other value leaves teeth, diameters and
            ' hole at 0, and those zeros go to the model call.
            If EditFlag = False Then
                If DroppingPulleyNum = 1 Then
                    PulleyNum = SyncBelt(0).NumberOfTeethResult
                    PuDiaT = SyncBelt(0).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(0).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(0).MountingHoleDia * MeterToMilli
                ElseIf DroppingPulleyNum = 2 Then
                    PulleyNum = SyncBelt(1).NumberOfTeethResult
                    PuDiaT = SyncBelt(1).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(1).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(1).MountingHoleDia * MeterToMilli
                ElseIf DroppingPulleyNum = 3 Then
                    PulleyNum = SyncBelt(2).NumberOfTeethResult
                    PuDiaT = SyncBelt(2).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(2).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(2).MountingHoleDia * MeterToMilli
                End If
            ElseIf EditFlag = True Then
                If EditPulleyNumber = 1 Then
                    PulleyNum = SyncBelt(0).NumberOfTeethResult
                    PuDiaT = SyncBelt(0).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(0).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(0).MountingHoleDia * MeterToMilli
                ElseIf EditPulleyNumber = 2 Then
                    PulleyNum = SyncBelt(1).NumberOfTeethResult
                    PuDiaT = SyncBelt(1).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(1).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(1).MountingHoleDia * MeterToMilli
                ElseIf EditPulleyNumber = 3 Then
                    PulleyNum = SyncBelt(2).NumberOfTeethResult
                    PuDiaT = SyncBelt(2).PitchDiameterResult * MeterToMilli
                    PuOdmT = (SyncBelt(2).OutsideDiameterResult * MeterToMilli)
                    Hole = SyncBelt(2).MountingHoleDia * MeterToMilli
                End If
            End If

            ' The four named dimensions go to the model class along with the separate arguments,
            ' so pitch diameter and outside diameter are passed both ways.
            DimElement(1).dim_name = "OD"
            DimElement(1).dim_value = PuOdmT
            DimElement(2).dim_name = "HD"
            DimElement(2).dim_value = Hole
            DimElement(3).dim_name = "PW"
            DimElement(3).dim_value = GrooveWidth
            DimElement(4).dim_name = "PD"
            DimElement(4).dim_value = PuDiaT

            ModelRet = SEERModel.RSE_SyncBeltsModel(DimElement, PulleyNum, PuDiaT, PuOdmT, GrooveDepth, GrooveBottomWidth, GrooveAngle, GrooveWidth, SystemName)
            ' 1 is treated as model failure and 0 as success; any other code falls to the final
            ' Else and also returns 1.
            If ModelRet = 1 Then
                ModelABlock = 1
                Exit Function
            ElseIf ModelRet = 0 Then
                ' The names stored here are what the edit branch above searches for. A pulley can
                ' only have its old features removed after one successful build has recorded them.
                If EditFlag = False Then
                    If DroppingPulleyNum = 1 Then
                        EditGrooveFeatureName1 = SystemName.ToothFeatureName
                        EditGroovePatternName1 = SystemName.ToothPatternName
                        EditSimplyCutoutName1 = SystemName.SimplyCutFeatureName
                        EditSimplyExtProtName1 = SystemName.SimplyProtFeatureName
                    ElseIf DroppingPulleyNum = 2 Then
                        EditGrooveFeatureName2 = SystemName.ToothFeatureName
                        EditGroovePatternName2 = SystemName.ToothPatternName
                        EditSimplyCutoutName2 = SystemName.SimplyCutFeatureName
                        EditSimplyExtProtName2 = SystemName.SimplyProtFeatureName
                    ElseIf DroppingPulleyNum = 3 Then
                        EditGrooveFeatureName3 = SystemName.ToothFeatureName
                        EditGroovePatternName3 = SystemName.ToothPatternName
                        EditSimplyCutoutName3 = SystemName.SimplyCutFeatureName
                        EditSimplyExtProtName3 = SystemName.SimplyProtFeatureName
                    End If
                ElseIf EditFlag = True Then
                    If EditFlag = True Then
                        If EditPulleyNumber = 1 Then
                            EditGrooveFeatureName1 = SystemName.ToothFeatureName
                            EditGroovePatternName1 = SystemName.ToothPatternName
                            EditSimplyCutoutName1 = SystemName.SimplyCutFeatureName
                            EditSimplyExtProtName1 = SystemName.SimplyProtFeatureName
                        ElseIf EditPulleyNumber = 2 Then
                            EditGrooveFeatureName2 = SystemName.ToothFeatureName
                            EditGroovePatternName2 = SystemName.ToothPatternName
                            EditSimplyCutoutName2 = SystemName.SimplyCutFeatureName
                            EditSimplyExtProtName2 = SystemName.SimplyProtFeatureName
                        ElseIf EditPulleyNumber = 3 Then
                            EditGrooveFeatureName3 = SystemName.ToothFeatureName
                            EditGroovePatternName3 = SystemName.ToothPatternName
                            EditSimplyCutoutName3 = SystemName.SimplyCutFeatureName
                            EditSimplyExtProtName3 = SystemName.SimplyProtFeatureName
                        End If
                    End If
                    ' After an edit the pulley number advances: 1 goes to 2, and 3 goes back to 1.
                    ' From 2 it goes to 3 when NumberOfPullys is 3, or back to 1 when it is 2;
                    ' with any other count it stays 2. Every exit here returns the 0 set at the
                    ' start.
                    If EditPulleyNumber = 1 Then
                        EditPulleyNumber = 2
                        Exit Function
                    ElseIf EditPulleyNumber = 2 Then
                        If SyncBelt.NumberOfPullys = 2 Then
                            EditPulleyNumber = 1
                            Exit Function
                        ElseIf SyncBelt.NumberOfPullys = 3 Then
                            EditPulleyNumber = 3
                            Exit Function
                        End If
                    ElseIf EditPulleyNumber = 3 Then
                        EditPulleyNumber = 1
                        Exit Function
                    End If
                    Exit Function
                End If
            Else
                ModelABlock = 1
                Exit Function
            End If
        Catch exp As Exception
            ' Any exception, including a failed attach or deletion, yields 1; the exception itself
            ' is not reported.
            ModelABlock = 1
        End Try
    End Function

    ''' <summary>
    ''' Builds the report data and hands it to the report class. A failed report shows the
    ''' exception message to the user.
    ''' </summary>
    Private Sub StartReportWriting()
        ' Name of the report template given to the report class constructor.
        Dim REportTemplateName As String = "DTSEERV19"
        Dim SEERReport As SEERCommon.SEERReportClass

        ' Single-element placeholders; InitializeReportClass replaces them through ByRef with the
        ' trimmed arrays.
        Dim SubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim Rows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure


        SEERReport = New SEERCommon.SEERReportClass(REportTemplateName)
        Try
            InitializeReportClass(ReportHeader, SubSection, Rows)
            SEERReport.CreateReport(ReportHeader, SubSection, Rows)
            ' Failure reasons are cleared only after CreateReport returns; if anything throws they
            ' are kept and only the message is shown.
            ReDim FailReasonStringsForReport(0)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Builds the header and the subsection and row tables into working arrays, then hands trimmed
    ''' copies back through the ByRef parameters. Any exception is rethrown to the caller unchanged.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
        ' Starts at -1 so the first section is given row index 0 as lRowCount + 1. Each helper
        ' also receives lRowCount itself, so the running count is passed on from section to
        ' section.
        Dim lRowCount As Integer = -1
        Dim lCurSubSection() As SEERCommon.SEERReportClass.SubSectionStructure
        Dim lCurRow() As SEERCommon.SEERReportClass.RowStructure
        Dim lCurReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

        ReDim lCurSubSection(0)
        ReDim lCurRow(0)

        Try

            'Initialize the Report Header
            InitializeReportFor_Header(lCurReportHeader)

            '1.Initialize Inputs to Report. 
            InitializeReportFor_Inputs(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            '2.Initialize Material Properties  to Report
            InitializeReportFor_MaterialDT(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            '2.Initialize Material Properties  to Report
            InitializeReportFor_MaterialSE(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            '3.Initialize Guidelines for Rad Stress to Report
            InitializeReportFor_Guide(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            'Initialize Results to Report
            InitializeReportFor_Results(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            'Initialize Failure Reasons to Report
            InitializeReportFor_FailureReasons(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            ' The results are one element shorter than the working arrays, so the last slot is
            ' dropped. For example, if lCurRow ends with UBound 7 (8 elements), lRows gets bounds
            ' 0 to 6 and the Copy takes the first 7. If nothing was added, UBound is 0, the result
            ' is a zero-length array and nothing is copied.
            ReDim lSubSection(UBound(lCurSubSection) - 1)
            ReDim lRows(UBound(lCurRow) - 1)

            System.Array.Copy(lCurSubSection, lSubSection, UBound(lCurSubSection))
            System.Array.Copy(lCurRow, lRows, UBound(lCurRow))

            lReportHeader = lCurReportHeader

        Catch ex As System.Exception
            ' Rethrows so StartReportWriting shows the message and skips CreateReport.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Fills the fixed fields from the form and the environment. In edit mode it also fills the
    ''' file fields from the selected component's summary information; otherwise those fields are
    ''' set to empty strings. Errors are swallowed, so the header may be only partly filled and the
    ''' report is still built.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)

        Dim lApp As SolidEdge.Framework.Interop.Application
        Dim lAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim lSummaryInfo As SolidEdge.Framework.Interop.SummaryInfo
        Dim lPartDoc As SolidEdge.Part.Interop.PartDocument
        Dim lComponentPath As String
        Try
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            ' Current local date and time, as a string in the machine's format.
            lReportHeader.DateCreated = CStr(Now)
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = StdChoosen

            If EditFlag = True Then
                lApp = GetObject(, "SolidEdge.Application")
                ' Here the active document is taken as an assembly, and the first item in its
                ' selection set must be an occurrence; if not, the cast throws and the file fields
                ' stay unset.
                lAsmDoc = lApp.ActiveDocument

                lComponentPath = (CType(lAsmDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName)

                ' The part is opened only to read its SummaryInfo. It is closed again without
                ' saving, also when reading fails.
                lPartDoc = lApp.Documents.Open(lComponentPath)
                Try
                    lSummaryInfo = lPartDoc.SummaryInfo

                    lReportHeader.FileName = lComponentPath
                    lReportHeader.Author = lSummaryInfo.Author
                    lReportHeader.Title = lSummaryInfo.Title
                    lReportHeader.DocumentNumber = lSummaryInfo.DocumentNumber
                    lReportHeader.RevisionNumber = lSummaryInfo.RevisionNumber
                    lReportHeader.ProjectName = lSummaryInfo.ProjectName

                    ' Returns focus to the form after the part document was opened.
                    Focus()
                Finally
                    lPartDoc.Close(False)
                End Try
                ' Makes the assembly the active document again once the part is closed.
                lAsmDoc.Activate()

            Else
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""
            End If

        Catch ex As System.Exception

        Finally
            ' Drops the COM references whether or not reading succeeded.
            lSummaryInfo = Nothing
            lApp = Nothing
        End Try

    End Sub

End Class
End Namespace
