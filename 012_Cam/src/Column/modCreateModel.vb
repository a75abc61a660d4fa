' Builds a column part in a running Solid Edge session from the section data held by a frmColumns
' instance. CreatePart picks a template part file by section type and hole option. It then either
' starts a new part from that template or, when EditFlag is set, opens the part behind the first
' selected occurrence, and passes the document's full name to ModelABlock. ModelABlock packs the
' named dimensions of the chosen section into an array and hands them to
' clsBeamColumnModel.RSE_CreateModel. On success CreatePart sets properties, saves and closes the
' part, refreshes the assembly when editing, and returns the saved path.
Namespace Column
Module modCreateModel
    ''' <summary>
    ''' Module-level form instance created when the module is first used; both functions read the
    ''' section type, hole option and every dimension through frm.Columns.Sections, so they see
    ''' whatever values this instance holds.
    ''' </summary>
    Private frm As New frmColumns
#Region "Creating a In Solid Edge"
    ''' <summary>
    ''' Returns the full path of the saved part, or "" when the saved document reports an empty
    ''' Path; when ModelABlock fails the result is never assigned, so the caller receives Nothing.
    ''' </summary>
    Friend Function CreatePart() As String
        ' A failing COM call is passed on to the caller, which shows it when alerts are on.
        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mPartModDoc As SolidEdge.Part.Interop.PartDocument
        Dim mModifyMode As Boolean
        Dim mSelectSet As SolidEdge.Framework.Interop.SelectSet
        Dim mPathName As String
        Dim mAssDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim mSyncAssDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim macDoc As Object = Nothing
        Dim RetName As String
        ' GetObject with an empty path attaches to an already running Solid Edge instance rather
        ' than starting a new one.
        mApp = GetObject(, "SolidEdge.Application")
        If mApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            macDoc = mAssDoc
        ElseIf mApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            macDoc = mSyncAssDoc
        End If
        ' Only an ordinary or synchronous assembly puts the active document into macDoc here; for
        ' any other active document type macDoc stays Nothing at this point.
        If mApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or mApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            macDoc = mApp.ActiveDocument
        End If
        Dim iStrPartFileName As String
        ' Template choice, for example: Circular with Hole = True gives
        ' SEER_CircularSection_WithHole.par, while Hexagonal, Triangular, Trapezoidal and the
        ' three beam shapes each have one template whatever Hole says.
        Select Case frm.Columns.Sections.SectionType
            Case ColumnSections.eSectionTpe.Circular
                If frm.Columns.Sections.Hole = True Then
                    iStrPartFileName = "SEER_CircularSection_WithHole.par"
                Else
                    iStrPartFileName = "SEER_CircularSection_WOHole.par"
                End If
            Case ColumnSections.eSectionTpe.Hexagonal
                iStrPartFileName = "SEER_HexagonalSection.par"
            ' Rectangular and Square share the same pair of templates; ModelABlock makes the
            ' difference by giving the square equal width and height.
            Case ColumnSections.eSectionTpe.Rectangular, ColumnSections.eSectionTpe.Square
                If frm.Columns.Sections.Hole = True Then
                    iStrPartFileName = "SEER_SquaRectSection_Withhole.par"
                Else
                    iStrPartFileName = "SEER_SquaRectSection_withoutHole.par"
                End If
            Case ColumnSections.eSectionTpe.Triangular
                iStrPartFileName = "SEER_TriagularSection.par"
            Case ColumnSections.eSectionTpe.Trapezoidal
                iStrPartFileName = "SEER_TrapezoidalSection.par"
            Case ColumnSections.eSectionTpe.I_Beam
                iStrPartFileName = "SEER_ISection.par"
            Case ColumnSections.eSectionTpe.L_Beam
                iStrPartFileName = "SEER_LSection.par"
            Case ColumnSections.eSectionTpe.C_Channel
                iStrPartFileName = "SEER_CSection.par"
        End Select
        Dim iStrTemplates As String
        Dim obj As New SEERCommon.SEERRegistryClass(SEER_Password)
        ' The template folder comes from the registry. The file name is joined to it with a single
        ' separator of the system.
        iStrTemplates = obj.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.Template_Directory)
        obj = Nothing
        Dim iStrSETemplateFileName As String
        iStrSETemplateFileName = System.IO.Path.Combine(iStrTemplates, iStrPartFileName)
        ' A new part starts from the chosen template, while edit mode reworks the existing part
        ' file in place instead of creating another.
        If EditFlag = False Then
            mPartModDoc = mApp.Documents.Add("solidedge.partdocument", iStrSETemplateFileName)
        Else
            macDoc = mApp.ActiveDocument
            mSelectSet = mApp.ActiveDocument.SelectSet
            ' Requires at least one item in the active document's selection; the file behind the
            ' first selected occurrence is the part that gets rebuilt.
            mPathName = mSelectSet.Item(1).OccurrenceFileName
            mPartModDoc = mApp.Documents.Open(mPathName)
            ' The part reference is taken again from the active document once the file is open,
            ' and the following steps work on that document.
            mPartModDoc = mApp.ActiveDocument
        End If
        ' ModelABlock signals success with 0; any other value shows the error message and closes
        ' the part without saving, so nothing is written to disk.
        If ModelABlock(mPartModDoc.FullName) <> 0 Then
            MsgBox(strErrorInModelCreation, MsgBoxStyle.Information, ComponentTitle)
            mPartModDoc.Close(False)
        Else
            Let_SEProperties()
            ' Alerts are switched on before the save, so any prompt Solid Edge raises while saving
            ' is shown to the user.
            mApp.DisplayAlerts = True
            mPartModDoc.Save()
            System.Windows.Forms.Application.DoEvents()
            ' An empty Path after the save is treated as a part that has no file location; only a
            ' document with a path moves on to modify mode and returns its name.
            If mPartModDoc.Path = "" Then
                mModifyMode = False
            Else
                System.Windows.Forms.Application.DoEvents()
                ' FullName is read before Close because the reference is released straight after,
                ' and this path becomes the function's result.
                RetName = mPartModDoc.FullName
                mPartModDoc.Close(False)
                System.Windows.Forms.Application.DoEvents()
                mPartModDoc = Nothing
                mModifyMode = True
            End If
            If mModifyMode = False Then
                CreatePart = ""
                mPartModDoc.Close(False)
                System.Windows.Forms.Application.DoEvents()
                macDoc = Nothing
                mAssDoc = Nothing
                mSyncAssDoc = Nothing
                mSelectSet = Nothing
                mPartModDoc = Nothing
                mApp = Nothing
            End If
            If mModifyMode = True Then
                CreatePart = RetName
                ' Any error from this Close is discarded, so cleanup and the assembly refresh
                ' below still run.
                Try
                    mPartModDoc.Close(False)
                Catch
                End Try
                ' In edit mode the assembly that holds the rebuilt part is updated so its
                ' occurrence shows the new geometry.
                If EditFlag = True Then
                    macDoc.UpdateDocument()
                End If
                macDoc = Nothing
                mAssDoc = Nothing
                mSyncAssDoc = Nothing
                mSelectSet = Nothing
                mPartModDoc = Nothing
                mApp = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the Short status from RSE_CreateModel for the part file named by parFileName;
    ''' CreatePart treats 0 as success.
    ''' </summary>
    Public Function ModelABlock(ByVal parFileName As String) As Short
        Const mSub_Name = "RSME_ModelABlock"
        Dim mmodelBeamCol As New SEERModel.clsBeamColumnModel
        ' Indices 0 to 10 are available, but filling starts at 1, so slot 0 is left empty; the
        ' largest case, I_Beam, fills slots 1 to 6, and unused slots keep their default values.
        Dim mColumnParams(10) As SEERModel.clsBeamColumnModel.dim_array
        Dim mParamIndex As Short
        ' mParamIndex always points at the next free slot; each With block fills that slot and the
        ' index then moves on by one.
        mParamIndex = 1
        With mColumnParams(mParamIndex)
            .dim_name = "Section_Length"
            ' Every dimension is multiplied by 1000 before it is passed on, so a ColumnLength of
            ' 0.25 is sent as 250.
            .dim_value = frm.Columns.Sections.ColumnLength * 1000
        End With
        mParamIndex = mParamIndex + 1
        ' Each section type adds its own named dimensions after Section_Length; these names are
        ' what RSE_CreateModel receives for the template chosen in CreatePart.
        Select Case frm.Columns.Sections.SectionType
            Case ColumnSections.eSectionTpe.C_Channel
                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1

                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1

                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Thickness"
                    .dim_value = frm.Columns.Sections.FlangeThickness * 1000
                End With
                mParamIndex = mParamIndex + 1

                With mColumnParams(mParamIndex)
                    .dim_name = "Web_Thickness"
                    .dim_value = frm.Columns.Sections.WebThickness * 1000
                End With
                mParamIndex = mParamIndex + 1
            Case ColumnSections.eSectionTpe.Circular
                With mColumnParams(mParamIndex)
                    .dim_name = "Outside_Diameter"
                    .dim_value = frm.Columns.Sections.OutsideDiameter * 1000
                End With
                mParamIndex = mParamIndex + 1
                ' The inside diameter is added only when Hole is set, matching the with-hole
                ' circular template; without a hole the array ends after Outside_Diameter.
                If frm.Columns.Sections.Hole = True Then
                    With mColumnParams(mParamIndex)
                        .dim_name = "Inside_Diameter"
                        .dim_value = frm.Columns.Sections.InsideDiameter * 1000
                    End With
                    mParamIndex = mParamIndex + 1
                End If
            ' A hexagonal section is described by Height alone, so only two slots are filled.
            Case ColumnSections.eSectionTpe.Hexagonal
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
            ' I_Beam gives the bottom and top flange widths separately as Flange_Width and
            ' Top_Flange_Width, from Width and TopWidth.
            Case ColumnSections.eSectionTpe.I_Beam
                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Top_Flange_Width"
                    .dim_value = frm.Columns.Sections.TopWidth * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Thickness"
                    .dim_value = frm.Columns.Sections.FlangeThickness * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Web_Thickness"
                    .dim_value = frm.Columns.Sections.WebThickness * 1000
                End With
                mParamIndex = mParamIndex + 1
            Case ColumnSections.eSectionTpe.L_Beam
                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Flange_Thickness"
                    .dim_value = frm.Columns.Sections.FlangeThickness * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Web_Thickness"
                    .dim_value = frm.Columns.Sections.WebThickness * 1000
                End With
                mParamIndex = mParamIndex + 1
            Case ColumnSections.eSectionTpe.Rectangular
                With mColumnParams(mParamIndex)
                    .dim_name = "Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
                ' Cut-out sizes are sent only with a hole, using SlotWidth and SlotHeight as two
                ' independent values.
                If frm.Columns.Sections.Hole = True Then
                    With mColumnParams(mParamIndex)
                        .dim_name = "Cut_Out_Width"
                        .dim_value = frm.Columns.Sections.SlotWidth * 1000
                    End With
                    mParamIndex = mParamIndex + 1
                    
                    With mColumnParams(mParamIndex)
                        .dim_name = "Cut_Out_Height"
                        .dim_value = frm.Columns.Sections.SlotHeight * 1000
                    End With
                    mParamIndex = mParamIndex + 1
                End If
            ' The square section sends Width twice, as Width and as Height; a Width of 0.05 gives
            ' 50 for both.
            Case ColumnSections.eSectionTpe.Square
                With mColumnParams(mParamIndex)
                    .dim_name = "Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                If frm.Columns.Sections.Hole = True Then
                    With mColumnParams(mParamIndex)
                        .dim_name = "Cut_Out_Width"
                        .dim_value = frm.Columns.Sections.SlotWidth * 1000
                    End With
                    mParamIndex = mParamIndex + 1
                    
                    With mColumnParams(mParamIndex)
                        .dim_name = "Cut_Out_Height"
                        ' The square cut-out likewise takes SlotWidth for both sides, so its
                        ' Cut_Out_Width and Cut_Out_Height are always equal.
                        .dim_value = frm.Columns.Sections.SlotWidth * 1000
                    End With
                    mParamIndex = mParamIndex + 1
                End If
            ' A trapezoid is given by its base Width, its Top_Width and its Height; for example
            ' 0.1, 0.06 and 0.08 are sent as 100, 60 and 80.
            Case ColumnSections.eSectionTpe.Trapezoidal
                With mColumnParams(mParamIndex)
                    .dim_name = "Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Top_Width"
                    .dim_value = frm.Columns.Sections.TopWidth * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
            Case ColumnSections.eSectionTpe.Triangular
                With mColumnParams(mParamIndex)
                    .dim_name = "Width"
                    .dim_value = frm.Columns.Sections.Width * 1000
                End With
                mParamIndex = mParamIndex + 1
                
                With mColumnParams(mParamIndex)
                    .dim_name = "Height"
                    .dim_value = frm.Columns.Sections.Height * 1000
                End With
                mParamIndex = mParamIndex + 1
        End Select

        ' The result of RSE_CreateModel is returned; the caller reports a nonzero one.
        ModelABlock = mmodelBeamCol.RSE_CreateModel(parFileName, mColumnParams)
    End Function
#End Region
End Module
End Namespace
