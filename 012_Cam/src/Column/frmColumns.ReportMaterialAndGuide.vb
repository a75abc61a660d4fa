' Appends report sections describing the column's material and its design guide to subsection and
' row arrays the caller owns. Each routine fills the last subsection slot with its section type,
' then grows that array by one so a blank slot is left for the next routine. Rows are written from
' lRowsStartIndex onward, and the row array grows by one after every write. The index of the last
' row written is handed back through lRowsLastIndex. The routine that reads a running Solid Edge
' session may add nothing at all, and then both arrays and the returned index stay as they were.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SEERCommon.SEERReportClass

Namespace Column
Partial Friend Class frmColumns
	Inherits System.Windows.Forms.Form

    '===== COMMON DECLARATIONs

    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Builds the design-table material section from form values: the selected entry of
        ' arrMaterial plus four mColumns properties, tagged with the units held in strUnitMPa and
        ' strUnitKgPerM3 where a unit is given.
        Dim iSub, iRow As Integer
        ' The last subsection slot is the one filled, so the caller must pass an array with at
        ' least one element; an empty array gives an upper bound of -1 and the write fails.
        iSub = lSubSection.GetUpperBound(0)
        lSubSection(iSub).SubSectionHeading = ""
        lSubSection(iSub).SubSectionType = SubSection.ssMaterial_DesignTable
        'Add new SubSection 
        ReDim Preserve lSubSection(lSubSection.GetUpperBound(0) + 1)
        'Count Rows
        iRow = lRowsStartIndex
        ' The decrement and the increment below cancel, so the first row lands exactly at
        ' lRowsStartIndex. Example: a start of 5 with an upper bound of 5 writes rows 5 to 9,
        ' returns 9, and leaves a blank slot at 10.
        iRow = iRow - 1
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strMaterial : lRows(iRow).RowValue = arrMaterial(MaterialIndex)
        ' Growth happens after each write, so every row index must already exist. The next row
        ' fits only when it sits at the current upper bound, which holds when writing starts at
        ' the trailing blank slot.
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        'Count Rows
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strYieldStrength : lRows(iRow).RowValue$ = CStr(mColumns.YieldStrength) : lRows(iRow).RowUnit = strUnitMPa
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        'Count Rows
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strModulusOfElasticity : lRows(iRow).RowValue$ = CStr(mColumns.ModulusOfElasticity) : lRows(iRow).RowUnit = strUnitMPa
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        'Count Rows
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strPoissonRatio : lRows(iRow).RowValue$ = CStr(mColumns.PoissonRatio)
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        'Count Rows
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strSpecificMass : lRows(iRow).RowValue$ = CStr(mColumns.SpecificMass) : lRows(iRow).RowUnit = strUnitKgPerM3
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        ' This is the index of the last row written, not of the next free slot.
        lRowsLastIndex = iRow
    End Sub

    '*******************************************************************
    '
    '   "INITIALIZE REPORT FOR MATERIAL - SE PROPERTIES"
    '
    '*******************************************************************
    'March 14, 2003
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim iSub, iRow As Integer
        Dim SolidEdgeApp As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oProperties As SolidEdge.Framework.Interop.Properties
        Dim uom As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim oAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim oPartDoc As SolidEdge.Part.Interop.PartDocument = Nothing
        Dim oSubSaved() As SubSectionStructure = Nothing
        Dim oRowsSaved() As RowStructure = Nothing
        Try
            ' Snapshots of both arrays are taken before anything changes, so the Catch block can
            ' undo a partial section, including the ReDim growth.
            oSubSaved = DirectCast(lSubSection.Clone(), SubSectionStructure())
            oRowsSaved = DirectCast(lRows.Clone(), RowStructure())
            ' Attaches to an already running Solid Edge instance. If none is running, GetObject
            ' throws and the Catch restores the untouched arrays.
            SolidEdgeApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            ' In edit mode the part file of the first selected occurrence in the active assembly
            ' is opened so that its properties can be read.
            If EditFlag Then
                oAsmDoc = SolidEdgeApp.ActiveDocument
                Dim strFileName As String
                strFileName = CType(oAsmDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                oPartDoc = SolidEdgeApp.Documents.Open(strFileName)
            End If
            SolidEdgeDoc = SolidEdgeApp.ActiveDocument
            ' The check runs after any open, so it tests whichever document is active at that
            ' point. An assembly leaves the section out, and the jump out of the Try still runs
            ' the Finally block.
            If SolidEdgeApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                GoTo lExitFunction
            End If
            uom = SolidEdgeDoc.UnitsOfMeasure
            ' Property set 7 supplies the names and values for most rows. An empty first value
            ' skips the whole section and leaves lRowsLastIndex unchanged.
            oProperties = SolidEdgeDoc.Properties.Item(7)
            If oProperties.Item(1).Value = "" Then
                oPartDoc = Nothing
                oAsmDoc = Nothing
                SolidEdgeDoc = Nothing
                SolidEdgeApp = Nothing
                GoTo lExitFunction
            End If
            iSub = lSubSection.GetUpperBound(0)
            lSubSection(iSub).SubSectionHeading = ""
            lSubSection(iSub).SubSectionType = SubSection.ssMaterial_SolidEdge_Properties
            'Add new SubSection 
            ReDim Preserve lSubSection(lSubSection.GetUpperBound(0) + 1)
            ' As in the design-table routine, the first row goes at lRowsStartIndex. Thirteen rows
            ' follow in all, so a start of 0 returns 12.
            iRow = lRowsStartIndex
            iRow = iRow - 1
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(1).Name : lRows(iRow).RowValue = oProperties.Item(1).Value
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(2).Name : lRows(iRow).RowValue = oProperties.Item(2).Value
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(3).Name : lRows(iRow).RowValue = oProperties.Item(3).Value
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(4).Name : lRows(iRow).RowValue = oProperties.Item(4).Value
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            ' Density comes from a document variable rather than the property set, and FormatUnit
            ' renders it as text in the document's unit settings.
            lRows(iRow).RowText = DensityCaption
            lRows(iRow).RowValue = Convert.ToString(uom.FormatUnit(16, Convert.ToDouble(SolidEdgeDoc.Variables("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(5).Name
            ' CDbl throws on a non-numeric property value. That sends control to the Catch and
            ' discards every row written so far.
            lRows(iRow).RowValue = uom.FormatUnit(15, CDbl(oProperties.Item(5).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(6).Name
            lRows(iRow).RowValue = uom.FormatUnit(53, CDbl(oProperties.Item(6).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(7).Name
            lRows(iRow).RowValue = uom.FormatUnit(30, CDbl(oProperties.Item(7).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(8).Name
            lRows(iRow).RowValue = uom.FormatUnit(27, CDbl(oProperties.Item(8).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(9).Name
            lRows(iRow).RowValue = uom.FormatUnit(58, CDbl(oProperties.Item(9).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(10).Name
            lRows(iRow).RowValue = uom.FormatUnit(27, CDbl(oProperties.Item(10).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(11).Name
            lRows(iRow).RowValue = uom.FormatUnit(27, CDbl(oProperties.Item(11).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
            'Count Rows
            iRow = iRow + 1
            lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
            lRows(iRow).RowText = oProperties.Item(12).Name
            lRows(iRow).RowValue = uom.FormatUnit(58, CDbl(oProperties.Item(12).Value))
            ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)

            ' The opened part is closed without saving and the assembly is activated again, only
            ' on the path where every row was written.
            If EditFlag Then
                Me.Focus()
                oPartDoc.Close(False)
                oAsmDoc.Activate()
            End If

            ' This is reached only when every row was written. An exception restores both arrays
            ' to the caller's state, and this index stays at the caller's value.
            lRowsLastIndex = iRow
        Catch ex As Exception
            ' Restoring reassigns the ByRef parameters, so the caller gets back its original
            ' arrays.
            If oSubSaved IsNot Nothing Then lSubSection = oSubSaved
            If oRowsSaved IsNot Nothing Then lRows = oRowsSaved
        Finally
            ' The COM references are released on every exit, including the jumps to lExitFunction.
            oPartDoc = Nothing
            oAsmDoc = Nothing
            SolidEdgeDoc = Nothing
            SolidEdgeApp = Nothing
        End Try
lExitFunction:

    End Sub

    '*******************************************************************
    '
    '   "INITIALIZE REPORT FOR GUIDE / CATEGORY"
    '
    '*******************************************************************
    'March 14, 2003
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Adds a one-row guide section stating which design criterion is set on mColumns.
        Dim iSub, iRow As Integer
        iSub = lSubSection.GetUpperBound(0)
        lSubSection(iSub).SubSectionHeading = ""
        lSubSection(iSub).SubSectionType = SubSection.ssGuide
        'Add new SubSection 
        ReDim Preserve lSubSection(lSubSection.GetUpperBound(0) + 1)
        'Count Rows
        iRow = lRowsStartIndex
        iRow = iRow - 1
        iRow = iRow + 1
        lRows(iRow).SubSectionType = lSubSection(iSub).SubSectionType
        lRows(iRow).RowText = strDesignCriteria
        ' Only the values 1 and 2 are mapped. Any other value leaves RowValue as the slot already
        ' held it.
        If mColumns.DesignCriteria = 1 Then
            lRows(iRow).RowValue = strCheckCalculation
        ElseIf mColumns.DesignCriteria = 2 Then
            lRows(iRow).RowValue = strMaterialDesign
        End If
        ReDim Preserve lRows(lRows.GetUpperBound(0) + 1)
        ' With one row written, the returned index equals lRowsStartIndex.
        lRowsLastIndex = iRow
    End Sub

End Class
End Namespace
