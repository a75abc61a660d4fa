' Fills the SELColumnParameters list with one row per dimension of the current column section,
' with a separate builder for each section shape. Each builder attaches to the running Solid Edge
' instance and takes its active document. It formats each dimension stored in mColumns.Sections
' through that document's units of measure, inserts a captioned row and writes the formatted text
' into the hCol(2) column. Within a builder, each row uses one number as the last argument of both
' InsertItem and SetItem: 41–45 for rectangular, 51–52 for triangular, 61–63 for trapezoidal, and
' 71 upward in buildILCSection. Errors raised inside a builder produce strErrorGeneral only when
' Solid Edge alerts are on.
Option Strict Off
Option Explicit On

Imports SELISTCTRLXLib
Imports SolidEdge.Framework.Interop
Imports VB = Microsoft.VisualBasic

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds Width and Height rows (keys 41 and 42) and a hole row (key 43). The hole row's SetItem
    ''' arguments and the PictureBox2 image depend on Sections.Hole and EditFlag. Slot width and
    ''' slot height rows (keys 44 and 45) are added only when Hole is True, so the list gets five
    ''' rows with a hole and three without.
    ''' </summary>
    Private Sub buildRectangularSection()

        Dim item1 As Object
        Dim subItemIndex As Integer = 0
        Dim value As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' GetObject with no path attaches to an already running Solid Edge. This call sits before
        ' the Try, so an error from it leaves the method instead of reaching the message box in
        ' the Catch.
        Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'set the application document
        Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Try

            If Not IsNothing(Document) Then
                'set the application document
                Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If

            ' FormatUnit turns the stored width into display text in the active document's units.
            ' If no document is open, Document is Nothing, so this call throws and the Catch
            ' handles it.
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            ' The last argument, 41, is passed again as the last argument of the matching SetItem.
            ' Keep the two numbers equal when adding or reordering rows.
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELRectangular_Row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 41)
            subItemIndex = 6157
            ' Writes the formatted text into the hCol(2) cell of the new row. Dimension rows pass
            ' 1 as the third-from-last argument, while the hole row passes 10.
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 41)

            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELRectangular_Row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 42)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 42)

            ' The hole row receives no formatted value. Its SetItem calls differ only in the
            ' numeric argument chosen below from Hole and EditFlag.
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELColumnParameters_Hole, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 43)
            subItemIndex = 6157
            'this flag determines which image is displayed in the parameter dialog box
            If mColumns.Sections.Hole Then
                ' The picture follows the hole flag: image 5 when the section has a hole, image 6
                ' when it does not.
                PictureBox2.Image = ImageList1.Images.Item(5)
                ' With a hole, the argument is 12 when editing and 4 otherwise. Without a hole it
                ' is 8 and 0. So editing adds 8 and a hole adds 4; for example, Hole True with
                ' EditFlag True gives 4 + 8 = 12.
                If EditFlag Then
                    SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 12, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 10, 0, 43)
                Else
                    SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 10, 0, 43)
                End If

                ' The slot rows are only reached in the hole branch. Turning Hole off leaves only
                ' keys 41–43 in the list.
                value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotWidth)
                item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELRectangular_Row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 44)
                subItemIndex = 6157
                SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 44)

                value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotHeight)
                item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELRectangular_Row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 45)
                subItemIndex = 6157
                SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 45)

            Else
                PictureBox2.Image = ImageList1.Images.Item(6)
                If EditFlag Then
                    SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 8, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 10, 0, 43)
                Else
                    SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 10, 0, 43)
                End If
            End If

        Catch ex As Exception
            ' When DisplayAlerts is False, the exception is dropped without any message. The rows
            ' already inserted before the failure stay in the list.
            If Application.DisplayAlerts Then
                MsgBox(strErrorGeneral, vbInformation + vbOKOnly, Text)
            End If
        Finally
            ' Clears the COM references on every path, including after an error, so no reference
            ' is held past this method.
            Application = Nothing
            Document = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Adds two rows, Width (key 51) and Height (key 52), using the same attach-format-insert steps
    ''' as the rectangular builder, with no hole or image handling.
    ''' </summary>
    Private Sub buildTriangularSection()

        Dim item1 As Object
        Dim subItemIndex As Integer = 0
        Dim value As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'set the application document
        Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Try

            If Not IsNothing(Document) Then
                'set the application document
                Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If

            ' A missing active document makes this first FormatUnit call throw, so no triangular
            ' rows are inserted in that case.
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELTriangular_Row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 51)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 51)

            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELTriangular_Row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 52)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 52)

        Catch ex As Exception
            If Application.DisplayAlerts Then
                MsgBox(strErrorGeneral, vbInformation + vbOKOnly, Text)
            End If
        Finally
            Application = Nothing
            Document = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Adds Width, TopWidth and Height rows with keys 61, 62 and 63.
    ''' </summary>
    Private Sub buildTrapezoidalSection()

        Dim item1 As Object
        Dim subItemIndex As Integer = 0
        Dim value As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'set the application document
        Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Try

            If Not IsNothing(Document) Then
                'set the application document
                Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If

            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELTrapezoidal_Row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 61)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 61)

            ' TopWidth is read only by this builder and by buildILCSection's I_Beam branch.
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELTrapezoidal_Row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 62)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 62)

            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            ' The Height row reuses the SELTriangular_Row2 caption, the same one
            ' buildTriangularSection uses for its Height row.
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELTriangular_Row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 63)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 63)

        Catch ex As Exception
            If Application.DisplayAlerts Then
                MsgBox(strErrorGeneral, vbInformation + vbOKOnly, Text)
            End If
        Finally
            Application = Nothing
            Document = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Adds width, depth, flange thickness and web thickness rows for every section type this
    ''' builder is called for. A top width row is inserted between depth and flange thickness only
    ''' when SectionType is I_Beam.
    ''' </summary>
    Private Sub buildILCSection()

        Dim item1 As Object
        Dim subItemIndex As Integer = 0
        Dim value As Object
        ' j is a late-bound Object, so j + 1 is evaluated at run time under Option Strict Off.
        Dim j As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'set the application document
        Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Try

            If Not IsNothing(Document) Then
                'set the application document
                Document = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If

            ' j is the row key and goes up by one after each row. For I_Beam the keys are width
            ' 71, depth 72, top width 73, flange 74 and web 75. For any other type they are 71,
            ' 72, 73 and 74, because the top width block is skipped.
            j = 71

            'width
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEL_ILCBeam_Row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, j)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, j)

            'depth
            j = j + 1
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEL_ILCBeam_Row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, j)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, j)

            'top width
            j = j + 1
            ' j is incremented inside this block, so it grows only when the top width row is
            ' added. The flange row then always gets the next unused key.
            If mColumns.Sections.SectionType = ColumnSections.eSectionTpe.I_Beam Then
                value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)
                item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEL_ILCBeam_Row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, j)
                subItemIndex = 6157
                SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, j)
                j = j + 1
            End If

            'flange thickness
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.FlangeThickness)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEL_ILCBeam_Row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, j)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, j)

            'Web thickness - I beam column
            j = j + 1
            ' The web thickness row is added for every type this builder handles, not only I_Beam;
            ' its key is 75 or 74 depending on the branch above.
            value = Document.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.WebThickness)
            item1 = SELColumnParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEL_ILCBeam_Row5, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, j)
            subItemIndex = 6157
            SELColumnParameters.SetItem(item1, hCol(2), subItemIndex, 0, 0, value, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, j)

        Catch ex As Exception
            ' As in the other builders, alerts decide whether the user sees strErrorGeneral, and
            ' any rows inserted before the error remain.
            If Application.DisplayAlerts Then
                MsgBox(strErrorGeneral, vbInformation + vbOKOnly, Text)
            End If
        Finally
            Application = Nothing
            Document = Nothing
        End Try

    End Sub

End Class
End Namespace
