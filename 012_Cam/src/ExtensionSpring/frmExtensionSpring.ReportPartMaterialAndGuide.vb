' Builds two parts of a spring report by appending a subsection entry and its label/value rows to
' arrays the caller passes by reference. The material part attaches to a running Solid Edge
' session, reads one property set and a density variable from the active part, and formats the
' numbers through the document's units of measure. The guide part reads the current guide
' selections of ExtensionSpring.Guide and the form's constraint check boxes and option buttons,
' and turns each into display text. Both methods share one array contract: the caller's last
' subsection slot and last row slot are filled, each array grows by one per entry, and the last
' row written is returned through lRowsLastIndex. A caller can chain sections by passing the
' returned index plus one, which is the new last index of the rows array.
Imports System.Runtime.InteropServices
Imports SEERCommon
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop

Namespace ExtensionSpring
Partial Class frmExtensionSpring
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Appends the material subsection and its rows to the caller's arrays. On entry, the last
    ''' element of lSubSection is the slot to fill, and lRowsStartIndex should be the last index of
    ''' lRows. On success both arrays end with one empty trailing slot for the next section.
    ''' lRowsLastIndex is set only on success; on an early exit it keeps the caller's value, and an
    ''' error is passed on to the caller.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim RowsIndex As Integer
        Dim SubSectionIndex As Integer
        Dim SE_APP As SolidEdge.Framework.Interop.Application
        Dim SE_Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim SE_Properties As SolidEdge.Framework.Interop.Properties
        Dim UnitsOfMeasure As SolidEdge.Framework.Interop.UnitsOfMeasure

        ' These two stay Nothing unless the EditFlag path runs, and the Finally block relies on
        ' that to decide whether a part must be closed.
        Dim SE_AssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim SE_PartDocument As SolidEdge.Part.Interop.PartDocument

        Try
            ' This attaches to a running Solid Edge instance. If none is running it throws, and the
            ' error is passed on to the caller.
            SE_APP = GetObject(, "SolidEdge.Application")

            ' In edit mode the part behind the first selected assembly occurrence is opened so
            ' that its properties can be read.
            If EditFlag = True Then

                SE_AssemblyDocument = SE_APP.ActiveDocument
                ' Only the first item of the selection set is used. An empty selection, or a
                ' selected item that is not an Occurrence, throws here and the error is passed on.
                Dim OccurrenceFileName As String = CType(SE_AssemblyDocument.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                ' Opening the file makes the part the active document, which is what the next read
                ' of ActiveDocument picks up.
                SE_PartDocument = CType(SE_APP.Documents.Open(OccurrenceFileName), _
                                                SolidEdge.Part.Interop.PartDocument)
            End If
            SE_Document = SE_APP.ActiveDocument
            ' When an assembly is still the active document, for example with EditFlag off, no
            ' rows are added and both arrays and lRowsLastIndex are left as the caller passed
            ' them.
            If SE_APP.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If

            UnitsOfMeasure = SE_Document.UnitsOfMeasure

            ' All rows below read items 1 to 12 of this one property set, so a set with fewer
            ' items throws part way through, after some rows have already been written.
            SE_Properties = SE_Document.Properties.Item(7)

            'This hierarchial procedure checks the blank property of Material SE, if blank detected it exits from the procedure with blanking the SE object

            If SE_Properties.Item(1).Value = "" Then
                SE_Document = Nothing
                SE_APP = Nothing

                Exit Sub
            End If

            ' The caller's last subsection slot is filled first, and only then is the array grown,
            ' so the new trailing slot stays empty for the next section.
            SubSectionIndex = UBound(lSubSection)
            lSubSection(SubSectionIndex).SubSectionHeading = ""
            lSubSection(SubSectionIndex).SubSectionType = SEERReportClass.SubSection.MaterialSE

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' This adds Material SE property report
            RowsIndex = lRowsStartIndex

            ' The decrement and the increment below cancel out, so the first row is written at
            ' lRowsStartIndex itself.
            RowsIndex -= 1

            'add labels
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(1).Name
            lRows(RowsIndex).RowValue = SE_Properties.Item(1).Value

            ' Every row follows the same order: grow lRows by one, then step RowsIndex, so
            ' RowsIndex always equals UBound(lRows). This only holds if lRowsStartIndex was the
            ' last index on entry; a smaller start index would overwrite existing rows.
            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(2).Name
            lRows(RowsIndex).RowValue = SE_Properties.Item(2).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(3).Name
            lRows(RowsIndex).RowValue = SE_Properties.Item(3).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(4).Name
            lRows(RowsIndex).RowValue = SE_Properties.Item(4).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            ' The density row is the fifth row, placed between property 4 and property 5, so the
            ' rows are not in property order.
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            ' Density comes from a document variable, not the property set. A missing variable or
            ' a non-numeric value throws here, and the error is passed on to the caller.
            lRows(RowsIndex).RowText = DensityCaption
            lRows(RowsIndex).RowValue = Convert.ToString(UnitsOfMeasure.FormatUnit(16, _
                                        Convert.ToDouble(SE_Document.Variables("PhysicalProperties_Density").Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(5).Name
            ' From here on each value is cast to Double before formatting, so an empty or
            ' non-numeric property value throws. The first argument to FormatUnit is passed as
            ' given and differs from row to row.
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(15, _
                                                CType(SE_Properties.Item(5).Value, Double))


            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(6).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(53, _
                                                CType(SE_Properties.Item(6).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(7).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(30, _
                                                CType(SE_Properties.Item(7).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(8).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(27, _
                                                  CType(SE_Properties.Item(8).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(9).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(58, _
                                                 CType(SE_Properties.Item(9).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(10).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(27, _
                                                 CType(SE_Properties.Item(10).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(11).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(27, _
                                                  CType(SE_Properties.Item(11).Value, Double))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowsIndex += 1
            lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
            lRows(RowsIndex).RowText = SE_Properties.Item(12).Name
            lRows(RowsIndex).RowValue = UnitsOfMeasure.FormatUnit(58, _
                                                 CType(SE_Properties.Item(12).Value, Double))

            ' This last grow leaves the empty trailing slot for the next section, with RowsIndex
            ' still on the last filled row.
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The part is closed here only after every row has been read, because its properties
            ' and variables are needed up to the last row.
            If EditFlag = True Then
                'This code is added because when we start a macro with any part open in debug mode, it make the part dirty. So it closes it without saving
                ' and by default the focus goes to the part document, so we need to set the focus back to on main user interface
                Me.Focus()
                'Closing the part without saving
                SE_PartDocument.Close(False)
                ' Clearing the reference stops the Finally block from closing the same document a
                ' second time.
                SE_PartDocument = Nothing
                'Activating the assembly again
                SE_AssemblyDocument.Activate()
            End If

            ' Example: with lRowsStartIndex 10 and UBound(lRows) 10, the 13 rows go to indexes 10
            ' to 22, so lRowsLastIndex becomes 22 and UBound(lRows) becomes 23.
            lRowsLastIndex = RowsIndex

        Catch ex As Exception
            ' Throw with no operand passes the same exception on and keeps its stack trace.
            Throw
        Finally
            ' A part opened for editing and not yet closed is closed without saving, and the
            ' assembly becomes active again.
            If SE_PartDocument IsNot Nothing Then
                ' Errors during this cleanup are swallowed so that they do not replace an
                ' exception that is already being passed on.
                Try
                    SE_PartDocument.Close(False)
                    SE_AssemblyDocument.Activate()
                Catch
                End Try
            End If

            ' The references are released on every path, including the early exits and an
            ' exception.
            SE_PartDocument = Nothing
            SE_AssemblyDocument = Nothing
            SE_Document = Nothing
            SE_APP = Nothing

        End Try

    End Sub


    ''' <summary>
    ''' Appends the guide subsection using the same array contract as the material section. Like the
    ''' material section it passes exceptions, from a Nothing ExtensionSpring or an empty ArrayYesNo,
    ''' on to the caller.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim RowsIndex As Integer
        Dim SubSectionIndex As Integer

        ' Same contract as the material section: fill the caller's last subsection slot, then grow
        ' the array by one.
        SubSectionIndex = UBound(lSubSection)
        lSubSection(SubSectionIndex).SubSectionHeading = ""
        lSubSection(SubSectionIndex).SubSectionType = SEERReportClass.SubSection.Guide

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        ' Unlike the material section there is no decrement and increment here; the first row goes
        ' straight to lRowsStartIndex, which must be the last index of lRows.
        RowsIndex = lRowsStartIndex

        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameSpringCondition

        ' In this and the following choices, a guide value that matches no branch leaves RowValue
        ' unassigned for that row, while the row and its label are still added.
        If ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.InitialTension Then
            lRows(RowsIndex).RowValue = GuideOptionSpringCondition_1
        ElseIf ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithoutInitialTension Then
            lRows(RowsIndex).RowValue = GuideOptionSpringCondition_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameDesignCriteria
        If ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ShotPeen Then
            lRows(RowsIndex).RowValue = GuideOptionDesignCriteria_1
        ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting Then
            lRows(RowsIndex).RowValue = GuideOptionDesignCriteria_2
        ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis Then
            lRows(RowsIndex).RowValue = GuideOptionDesignCriteria_3
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameDiameterInputs

        ' Each Locked value of a guide setting is shown as strNotApplicable rather than as one of
        ' the options.
        If ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.OuterDiameter Then
            lRows(RowsIndex).RowValue = GuideOptionDiameter_1
        ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.MeanDiameter Then
            lRows(RowsIndex).RowValue = GuideOptionDiameter_2
        ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.InsideDiameter Then
            lRows(RowsIndex).RowValue = GuideOptionDiameter_3
        ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.LockedDiameterInputs Then
            lRows(RowsIndex).RowValue = strNotApplicable

        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameOutParameters
        If ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.ActiveCoils Then
            lRows(RowsIndex).RowValue = GuideOptionOutParameters_1
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.TotalNoCoils Then
            lRows(RowsIndex).RowValue = GuideOptionOutParameters_2
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.HookSize Then
            lRows(RowsIndex).RowValue = GuideOptionOutParameters_3
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.LockedOutParameters Then
            lRows(RowsIndex).RowValue = strNotApplicable
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameSpringDimensions
        If ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindOuterDiameter Then
            lRows(RowsIndex).RowValue = GuideOptionSpringDimensions_1
        ElseIf ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindMeanDiameter Then
            lRows(RowsIndex).RowValue = GuideOptionSpringDimensions_2
        ElseIf ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.LockedSpringDimensions Then
            lRows(RowsIndex).RowValue = strNotApplicable
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = GuideFrameDesignMethod
        ' Five method values map one to one to five option captions, and the locked value maps to
        ' strNotApplicable.
        If ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method1 Then
            lRows(RowsIndex).RowValue = GuideOptionDesignMethod_1
        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method2 Then
            lRows(RowsIndex).RowValue = GuideOptionDesignMethod_2
        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3 Then
            lRows(RowsIndex).RowValue = GuideOptionDesignMethod_3
        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4 Then
            lRows(RowsIndex).RowValue = GuideOptionDesignMethod_4
        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method5 Then
            lRows(RowsIndex).RowValue = GuideOptionDesignMethod_5
        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.LockedDesignMethod Then
            lRows(RowsIndex).RowValue = strNotApplicable
        End If


        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        ' The row label is taken from the check box caption on the form, so it follows whatever
        ' text the control shows.
        lRows(RowsIndex).RowText = chkDiamterCostraints.Text
        ' Enabled is tested before Checked, so a disabled check box reports strNotApplicable even
        ' when it is ticked.
        If chkDiamterCostraints.Enabled = False Then
            lRows(RowsIndex).RowValue = strNotApplicable
        Else
            ' An unticked but enabled check box is reported with the first entry of ArrayYesNo; an
            ' empty ArrayYesNo throws here.
            If chkDiamterCostraints.Checked = False Then
                lRows(RowsIndex).RowValue = ArrayYesNo(0)
            Else
                ' When the box is ticked but neither option button is checked, RowValue is left
                ' unassigned.
                If optionSpringDiameter_0.Checked = True Then
                    lRows(RowsIndex).RowValue = optionSpringDiameter_0.Text
                ElseIf optionSpringDiameter_1.Checked = True Then
                    lRows(RowsIndex).RowValue = optionSpringDiameter_1.Text
                End If
            End If
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        RowsIndex += 1
        lRows(RowsIndex).SubSectionType = lSubSection(SubSectionIndex).SubSectionType
        lRows(RowsIndex).RowText = chkDeflectionConstraints.Text
        ' This row uses the same three-way rule as the diameter constraint row: disabled,
        ' unticked, or the caption of the checked option.
        If chkDeflectionConstraints.Enabled = False Then
            lRows(RowsIndex).RowValue = strNotApplicable
        Else
            If chkDeflectionConstraints.Checked = False Then
                lRows(RowsIndex).RowValue = ArrayYesNo(0)
            Else
                If optionDeflection_0.Checked = True Then
                    lRows(RowsIndex).RowValue = optionDeflection_0.Text
                ElseIf optionDeflection_1.Checked = True Then
                    lRows(RowsIndex).RowValue = optionDeflection_1.Text
                End If
            End If
        End If

        ' This final grow leaves one empty trailing row slot for the next section, one past the
        ' index returned below.
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' Example: with lRowsStartIndex 5 and UBound(lRows) 5, the eight guide rows go to indexes
        ' 5 to 12, lRowsLastIndex becomes 12 and UBound(lRows) becomes 13.
        lRowsLastIndex = RowsIndex

    End Sub

End Class

End Namespace
