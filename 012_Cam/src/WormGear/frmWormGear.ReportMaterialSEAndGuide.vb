' Both methods add one report subsection and its rows to arrays that the caller owns and passes
' ByRef. They share one slot convention: the last element of lSubSection is filled in and the
' array is then grown, and rows are written from lRowsStartIndex with lRows grown after each row,
' so a free slot is always left for the next writer. The last row index written is returned
' through lRowsLastIndex. The material method reads a property set and a density variable from a
' Solid Edge document and formats them through the document's units. The guide method turns the
' worm gear guide choices into caption text.
Imports System.Math
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Part.Interop


Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

#Region "Report"
    ''' <summary>
    ''' Writes thirteen material rows. At entry lRows(lRowsStartIndex) must already exist and the
    ''' last slot of lSubSection must be unused. For example, with lRowsStartIndex = 20 the rows
    ''' fill 20 to 32, lRowsLastIndex becomes 32, and lRows grows by thirteen elements.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim i As Integer
        Dim lIndex As Integer
        Dim oSolidEdgeApplication As SolidEdge.Framework.Interop.Application
        Dim oSolidEdgeDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oSEPropertieSets As SolidEdge.Framework.Interop.Properties
        Dim oSEMaterialUOM As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim oAsmdoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim oPartDoc As SolidEdge.Part.Interop.PartDocument = Nothing

        ' Any exception is passed on to the caller. The early exits below leave lRowsLastIndex at
        ' the caller's value, so the report simply lacks this subsection.
        Try
            ' GetObject with no path attaches to an already running Solid Edge instance. If none
            ' is running, the exception reaches the caller.
            oSolidEdgeApplication = GetObject(, "SolidEdge.Application")
            If EditFlag = True Then
                oAsmdoc = oSolidEdgeApplication.ActiveDocument
                Dim strTemp As String
                ' In edit mode the first selected item of the assembly is cast to an occurrence.
                ' If that item is not an occurrence, the cast throws and Finally releases the
                ' references.
                strTemp = CType(oAsmdoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                ' The occurrence's file is opened as its own document so its material data can be
                ' read. It is closed unsaved once the rows are written, or in Finally.
                oPartDoc = oSolidEdgeApplication.Documents.Open(strTemp)
            End If

            oSolidEdgeDoc = oSolidEdgeApplication.ActiveDocument
            ' Material rows come only from a non-assembly document. If an assembly is still
            ' active, even in edit mode, no rows are written.
            If oSolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                Exit Try
            End If

            oSEMaterialUOM = oSolidEdgeDoc.UnitsOfMeasure
            ' Property set 7 supplies items 1 to 12 read below. An empty value in item 1 skips the
            ' whole subsection.
            oSEPropertieSets = oSolidEdgeDoc.Properties(7)
            If oSEPropertieSets.Item(1).Value = "" Then
                oSolidEdgeDoc = Nothing
                oSolidEdgeApplication = Nothing
                Exit Try
            End If

            ' This section fills the unused last slot and then grows lSubSection, so the next
            ' section again finds a free slot at the end.
            lIndex = UBound(lSubSection)
            lSubSection(lIndex).SubSectionHeading = ""
            lSubSection(lIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.MatrlProp

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The net effect is i = lRowsStartIndex, because every row block below first
            ' increments i.
            i = lRowsStartIndex
            i -= 1

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            ' Items 1 to 4 are copied as plain name and value pairs, with no unit formatting.
            lRows(i).RowText = oSEPropertieSets.Item(1).Name
            lRows(i).RowValue = oSEPropertieSets.Item(1).Value

            ' Growing lRows after each row keeps one slot beyond i, so the next increment lands on
            ' an existing element. Without this step the following row would be out of range.
            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(2).Name
            lRows(i).RowValue = oSEPropertieSets.Item(2).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(3).Name
            lRows(i).RowValue = oSEPropertieSets.Item(3).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(4).Name
            lRows(i).RowValue = oSEPropertieSets.Item(4).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            ' The density label comes from the form, not the property set, and its value comes
            ' from a document variable converted to Double. Its row sits between items 4 and 5 in
            ' report order.
            lRows(i).RowText = DensityCaption
            lRows(i).RowValue = System.Convert.ToString(oSEMaterialUOM.FormatUnit(16, System.Convert.ToDouble(oSolidEdgeDoc.Variables("PhysicalProperties_Density").Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(5).Name
            ' Items 5 to 12 go through FormatUnit, each with its own unit-type code as the first
            ' argument. Items 8, 10 and 11 share one code, and items 9 and 12 share another.
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(15, oSEPropertieSets.Item(5).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(6).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(53, oSEPropertieSets.Item(6).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(7).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(30, oSEPropertieSets.Item(7).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(8).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(27, oSEPropertieSets.Item(8).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(9).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(58, oSEPropertieSets.Item(9).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(10).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(27, oSEPropertieSets.Item(10).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(11).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(27, oSEPropertieSets.Item(11).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            i += 1
            lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
            lRows(i).RowText = oSEPropertieSets.Item(12).Name
            lRows(i).RowValue = oSEMaterialUOM.FormatUnit(58, oSEPropertieSets.Item(12).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            If EditFlag Then
                ' Focus returns to the form before the part is closed and the assembly
                ' reactivated. Clearing oPartDoc here stops Finally from closing the part a second
                ' time.
                Focus()
                oPartDoc.Close(False)
                oPartDoc = Nothing
                oAsmdoc.Activate()
            End If

            ' On this full path the value is lRowsStartIndex + 12.
            lRowsLastIndex = i

        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        Finally
            ' A part opened for editing and not yet closed is closed unsaved and the assembly is
            ' active again. The COM references are dropped on every path, including the early
            ' exits and exceptions.
            If oPartDoc IsNot Nothing Then
                ' Errors while closing are swallowed so cleanup cannot replace an exception
                ' already in flight or fail a normal return.
                Try
                    oPartDoc.Close(False)
                    oAsmdoc.Activate()
                Catch
                End Try
            End If
            oPartDoc = Nothing
            oAsmdoc = Nothing
            oSolidEdgeDoc = Nothing
            oSolidEdgeApplication = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes seven guide rows using the same slot convention as the material method. No Solid Edge
    ''' document is involved, only the guide settings and the form's captions.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim i As Integer
        Dim lIndex As Integer

        lIndex = UBound(lSubSection)
        lSubSection(lIndex).SubSectionHeading = ""
        lSubSection(lIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Guide

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        ' The net effect is i = lRowsStartIndex, since each row block increments i first.
        i = lRowsStartIndex
        i -= 1

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe1Caption
        ' If a guide value matches none of the listed cases, RowValue is not assigned and the slot
        ' keeps whatever it already held.
        If Me.WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindModule Then
            lRows(i).RowValue = RadioFindModuleCaption
        ElseIf Me.WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindCenterDistance Then
            lRows(i).RowValue = RadioFindCentDistCaption
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe2Caption
        If Me.WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnDiametralQuotien Then
            lRows(i).RowValue = RadioDiametralQuotienCaption
        ElseIf Me.WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio Then
            lRows(i).RowValue = RadioTransmissionRatioCaption
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe3Caption
        If Me.WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindPower Then
            lRows(i).RowValue = RadioFindPowerCaption
        ElseIf Me.WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindTorque Then
            lRows(i).RowValue = RadioFindTorqueCaption
        ElseIf Me.WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindSpeed Then
            lRows(i).RowValue = RadioFindSpeedCaption
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe4Caption
        If Me.WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.Worm Then
            lRows(i).RowValue = RadioWormCaption
        ElseIf Me.WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.WormWheel Then
            lRows(i).RowValue = RadioWormWheelCaption
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe5Caption & " " & CheckWithFanCaption
        ' When StdChoosen is 1, the fan, oil cooling and lubrication rows show strNotApplicable
        ' whatever the guide settings are. The first four rows are not affected.
        If StdChoosen = 1 Then
            lRows(i).RowValue = strNotApplicable
        ElseIf Me.WormGear.Guide.WithFan = SEERWormGearGuide.WormGearCooling.checked Then
            ' Index 0 of strYesNo is used for checked and index 1 for unchecked. Swapping them
            ' would invert the report.
            lRows(i).RowValue = strYesNo(0)
        ElseIf Me.WormGear.Guide.WithFan = SEERWormGearGuide.WormGearCooling.Unchecked Then
            lRows(i).RowValue = strYesNo(1)
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe5Caption & " " & CheckOilCoolingCaption
        If StdChoosen = 1 Then
            lRows(i).RowValue = strNotApplicable
        ElseIf Me.WormGear.Guide.OilCooling = SEERWormGearGuide.WormGearCooling.checked Then
            lRows(i).RowValue = strYesNo(0)
        ElseIf Me.WormGear.Guide.OilCooling = SEERWormGearGuide.WormGearCooling.Unchecked Then
            lRows(i).RowValue = strYesNo(1)
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        i += 1
        lRows(i).SubSectionType = lSubSection(lIndex).SubSectionType
        lRows(i).RowText = Guideframe6Caption
        If StdChoosen = 1 Then
            lRows(i).RowValue = strNotApplicable
        ElseIf Me.WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.SplashLubrication Then
            lRows(i).RowValue = RadioSplashLubricationCaption
        ElseIf Me.WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.PressurizedOilLubrication Then
            lRows(i).RowValue = RadioOilLubricationCaption
        ElseIf Me.WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.NotSelected Then
            ' NotSelected gives the same text as StdChoosen = 1.
            lRows(i).RowValue = strNotApplicable
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' For example, with lRowsStartIndex = 33 the rows fill 33 to 39, lRowsLastIndex becomes
        ' 39, and lRows has grown by seven elements.
        lRowsLastIndex = i
    End Sub
#End Region
End Class
End Namespace
