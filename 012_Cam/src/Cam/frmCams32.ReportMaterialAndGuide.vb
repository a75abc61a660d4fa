' Builds material rows for a report by adding to arrays the caller owns. Each builder fills the
' last slot of lSubSection with a qMaterialRow subsection and grows that array by one. It then
' writes rows from lRowsStartIndex and grows lRows by one after each row. One builder takes its
' values from this form's Cam object and captions. The other reads the material properties of the
' active Solid Edge part, first opening the part selected in the active assembly when EditFlag is
' set. Both return the last written row through lRowsLastIndex and show any error in a message box
' instead of raising it.
Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERModel
Imports PriteRa

Namespace Cam
Partial Friend Class frmCams32

    Inherits System.Windows.Forms.Form
#Region "DATA"
#End Region

#Region "REPORT"
    ''' <summary>
    ''' Writes seven rows. The first is the allowed specific pressure; then, for each of the two
    ''' materials, come its name, modulus of elasticity and Poisson's ratio. lRows must already have
    ''' a slot at lRowsStartIndex. When that index equals UBound(lRows), each block fills the free
    ''' last slot and the ReDim after it adds the next one.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERReportClass.SubSectionStructure, _
                                             ByRef lRows() As SEERReportClass.RowStructure, _
                                             ByVal lRowsStartIndex As Integer, _
                                            ByRef lRowsLastIndex As Integer)
        Dim RowCounter, ultimaSubSezione As Integer
        Try
            ' ultimaSubSezione is the slot that was last at entry. It is filled here, and the
            ' ReDim below adds a new empty slot, so a later builder can claim its subsection the
            ' same way.
            ultimaSubSezione = UBound(lSubSection)

            lSubSection(ultimaSubSezione).SubSectionHeading = ""
            lSubSection(ultimaSubSezione).SubSectionType = SEERReportClass.SubSection.qMaterialRow
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Decrementing and then incrementing leaves RowCounter at lRowsStartIndex for the
            ' first row. Every block below increments first, so block n writes to lRowsStartIndex
            ' + n - 1.
            RowCounter = lRowsStartIndex
            RowCounter = RowCounter - 1
            'add H per line -------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = allowedSPecificPressureCaption
            ' The pressure is formatted by regionalObj, parsed back with CDbl and divided by one
            ' million, so a formatted value of 2500000 is stored as "2.5". If the formatted text
            ' does not parse as a number, CDbl throws and the Catch runs.
            lRows(RowCounter).RowValue = CStr(CDbl(regionalObj.FormatNumber(Cam.AllSpecficPressure, "")) / 1000000)

            ' Growing the array after each row keeps a free slot at UBound(lRows) for the next
            ' block, and the Catch relies on that when it takes UBound(lRows) - 1.
            ReDim Preserve lRows(UBound(lRows) + 1)
            'add Mat per line -------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = frame1Caption & " " & lblMaterial1Caption
            ' ArrayMaterial is indexed directly by the material ID, so an ID outside its bounds
            ' throws and is handled by the Catch.
            lRows(RowCounter).RowValue = ArrayMaterial(Cam.MatID1)

            ReDim Preserve lRows(UBound(lRows) + 1)
            'Add Mod_E1 line----------------------------------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = lblModOfElasticity1Caption & " - " & frame1Caption & " " & lblMaterial1Caption
            lRows(RowCounter).RowValue = Cam.ModOfElasticity1

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Add lblPoisRatio1 line------------------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = lblPoisRatio1Caption & " - " & frame1Caption & " " & lblMaterial1Caption
            lRows(RowCounter).RowValue = Cam.PoissonsRatio1

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add Mat per line -------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = frame2Caption & " " & lblMaterial2Caption
            lRows(RowCounter).RowValue = ArrayMaterial(Cam.MatID2)

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Add ModOfElasticity2 line------------------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = lblModOfElasticity2Caption & " - " & frame2Caption & " " & lblMaterial2Caption
            lRows(RowCounter).RowValue = Cam.ModOfElasticity2

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Add lblPoisRatio2 line------------------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = lblPoisRatio2Caption & " - " & frame2Caption & " " & lblMaterial2Caption
            lRows(RowCounter).RowValue = Cam.PoissonsRatio2

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' This is only reached when every row was written; on failure the Catch keeps the
            ' rows written so far.
            lRowsLastIndex = RowCounter
        Catch ex As Exception
            ' UBound(lRows) - 1 is the slot before the free last one. When writing began at the
            ' array's last slot, that is the last complete row. A row left half written by the
            ' throw sits in the free slot and is excluded.
            lRowsLastIndex = UBound(lRows) - 1
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes thirteen rows from the running Solid Edge session: the names and values of items 1 to
    ''' 4 of the document's seventh property set, a density row, then items 5 to 12 formatted in the
    ''' document's units. If the active document is an assembly, or the first item is empty, the
    ''' method adds no subsection and no rows, and lRowsLastIndex keeps the caller's value.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure, _
                                             ByRef lRows() As SEERReportClass.RowStructure, _
                                             ByVal lRowsStartIndex As Integer, _
                                            ByRef lRowsLastIndex As Integer)
        Dim RowCounter, ultimaSubSezione As Integer
        Dim app As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim props As SolidEdge.Framework.Interop.Properties
        Dim uom As SolidEdge.Framework.Interop.UnitsOfMeasure
        ' Both start as Nothing so the Finally can tell whether a part was opened here.
        Dim asmDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim partDoc As SolidEdge.Part.Interop.PartDocument = Nothing
        Try
            ' GetObject with no path attaches only to an already running instance. If none is
            ' running it throws, the Catch shows the message, and no rows are added.
            app = GetObject(, "SolidEdge.Application")

            ' In edit mode the active document is used as an assembly. The first item of its
            ' selection set gives the occurrence file, which is then opened. An empty selection
            ' throws, and the Catch runs with nothing written.
            If EditFlag Then
                asmDoc = app.ActiveDocument

                Dim prtPath As String
                prtPath = asmDoc.SelectSet.Item(1).OccurrenceFileName
                partDoc = app.Documents.Open(prtPath)
            End If

            doc = app.ActiveDocument
            ' If an assembly is still the active document, the method leaves without rows; the
            ' Finally still closes any part opened above.
            If app.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then Exit Sub

            uom = doc.UnitsOfMeasure
            props = doc.Properties(7)
            ' An empty first item in the seventh property set ends the method before any
            ' subsection or row is written. The references are also cleared by the Finally.
            If props.Item(1).Value = "" Then
                doc = Nothing
                uom = Nothing
                Exit Sub
            End If
            ultimaSubSezione = UBound(lSubSection)

            lSubSection(ultimaSubSezione).SubSectionHeading = ""
            lSubSection(ultimaSubSezione).SubSectionType = SEERReportClass.SubSection.qMaterialRow
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            RowCounter = lRowsStartIndex
            RowCounter = RowCounter - 1
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(1).Name
            lRows(RowCounter).RowValue = props.Item(1).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(2).Name
            lRows(RowCounter).RowValue = props.Item(2).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(3).Name
            lRows(RowCounter).RowValue = props.Item(3).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(4).Name
            lRows(RowCounter).RowValue = props.Item(4).Value

            ReDim Preserve lRows(UBound(lRows) + 1)
            'add Density per line - 5 -------------------------------------------
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = DensityCaption
            ' The density comes from the document variable PhysicalProperties_Density, not from
            ' the property set. It sits between items 4 and 5, so the report order differs from
            ' the item order.
            lRows(RowCounter).RowValue = Convert.ToString(uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitMaterialDensity, CDbl(doc.Variables("PhysicalProperties_Density").Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Items 5 to 12 are converted with CDbl and formatted as pressure or stress (item 5),
            ' molar heat capacity (item 6) and linear expansivity (items 7 to 12).
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(5).Name
            ' CDbl needs numeric property values. A non-numeric value throws, and the Catch shows
            ' the message and leaves the rows written so far in place.
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitPressureOrStress, CDbl(props.Item(5).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(6).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitMolarHeatCapacity, CDbl(props.Item(6).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(7).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(7).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(8).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(8).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(9).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(9).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(10).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(10).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(11).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(11).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)
            RowCounter = RowCounter + 1
            lRows(RowCounter).SubSectionType = lSubSection(ultimaSubSezione).SubSectionType
            lRows(RowCounter).RowText = props.Item(12).Name
            lRows(RowCounter).RowValue = uom.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearExpansivity, CDbl(props.Item(12).Value))

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The part is closed unsaved and set to Nothing here so that the Finally, which closes
            ' it only when it is not Nothing, does not close it a second time. Focus returns to
            ' this form and the assembly is made active again.
            If EditFlag Then
                Me.Focus()
                partDoc.Close(False)
                partDoc = Nothing
                asmDoc.Activate()
            End If

            ' On full success this is the last row; after an error the Catch keeps the rows written
            ' so far.
            lRowsLastIndex = RowCounter
        Catch ex As Exception
            ' As in the form-value builder, UBound(lRows) - 1 leaves out the free last slot, which
            ' may hold a half-written row.
            lRowsLastIndex = UBound(lRows) - 1
            MsgBox(ex.Message)
        Finally
            ' Runs on every exit path, including the early Exit Sub and exceptions: a part opened
            ' above and not yet closed is closed unsaved and the assembly is active again, and all
            ' COM references held by this method are dropped.
            If partDoc IsNot Nothing Then
                ' asmDoc is always set when partDoc is, since both are assigned in the same
                ' edit-mode block, so Activate has a document to act on.
                partDoc.Close(False)
                asmDoc.Activate()
            End If
            partDoc = Nothing
            asmDoc = Nothing
            uom = Nothing
            props = Nothing
            doc = Nothing
            app = Nothing
        End Try
    End Sub


    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure, _
                                             ByRef lRows() As SEERReportClass.RowStructure, _
                                             ByVal lRowsStartIndex As Integer, _
                                            ByRef lRowsLastIndex As Integer)


    End Sub
#End Region

End Class
End Namespace
