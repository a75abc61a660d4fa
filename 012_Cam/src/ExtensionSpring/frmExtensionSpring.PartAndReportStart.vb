' Builds an extension spring part in Solid Edge and gathers the data for its design report, both
' from results held on ExtensionSpring. CreatePart picks a template from the coil direction and
' hook type, then creates a new part or opens the selected occurrence's part in edit mode. It
' passes the document's full name to ModelABlock, which scales the spring results and drives the
' named model dimensions. On success it saves, closes and returns the path. StartReportWriting
' asks InitializeReportClass to fill the header and each section in a fixed order, then hands the
' trimmed arrays to CreateReport.
Option Strict Off
Option Explicit On
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Part
Imports SolidEdge.Part.Interop
Imports SEERCommon
Imports SEERExtensionSpring
Imports SEERModel
Imports PriteRa

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

    ' To store the component name for reports

#Region "Creating Part File"
    ''' <summary>
    ''' Returns the full path of the saved part, or an empty string when the save left no path. On
    ''' both save outcomes the form closes itself. A failed call is passed on to the caller.
    ''' </summary>
    Public Function CreatePart() As String
        Dim MyApplication As SolidEdge.Framework.Interop.Application
        Dim NewDocument As SolidEdge.Part.Interop.PartDocument
        Dim objAssmdoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim objsyncAssmdoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim objDoc As Object
        Dim objOccurrence As Object
        Dim objselectset As SolidEdge.Framework.Interop.SelectSet
        Dim partfilename1 As String
        Dim modelErr As Short
        Dim partSaveStatus As Boolean
        Dim prtFileFullName As String
        Dim ht As Short

        ' GetObject with no path attaches to an already running Solid Edge instance; if none is
        ' running the exception is passed on to the caller.
        MyApplication = GetObject(, "SolidEdge.Application")
        If MyApplication.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
            objDoc = objAssmdoc
        ElseIf MyApplication.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
            objDoc = objsyncAssmdoc
        End If

        Dim ApplicationPath As String
        Dim objRegistry As SEERCommon.SEERRegistryClass
        Dim lParFileCode As Short
        Dim lCoilDirectionCode As Short

        ' The registry path is only a fallback: it is replaced below whenever the coil direction
        ' and hook type match one of the listed cases.
        objRegistry = New SEERRegistryClass("DTSEERV19")
        ApplicationPath = objRegistry.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.ApplicationPath)
        objRegistry = Nothing
        ' The hook type comes from the computed result only when the hook size is an output or
        ' design method 1 or 3 is used. If none of the criteria match, ht stays 0 and is handled
        ' like hook type 0 or 1.
        If (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting) Or _
           (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis) Then
            If ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.HookSize Then
                ht = ExtensionSpring.HookTypeResult
            Else
                ht = ExtensionSpring.HookType
            End If
        ElseIf (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.DesignProduct) Then
            If (ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method1) Or _
            (ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3) Then
                ht = ExtensionSpring.HookTypeResult
            Else
                ht = ExtensionSpring.HookType
            End If
        End If
        ' Each coil direction and hook type pair picks the two codes passed to GetParFileName, in
        ' the order written. For example, right coil with ht = 2 calls GetParFileName(1, 4), and
        ' left coil with ht = 4 calls GetParFileName(2, 2).
        If (ExtensionSpring.CoilDirection = SEERExtensionSpring.SpringCoilDirection.CoilDirectionRight) Then
            If (ht = 0) Or (ht = 1) Then
                lParFileCode = 1
                lCoilDirectionCode = 1
                ApplicationPath = GetParFileName(lParFileCode, lCoilDirectionCode)
            ElseIf (ht = 2) Then
                lCoilDirectionCode = 1
                lParFileCode = 4
                ApplicationPath = GetParFileName(lCoilDirectionCode, lParFileCode)
            ElseIf (ht = 3) Then
                lParFileCode = 1
                lCoilDirectionCode = 5
                ApplicationPath = GetParFileName(lParFileCode, lCoilDirectionCode)
            ElseIf (ht = 4) Then
                lCoilDirectionCode = 1
                lParFileCode = 2
                ApplicationPath = GetParFileName(lCoilDirectionCode, lParFileCode)
            ElseIf (ht = 5) Then
                lParFileCode = 1
                lCoilDirectionCode = 3
                ApplicationPath = GetParFileName(lParFileCode, lCoilDirectionCode)
            End If
        ElseIf ExtensionSpring.CoilDirection = SEERExtensionSpring.SpringCoilDirection.CoilDirectionLeft Then
            If (ht = 0) Or (ht = 1) Then
                lCoilDirectionCode = 2
                lParFileCode = 1
                ApplicationPath = GetParFileName(lCoilDirectionCode, lParFileCode)
            ElseIf (ht = 2) Then
                lParFileCode = 2
                lCoilDirectionCode = 4
                ApplicationPath = GetParFileName(lParFileCode, lCoilDirectionCode)
            ElseIf (ht = 3) Then
                lCoilDirectionCode = 2
                lParFileCode = 5
                ApplicationPath = GetParFileName(lCoilDirectionCode, lParFileCode)
            ElseIf (ht = 4) Then
                lParFileCode = 2
                lCoilDirectionCode = 2
                ApplicationPath = GetParFileName(lParFileCode, lCoilDirectionCode)
            ElseIf (ht = 5) Then
                lCoilDirectionCode = 2
                lParFileCode = 3
                ApplicationPath = GetParFileName(lCoilDirectionCode, lParFileCode)
            End If
        End If
        ' A new part is based on the chosen template. In edit mode the template path is not used
        ' and the existing part file is reopened instead.
        If (EditFlag = False) Then
            NewDocument = MyApplication.Documents.Add("solidedge.partdocument", ApplicationPath)
        Else
            objDoc = MyApplication.ActiveDocument
            objselectset = objDoc.SelectSet
            ' Item(1) is the first selected item in the active document, so edit mode needs the
            ' occurrence to be selected before this runs.
            objOccurrence = objselectset.Item(1)
            partfilename1 = objOccurrence.OccurrenceFileName
            NewDocument = MyApplication.Documents.Open(partfilename1)
        End If
        ' ModelABlock returns 0 when the model builds and the error number otherwise.
        modelErr = ModelABlock(NewDocument.FullName)
        ' Any nonzero Short counts as True here. Codes other than 1 and 2 close the document
        ' without a message, and the function then returns without setting a value.
        If modelErr Then
            Select Case modelErr
                Case 1
                    MsgBox(PartFileErr1, MsgBoxStyle.Information, Me.Text)
                Case 2
                    MsgBox(PartFileErr2, MsgBoxStyle.Information, Me.Text)
            End Select
            Call NewDocument.Close(False)
        Else
            Call Let_SEProperties()
            Dim objSEERIOProperties As SEERIOProperties
            objSEERIOProperties = New SEERIOProperties
            objSEERIOProperties.Save_LastCommand(Concat_Data, 8)
            MyApplication.DisplayAlerts = True
            NewDocument.Save()
            System.Windows.Forms.Application.DoEvents()
            ' After Save, an empty Path means no file was written, so it is treated as a failed
            ' save.
            If NewDocument.Path = "" Then
                partSaveStatus = False
            Else
                System.Windows.Forms.Application.DoEvents()
                ' The full name is read before the close, because the reference is released right
                ' after it.
                prtFileFullName = NewDocument.FullName
                NewDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                NewDocument = Nothing
                partSaveStatus = True
            End If
            ' On a failed save the function returns an empty string, closes the unsaved document
            ' and closes the form itself.
            If (partSaveStatus = False) Then
                CreatePart = ""
                NewDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                objOccurrence = Nothing
                objDoc = Nothing
                objAssmdoc = Nothing
                objsyncAssmdoc = Nothing
                objselectset = Nothing
                NewDocument = Nothing
                MyApplication = Nothing
                Me.Close()
            End If
            If (partSaveStatus = True) Then
                CreatePart = prtFileFullName
                System.Windows.Forms.Application.DoEvents()
                ' The Try discards any exception from this close.
                Try
                    NewDocument.Close(False)
                Catch
                End Try
                ' In edit mode the document captured as the active one earlier is updated, so that
                ' it reflects the part just rewritten.
                If (EditFlag = True) Then
                    objDoc.UpdateDocument()
                End If
                objOccurrence = Nothing
                objDoc = Nothing
                objAssmdoc = Nothing
                objsyncAssmdoc = Nothing
                objselectset = Nothing
                NewDocument = Nothing
                MyApplication = Nothing
                ' The caller places the part and closes the dialog (btnCreate_Click).
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns 0 when the model is created, or Err.Number when any step throws. It reads the spring
    ''' results, chooses the length for the current model view, scales the values, and passes up to
    ''' six named dimensions to RSE_CreateModel together with the part file.
    ''' </summary>
    Function ModelABlock(ByRef parFileName As String) As Short
        Dim Obj As New clsSpringsModel
        Dim Array(6) As clsSpringsModel.dim_array
        Dim D1_dt As Double
        Dim D0_dt, pheg As Double
        Dim Lo_dt As Double
        Dim Lf_dt, Lf_se As Double
        Dim ht_dt As Double
        Dim Lc_dt As Double
        Dim ph_dt As Double
        Dim wd_dt As Double

        Try
            'get the dimensions
            D1_dt = ExtensionSpring.MeanDiameterResult
            ' D0_dt holds the total coil count. It is used only to derive the dimension n.
            D0_dt = ExtensionSpring.TotalCoilsResult
            Lf_dt = ExtensionSpring.LengthAtPreloadResult
            Lo_dt = ExtensionSpring.LengthAtAppliedLoadResult
            Lc_dt = ExtensionSpring.LengthOfCoiledPart
            ht_dt = ExtensionSpring.HookHeightResult
            ph_dt = ExtensionSpring.PreloadedDeflection
            wd_dt = ExtensionSpring.WorkingDeflectionResult

            ' Design product mode uses the computed wire diameter, while the other criteria use
            ' the entered one.
            If (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.DesignProduct) Then
                pheg = ExtensionSpring.WireDiaResult
            Else
                pheg = ExtensionSpring.WireDia
            End If
            ' modelView 1 takes the length at preload and modelView 2 the length at applied load.
            ' Whether the input or the computed value is used depends on the assembly-dimension
            ' choice and the deflection-constraint box. Any other modelView leaves Lf_se at 0.
            If (modelView = 1) Then
                If (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.DesignProduct) Then
                    If (chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
                        If (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LenthFree) Then
                            Lf_se = ExtensionSpring.LengthAtPreloadResult
                        ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LengthPreload) Then
                            Lf_se = ExtensionSpring.LengthAtPreload
                        ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.Stroke) Then
                            Lf_se = ExtensionSpring.LengthAtPreload
                        End If
                    Else
                        Lf_se = ExtensionSpring.LengthAtPreloadResult
                    End If
                ElseIf ((ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting) Or _
                        (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis)) Then
                    Lf_se = ExtensionSpring.LengthAtPreloadResult
                End If
            ElseIf (modelView = 2) Then
                If (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.DesignProduct) Then
                    If (chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
                        If (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LenthFree) Then
                            Lf_se = ExtensionSpring.LengthAtAppliedLoad
                        ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LengthPreload) Then
                            Lf_se = ExtensionSpring.LengthAtAppliedLoadResult
                        ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.Stroke) Then
                            Lf_se = ExtensionSpring.LengthAtAppliedLoad
                        End If
                    Else
                        Lf_se = ExtensionSpring.LengthAtAppliedLoadResult
                    End If

                ElseIf ((ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting) Or _
                        (ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis)) Then
                    Lf_se = ExtensionSpring.LengthAtAppliedLoadResult
                End If
            End If
            ' Every length is multiplied by 1000 before it reaches the model. D0_dt is left
            ' unscaled because it is a count.
            D1_dt = D1_dt * 1000
            Lf_dt = Lf_dt * 1000
            Lf_se = Lf_se * 1000
            pheg = pheg * 1000
            ht_dt = ht_dt * 1000
            Lc_dt = Lc_dt * 1000
            ph_dt = ph_dt * 1000
            wd_dt = wd_dt * 1000
            ' Slot 0 of the seven-element array is never filled, so only slots 1 to 6 carry named
            ' dimensions.
            Array(1).dim_name = "d"
            Array(1).dim_value = pheg
            Array(2).dim_name = "D1"
            ' D1 is the scaled mean diameter plus the wire diameter; for example, 0.020 and 0.002
            ' give 20 + 2 = 22.
            Array(2).dim_value = D1_dt + pheg
            ' CoL is set only when G_cboHT_Index is 4, and slot 3 keeps its default otherwise. For
            ' example, with modelView 1, Lc 30, ph 5 and wire 2 after scaling, CoL = 30 + 5 - 1 =
            ' 34.
            If (G_cboHT_Index = 4) Then
                If (modelView = 1) Then
                    Array(3).dim_name = "CoL"
                    Array(3).dim_value = Lc_dt + ph_dt - pheg / 2
                ElseIf (modelView = 2) Then
                    Array(3).dim_name = "CoL"
                    Array(3).dim_value = Lc_dt + (ph_dt + wd_dt) - pheg / 2
                End If
            End If
            Array(4).dim_name = "L1"
            Array(4).dim_value = Lf_se
            Array(5).dim_name = "o"
            Array(5).dim_value = ht_dt
            Array(6).dim_name = "n"
            ' n is one less than the total coil count; for example, 12.5 coils gives 11.5.
            Array(6).dim_value = D0_dt - 1
            Obj.RSE_CreateModel(parFileName, Array)
        Catch excp As Exception
            ' Err.Number holds the error of the caught exception, and that number becomes the
            ' result passed back to CreatePart.
            ModelABlock = Err.Number
        Finally
            Array(6) = Nothing
            Obj = Nothing
        End Try

    End Function

#End Region
#Region "Report Generation"

    ''' <summary>
    ''' An exception from building or writing the report is shown. The failure reasons are reset
    ''' to a single element only after CreateReport succeeds.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim SEERReportObj As SEERReportClass

        SEERReportObj = New SEERReportClass("DTSEERV19")
        Dim lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure
        Dim lSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim lRows(0) As SEERCommon.SEERReportClass.RowStructure

        Try
            ' The header and rows are built first, so CreateReport is reached only when
            ' InitializeReportClass does not throw.
            InitializeReportClass(lReportHeader, lSubSection, lRows)
            SEERReportObj.CreateReport(lReportHeader, lSubSection, lRows)
            ReDim FailReasonStringsForReport(0)

        Catch excp As Exception
            MsgBox(excp.Message, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' Collects the report header and all sections into local arrays, then copies them into the
    ''' ByRef outputs. Any exception is rethrown, so StartReportWriting shows it and no report is
    ''' written.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
        ' i starts at -1, so the first section builder is passed 0 as its start. Each later
        ' builder receives i + 1 and i as they stand after the previous call.
        Dim i As Integer = -1
        Dim SubSectionsStructure(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim Rowstructure(0) As SEERCommon.SEERReportClass.RowStructure
        Dim lReportHeaderClass As SEERReportClass.ReportHeaderStructure

        Try
            InitializeReportFor_Header(lReportHeaderClass)

            InitializeReportFor_Inputs(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_MaterialDT(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_MaterialSE(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_Guide(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_Results(SubSectionsStructure, Rowstructure, i + 1, i)
            InitializeReportFor_FailureReasons(SubSectionsStructure, Rowstructure, i + 1, i)
            ' The outputs get one element fewer than the working arrays, so the last slot is
            ' dropped. For example, a working array with UBound 5 (six slots) yields five slots, 0
            ' to 4, holding the first five entries. A UBound of 0 yields an empty array.
            ReDim lSubSection(UBound(SubSectionsStructure) - 1)
            ReDim lRows(UBound(Rowstructure) - 1)

            Array.Copy(SubSectionsStructure, lSubSection, UBound(SubSectionsStructure))
            Array.Copy(Rowstructure, lRows, UBound(Rowstructure))
            lReportHeader = lReportHeaderClass

        Catch excp As Exception
            ' Rethrowing keeps the original exception, so the message shown by StartReportWriting
            ' is the one raised by the failing section builder.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills the header from the form and the environment. In edit mode it also reads the summary
    ''' information of the selected occurrence's part file.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
        Dim MyApplication As SolidEdge.Framework.Interop.Application
        Dim SumInfo As SolidEdge.Framework.Interop.SummaryInfo
        Dim objAssmdoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim partdoc As SolidEdge.Part.Interop.PartDocument
        Dim partDocName As String

        ' Any exception is swallowed, so the header keeps whatever fields were set before the
        ' failure and the report is still produced.
        Try
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            lReportHeader.DateCreated = Now
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = Me.ComponentName
            lReportHeader.Standard = stdChoosen

            ' Edit mode opens the part of the first selected occurrence, only to read its summary
            ' information.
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
                ' The part is closed without saving and the assembly is activated again, so the
                ' assembly is the active document once the header is read.
                partdoc.Close(False)
                objAssmdoc.Activate()
            Else
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""
            End If

        Catch excp As Exception

        Finally
            SumInfo = Nothing
            MyApplication = Nothing
        End Try

    End Sub

#End Region

End Class
End Namespace
