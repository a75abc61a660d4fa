' Fills the SELColumnParameters list control with a read-out of the current column section, one
' row per value, and the name and value columns are rebuilt on every pass.
' buildSELColumnParameters drives the whole pass: it clears the list, adds the section type and
' length rows, and calls one shape-specific builder chosen by mColumns.Sections.SectionType. It
' then adds the computed moment of inertia, centre of gravity and bending section modulus rows.
' The shape builders add their rows to the same list and, for circular and square sections, pick
' the preview image in PictureBox2 from the Hole flag. Distances are formatted in the units of the
' running Solid Edge application's active document, so each method attaches to that application
' with GetObject.
Imports SolidEdge.Framework.Interop

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole parameter list from mColumns.Sections. It must run before any shape
    ''' builder, because it creates the value column whose handle they all write into. Any exception
    ''' stops the remaining rows, but the Finally block still sizes the columns.
    ''' </summary>
    Private Sub buildSELColumnParameters()
        Dim Item As Object
        Dim ThemeCookie As Integer
        Dim RowData As Object
        Dim dHeight As Object
        Dim SectionType As Object
        Dim oApplication As SolidEdge.Framework.Interop.Application
        Dim activeDocmnt As SolidEdgeDocument

        Try
            ' GetObject runs inside the Try, so if Solid Edge is not running the exception is
            ' caught while oApplication is still Nothing, and the Catch block then shows no
            ' message.
            oApplication = GetObject(Class:="SolidEdge.Application")
            activeDocmnt = oApplication.ActiveDocument

            If Not IsNothing(activeDocmnt) Then
                activeDocmnt = oApplication.ActiveDocument
            End If

            ' Columns and items are both deleted before being added again, so calling this method
            ' again does not stack duplicate columns or rows.
            SELColumnParameters.DeleteAllColumns()

            'Define Column 1 First Column. Parameter
            ThemeCookie = 8
            ' The column handles are kept in the form-level hCol array. Every SetItem call in this
            ' file writes into hCol(2), and the parameter names come from the text given to
            ' InsertItem.
            hCol(1) = SELColumnParameters.InsertColumn(0, SELColumnParameters_Heading1, 8198, SELColumnParameters_Width1, 0, 0, 0, ThemeCookie, RowData)

            'Define Column 2 is parameter value. 
            ThemeCookie = 0
            hCol(2) = SELColumnParameters.InsertColumn(1, SELColumnParameters_Heading2, 8198, SELColumnParameters_Width2, 0, 0, 0, ThemeCookie, RowData)

            ThemeCookie = 8
            'clear all rows from last visit
            SELColumnParameters.DeleteAllItems()

            SectionType = mColumns.Sections.SectionType

            ' The last argument of InsertItem is repeated as the last argument of the matching
            ' SetItem call. The shared rows use 1, 2 and 102 to 107, and the shape builders use
            ' their own ranges (11 to 13, 21, 31 to 33).
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 1)

            'set section type
            ThemeCookie = 6157
            ' EditFlag changes only the fourth SetItem argument (8 when editing, 0 otherwise). The
            ' raw SectionType value is passed next to the display text strSectionType.
            If EditFlag = True Then
                SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, strSectionType, 0, 0, "", 0, 0, 2,
                                           SectionType, 1)
            Else
                SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, strSectionType, 0, 0, "", 0, 0, 2,
                                           SectionType, 1)
            End If

            'add length
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.ColumnLength)
            ' The length is passed through the document's UnitsOfMeasure.FormatUnit as a distance,
            ' so it is shown in the active document's unit system rather than as a raw number.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 2)
            ThemeCookie = 2061
            ' Unlike the section type row, this value row is written with the same arguments
            ' whether or not EditFlag is set.
            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 2)
            ' Each case adds its own rows between the length row and the computed-property rows.
            ' Hexagonal, triangular, trapezoidal and the three beam cases set the preview image
            ' here, while the circular and square builders choose theirs from the Hole flag.
            Select Case mColumns.Sections.SectionType
                Case ColumnSections.eSectionTpe.Circular
                    buildCircularSection()
                Case ColumnSections.eSectionTpe.Hexagonal
                    PictureBox2.Image = ImageList1.Images(2)
                    buildHexagonalSection()
                Case ColumnSections.eSectionTpe.Square
                    buildSquareSection()
                Case ColumnSections.eSectionTpe.Rectangular
                    buildRectangularSection()
                Case ColumnSections.eSectionTpe.Triangular
                    PictureBox2.Image = ImageList1.Images(7)
                    buildTriangularSection()
                Case ColumnSections.eSectionTpe.Trapezoidal
                    PictureBox2.Image = ImageList1.Images(8)
                    buildTrapezoidalSection()
                ' The I-beam, L-beam and C-channel cases share buildILCSection and differ here
                ' only in the preview image they show.
                Case ColumnSections.eSectionTpe.I_Beam
                    PictureBox2.Image = ImageList1.Images(9)
                    buildILCSection()
                Case ColumnSections.eSectionTpe.L_Beam
                    PictureBox2.Image = ImageList1.Images(10)
                    buildILCSection()
                Case ColumnSections.eSectionTpe.C_Channel
                    PictureBox2.Image = ImageList1.Images(11)
                    buildILCSection()
            End Select

            'Moment of Inertia XX
            dHeight = regionalObj.FormatNumber(mColumns.Sections.MomentOfInertia_XX, "") & " " & strUnitMomentOfInertia
            ' Moment of inertia is not a plain distance, so it goes through
            ' regionalObj.FormatNumber with the strUnitMomentOfInertia label appended instead of
            ' through FormatUnit.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_MomentOfInertiaXX, 0, 0, 0, 0, "", 0, 0, 0, 0, 102)
            ThemeCookie = 2061

            ' All six computed-property rows pass 8 as the fourth argument and 0 as the twelfth,
            ' whatever EditFlag is, unlike the section and length rows above.
            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 102)

            'Moment of Inertia YY
            dHeight = regionalObj.FormatNumber(mColumns.Sections.MomentOfInertia_YY, "") & " " & strUnitMomentOfInertia
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_MomentOfInertiaYY, 0, 0, 0, 0, "", 0, 0, 0, 0, 103)
            ThemeCookie = 2061

            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 103)

            'Centre of Gravity XX
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.CentreOfGravity_XX)
            ' Centre of gravity is a distance, so it uses the document's FormatUnit like the
            ' length and shape dimensions.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_CentreOfGravityXX, 0, 0, 0, 0, "", 0, 0, 0, 0, 104)
            ThemeCookie = 2061

            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 104)

            'Centre of Gravity YY
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.CentreOfGravity_YY)
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_CentreOfGravityYY, 0, 0, 0, 0, "", 0, 0, 0, 0, 105)
            ThemeCookie = 2061

            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 105)

            'Bending Section Modulus XX
            dHeight = regionalObj.FormatNumber(mColumns.Sections.BendingSectionModulus_XX, "") & " " & strUnitBendingSectionModulus
            ' The section modulus rows follow the inertia pattern: a regional number plus the
            ' strUnitBendingSectionModulus label.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_BendingSectionModulusXX, 0, 0, 0, 0, "", 0, 0, 0, 0, 106)
            ThemeCookie = 2061

            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 106)

            'Bending Section Modulus YY
            dHeight = regionalObj.FormatNumber(mColumns.Sections.BendingSectionModulus_YY, "") & " " & strUnitBendingSectionModulus
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_BendingSectionModulusYY, 0, 0, 0, 0, "", 0, 0, 0, 0, 107)
            ThemeCookie = 2061

            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, dHeight, 0, 0, "", 0, 0, 0,
                                           0, 107)

        Catch ex As Exception
            ' The error message is shown only when an application was obtained and it has alerts
            ' enabled. Otherwise failures are silent and the list is left as far as it got.
            If oApplication IsNot Nothing AndAlso oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' This runs even after an error, so a partly built list is still sized to its content
            ' and set to single-row selection.
            SELColumnParameters.BestFitAllColumns()
            SELColumnParameters.SingleRowSelection = True
            SELColumnParameters.SetDirtyCellFontType(1)
            'Prime members for later release. 
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds the circular rows: the outside diameter, a hole row, and the inside diameter only when
    ''' Hole is set. The list has two or three rows from here.
    ''' </summary>
    Private Sub buildCircularSection()
        Dim Item As Object
        Dim dHeight As Object
        Dim ThemeCookie As Integer
        ' GetObject and ActiveDocument run before the Try, so a failure there reaches the caller's
        ' Catch rather than this one. A failure inside the Try is handled here, and the caller
        ' then goes on to add the computed-property rows.
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(Class:="SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument

        Try
            If Not IsNothing(activeDocmnt) Then
                activeDocmnt = oApplication.ActiveDocument
            End If

            'Dia.
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.OutsideDiameter)
            ' The shape builders rely on hCol(2) already being set by buildSELColumnParameters.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELCircular_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 11)

            ThemeCookie = 6157
            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 11)

            'Hole option
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_Hole, 0, 0, 0, 0, "", 0, 0, 0, 0, 12)

            ThemeCookie = 6157

            ' Hole picks both the image (index 0 with a hole, 1 without) and whether the
            ' inside-diameter row exists.
            If mColumns.Sections.Hole = True Then
                PictureBox2.Image = ImageList1.Images(0)

                ' The hole row carries no text value. Its state is set by the fourth argument: 12
                ' or 4 when Hole is set, 8 or 0 when it is not, with EditFlag choosing the first
                ' of each pair.
                If EditFlag = True Then
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 12, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 12)
                Else
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 4, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 12)
                End If

                'Inside diameter when there is a hole
                dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.InsideDiameter)
                Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELCircular_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 13)

                ThemeCookie = 6157
                SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 13)
            Else
                'round bar option
                PictureBox2.Image = ImageList1.Images(1)

                If EditFlag = True Then
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 12)
                Else
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 12)
                End If
            End If

        Catch ex As Exception
            ' oApplication can be used without a null check because GetObject already ran without
            ' throwing before this Try began.
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            'Prime members for later release. 
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The hexagonal section adds one row, its height, with id 21, and the caller has already set
    ''' the image.
    ''' </summary>
    Private Sub buildHexagonalSection()
        Dim Item As Object
        Dim dHeight As Object
        Dim ThemeCookie As Integer
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(Class:="SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument

        Try
            If Not IsNothing(activeDocmnt) Then
                activeDocmnt = oApplication.ActiveDocument
            End If

            'Height
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.Height)
            ' The height is formatted as a document distance, as the other shape dimensions are.
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELHexagonal_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 21)

            ThemeCookie = 6157
            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 21)
        Catch ex As Exception
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            'Prime members for later release. 
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors buildCircularSection: a width row and a hole row, then a slot width row only when
    ''' Hole is set, with images 3 and 4 instead of 0 and 1.
    ''' </summary>
    Private Sub buildSquareSection()
        Dim Item As Object
        Dim dHeight As Object
        Dim ThemeCookie As Integer
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(Class:="SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument

        Try
            If Not IsNothing(activeDocmnt) Then
                activeDocmnt = oApplication.ActiveDocument
            End If

            'Width
            dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.Width)
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELSquare_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 31)

            ThemeCookie = 6157
            SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 31)


            'Hole option
            Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELColumnParameters_Hole, 0, 0, 0, 0, "", 0, 0, 0, 0, 32)

            ThemeCookie = 6157

            ' With Hole set, the list gains the SlotWidth row (id 33). Without it, the hole row
            ' stays alone and the full-bar image is shown.
            If mColumns.Sections.Hole = True Then
                PictureBox2.Image = ImageList1.Images(3)
                ' The same EditFlag pairs as the circular hole row apply: 12 or 4 with a hole, 8
                ' or 0 without.
                If EditFlag = True Then
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 12, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 32)
                Else
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 4, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 32)
                End If

                'Slot width when there is a hole
                dHeight = activeDocmnt.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, mColumns.Sections.SlotWidth)
                Item = SELColumnParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELSquare_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 33)

                ThemeCookie = 6157
                SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, dHeight, 0, 0, "", 0, 0, 1,
                                           0, 33)
            Else
                'full bar option
                PictureBox2.Image = ImageList1.Images(4)
                If EditFlag = True Then
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 8, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 32)
                Else
                    SELColumnParameters.SetItem(Item, hCol(2), ThemeCookie, 0, 0, 0, 0, 0, "", 0, 0, 10,
                                           0, 32)
                End If
            End If

        Catch ex As Exception
            ' As in the other shape builders, an error here is reported only when alerts are on,
            ' and the caller continues with its remaining rows.
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            'Prime members for later release. 
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try

    End Sub

End Class
End Namespace
