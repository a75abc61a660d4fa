' Builds the fourth tab of the spur gear form, which shows span measurements, chordal dimensions
' and, when requested, backlash tolerances and results. Values come from module-level fields in
' SpurGear. Lengths and angles are formatted through the units of measure of the active Solid Edge
' document, which is found with GetObject on each call. Add_TabPages creates the group boxes, list
' views and the tolerance grid in a fixed order, reusing the form-level group and item fields for
' each list, sets the BCLS flag, and then calls BacklashCalculations once the backlash controls
' exist. The CellBeginEdit handler reloads the stored tolerance into a grid cell and strips its
' unit text so the user edits a bare number.
Option Strict Off
Option Explicit On

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form
#Region "Form Variables"
    'add tab controls
    Private Sub Add_TabPages()
        ' The running Solid Edge instance is looked up here, before the Try, so if no instance is
        ' running or no document is active, the error reaches the caller instead of being
        ' swallowed below.
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
        ' Every exception raised inside this block is caught and discarded, so the form keeps
        ' whatever controls were added before the failure.
        Try
            ' The whole tab is built only when AdvancedCalculations is 0; for any other value this
            ' method changes nothing except looking up the document.
            If SpurGear.Guide.AdvancedCalculations = 0 Then

                Me.SuspendLayout()
                ' Font-based autoscaling with a 6x13 base is set so the fixed pixel positions and
                ' sizes used below scale with the form font.
                Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
                Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font

                Dim BColor As Color = Me.BackColor
                ' Weighted sum of the form background's red, green and blue channels, giving a
                ' value from 0 to 255. For example, a background of (64, 64, 64) gives 0.299*64 +
                ' 0.587*64 + 0.114*64 = 64, which is below 128, so the background counts as dark.
                ' In that case, row text below is forced to black so it stays readable on the
                ' light grey (232) list backgrounds.
                Dim Luminance As Double = (0.299 * BColor.R + 0.587 * BColor.G + 0.114 * BColor.B)

                'Insert a new tabpage for span and chordal dimensions.
                If TabControl1.TabPages.Count < 4 Then
                    ' The tab title joins the section labels with "/"; the backlash label is
                    ' appended only for a spur gear with backlash calculation selected. Every
                    ' other combination gets the two-part title.
                    If SpurGear.Guide.GearType = enumGearType.Spur Then
                        If SpurGear.BacklashCal = True Then
                            TabControl1.TabPages.Add(lblAC_SpanMeasurement & "/" & lblAC_ChordalDimensions & "/" & lblAC_BacklashCalculations)
                        Else
                            TabControl1.TabPages.Add(lblAC_SpanMeasurement & "/" & lblAC_ChordalDimensions)
                        End If
                    Else
                        TabControl1.TabPages.Add(lblAC_SpanMeasurement & "/" & lblAC_ChordalDimensions)
                    End If
                End If

                'Create group box for span measurement
                Dim GBSpanMeasurement As New GroupBox
                GBSpanMeasurement.Text = lblAC_SpanMeasurement
                GBSpanMeasurement.Location = New Point(10, 10)
                GBSpanMeasurement.Size = New Size(285, 235)
                ' Index 3 is the fourth page, the one the block above adds when the control has
                ' three pages.
                TabControl1.TabPages(3).Controls.Add(GBSpanMeasurement)

                ' ListViewGroup1/2 and ListViewItem1-5 are form-level fields that are reused for
                ' all three list views. Each section creates new instances before filling its own
                ' list, so after this method they refer to the backlash output rows, not the span
                ' rows.
                ListViewGroup1 = New ListViewGroup(modIOVariables.PMCPinion, HorizontalAlignment.Left)
                ListViewGroup2 = New ListViewGroup(modIOVariables.PMCGear, HorizontalAlignment.Left)
                ' Each span row has the tooth count, indented by four spaces, and the span length.
                ' The length is divided by 1000 so a millimetre value becomes metres for
                ' FormatUnit (unit type 1, 4 decimals); for example, 23.5 becomes 0.0235 before
                ' formatting.
                ListViewItem1 = New ListViewItem(New String() {"    " & SpurGear.PinionZm1, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionSm1 / 1000, 4)}, -1)
                ' UseItemStyleForSubItems must be False, or the per-subitem ForeColor assignments
                ' would be ignored in favour of the item style.
                If Luminance < 128 Then
                    ListViewItem1.UseItemStyleForSubItems = False
                    ListViewItem1.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem1.SubItems.Item(1).ForeColor = Color.Black
                End If
                ListViewItem2 = New ListViewItem(New String() {"    " & SpurGear.PinionZm2, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionSm2 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem2.UseItemStyleForSubItems = False
                    ListViewItem2.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem2.SubItems.Item(1).ForeColor = Color.Black
                End If
                ListViewItem3 = New ListViewItem(New String() {"    " & SpurGear.GearZm1, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearSm1 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem3.UseItemStyleForSubItems = False
                    ListViewItem3.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem3.SubItems.Item(1).ForeColor = Color.Black
                End If
                ListViewItem4 = New ListViewItem(New String() {"    " & SpurGear.GearZm2, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearSm2 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem4.UseItemStyleForSubItems = False
                    ListViewItem4.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem4.SubItems.Item(1).ForeColor = Color.Black
                End If

                'Add span listview
                LVSpan = New ListView()
                ColSpanNoOfTeeth = New ColumnHeader()
                ColSpanMsrt = New ColumnHeader()
                ' The fixed light grey list background is why the text is forced to black on dark
                ' themes: the list does not follow the form colour.
                LVSpan.BackColor = Color.FromArgb(232, 232, 232)
                LVSpan.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColSpanNoOfTeeth, ColSpanMsrt})

                ' A spur gear gets two groups, with pinion rows 1-2 and gear rows 3-4. Other gear
                ' types get only the pinion group, and items 3 and 4 are built but never added to
                ' the list.
                If SpurGear.Guide.GearType = enumGearType.Spur Then
                    ListViewGroup1.Header = modIOVariables.PMCPinion
                    ListViewGroup1.Name = "LVgrpPinion"
                    ListViewGroup2.Header = modIOVariables.PMCGear
                    ListViewGroup2.Name = "LVgrpGear"
                    LVSpan.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})

                    ListViewItem1.Group = ListViewGroup1
                    ListViewItem1.StateImageIndex = 0
                    ListViewItem2.Group = ListViewGroup1
                    ListViewItem3.Group = ListViewGroup2
                    ListViewItem4.Group = ListViewGroup2
                    LVSpan.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})

                Else
                    ListViewGroup1.Header = modIOVariables.PMCPinion
                    ListViewGroup1.Name = "LVgrpPinion"
                    LVSpan.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})

                    ListViewItem1.Group = ListViewGroup1
                    ListViewItem1.StateImageIndex = 0
                    ListViewItem2.Group = ListViewGroup1
                    LVSpan.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
                End If

                ' The layout values set here are provisional; the block at the end of the method
                ' resets the list and group box sizes according to gear type.
                LVSpan.Location = New System.Drawing.Point(13, 20)
                LVSpan.Name = "ListView1"
                LVSpan.Size = New System.Drawing.Size(260, 200)
                LVSpan.HeaderStyle = ColumnHeaderStyle.Nonclickable
                LVSpan.UseCompatibleStateImageBehavior = False
                LVSpan.View = System.Windows.Forms.View.Details
                LVSpan.MultiSelect = False 'To avoid multi selection
                ColSpanNoOfTeeth.Text = lblAC_SpanNoOfTeeth
                ColSpanNoOfTeeth.Width = 106
                ColSpanMsrt.Text = lblAC_SpanMeasurement
                ColSpanMsrt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                ColSpanMsrt.Width = 147

                Dim i As Integer
                ' A width of -2 makes each column fit its header and contents, with the last
                ' column filling the remaining space. This replaces the fixed widths assigned just
                ' above.
                For i = 0 To LVSpan.Columns.Count - 1
                    LVSpan.Columns.Item(i).Width = -2
                Next i

                GBSpanMeasurement.Controls.Add(LVSpan)
                GBSpanMeasurement.FlatStyle = System.Windows.Forms.FlatStyle.System

                'Create group box for chordal dimensions
                Dim GBChordalDimensions As New GroupBox
                GBChordalDimensions.Text = lblAC_ChordalDimensions
                GBChordalDimensions.Location = New Point(300, 10)
                GBChordalDimensions.Size = New Size(365, 235)
                TabControl1.TabPages(3).Controls.Add(GBChordalDimensions)

                ' ListViewGroup1 and ListViewItem1-4 are overwritten here; the span list keeps the
                ' earlier instances because it already holds references to them.
                ListViewGroup1 = New ListViewGroup(lblAC_ChordalDimensions, HorizontalAlignment.Left)
                ' Chordal rows use three columns: label, pinion value and gear value, with each
                ' length converted from millimetres to metres as in the span rows.
                ListViewItem1 = New ListViewItem(New String() {lblAC_NormalCircularToothThickness, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.NCTH1 / 1000, 4), swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.NCTH2 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem1.UseItemStyleForSubItems = False
                    ListViewItem1.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem1.SubItems.Item(1).ForeColor = Color.Black
                    ListViewItem1.SubItems.Item(2).ForeColor = Color.Black
                End If
                ' Equivalent tooth numbers are placed in the row without unit formatting; Option
                ' Strict Off lets them convert implicitly into the string array.
                ListViewItem2 = New ListViewItem(New String() {lblAC_TeethNoOfEquivalentSpurGear, SpurGear.TNOESG1, SpurGear.TNOESG2}, -1)
                If Luminance < 128 Then
                    ListViewItem2.UseItemStyleForSubItems = False
                    ListViewItem2.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem2.SubItems.Item(1).ForeColor = Color.Black
                    ListViewItem2.SubItems.Item(2).ForeColor = Color.Black
                End If
                ' The half tooth angle is held in degrees and converted to radians for FormatUnit
                ' unit type 2. For example, 1.5 degrees becomes 1.5 * pi / 180, about 0.02618,
                ' before formatting.
                ListViewItem3 = New ListViewItem(New String() {lblAC_HalfOfToothAngleOnPitchCircle, swDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.HOTAOPC1 * Math.PI / 180.0, 4), swDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.HOTAOPC2 * Math.PI / 180.0, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem3.UseItemStyleForSubItems = False
                    ListViewItem3.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem3.SubItems.Item(1).ForeColor = Color.Black
                    ListViewItem3.SubItems.Item(2).ForeColor = Color.Black
                End If
                ListViewItem4 = New ListViewItem(New String() {lblAC_ChordalThickness, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordaT1 / 1000, 4), swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordaT2 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem4.UseItemStyleForSubItems = False
                    ListViewItem4.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem4.SubItems.Item(1).ForeColor = Color.Black
                    ListViewItem4.SubItems.Item(2).ForeColor = Color.Black
                End If
                ListViewItem5 = New ListViewItem(New String() {lblAC_ChordalAddendum, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalAddendum1 / 1000, 4), swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalAddendum2 / 1000, 4)}, -1)
                If Luminance < 128 Then
                    ListViewItem5.UseItemStyleForSubItems = False
                    ListViewItem5.SubItems.Item(0).ForeColor = Color.Black
                    ListViewItem5.SubItems.Item(1).ForeColor = Color.Black
                    ListViewItem5.SubItems.Item(2).ForeColor = Color.Black
                End If

                'Add listview for chordal dimensions
                LVChordalDim = New ListView()
                ColNAme = New ColumnHeader()
                colPinion = New ColumnHeader()
                colGear = New ColumnHeader()
                LVChordalDim.BackColor = Color.FromArgb(232, 232, 232)
                ' The three columns line up with the three strings in each chordal row: label,
                ' pinion and gear.
                LVChordalDim.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColNAme, colPinion, colGear})
                ListViewGroup1.Header = lblAC_ChordalDimensions
                ListViewGroup1.Name = "LVgrpCorDia"
                LVChordalDim.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
                ListViewItem1.Group = ListViewGroup1
                ListViewItem2.Group = ListViewGroup1
                ListViewItem3.Group = ListViewGroup1
                ListViewItem4.Group = ListViewGroup1
                ListViewItem5.Group = ListViewGroup1
                LVChordalDim.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5})
                LVChordalDim.Location = New System.Drawing.Point(13, 20)
                LVChordalDim.Name = "ListView1"
                LVChordalDim.Size = New System.Drawing.Size(340, 200)
                LVChordalDim.HeaderStyle = ColumnHeaderStyle.Nonclickable
                LVChordalDim.UseCompatibleStateImageBehavior = False
                LVChordalDim.View = System.Windows.Forms.View.Details
                LVChordalDim.MultiSelect = False 'To avoid multi selection
                ColNAme.Text = SEList1_header1
                ColNAme.Width = 176
                colPinion.Text = modIOVariables.PMCPinion
                colPinion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                colPinion.Width = 72

                ' For a spur gear the third column is headed as the gear; for other gear types it
                ' uses the gear cavity label, matching the single pinion group in the span list.
                If SpurGear.Guide.GearType = enumGearType.Spur Then
                    colGear.Text = modIOVariables.PMCGear
                Else
                    colGear.Text = lblAC_GearCavity
                End If

                colGear.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                colGear.Width = 70

                Dim j As Integer
                ' The same -2 autosize as in the span list replaces the fixed widths 176/72/70 set
                ' above.
                For j = 0 To LVChordalDim.Columns.Count - 1
                    LVChordalDim.Columns.Item(j).Width = -2
                Next

                GBChordalDimensions.Controls.Add(LVChordalDim)
                GBChordalDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System

                'Create group box for backlash calculations
                Dim GBBacklashCalculations As New GroupBox

                ' The BCLS flag is set on both branches, so after this method it always shows
                ' whether the backlash section was built.
                If SpurGear.BacklashCal = True Then
                    BCLS = True  'Backlash calculation was selected
                    GBBacklashCalculations.Text = lblAC_BacklashCalculations
                    ' Placed at y=250, below the span and chordal boxes, which end at y=245 for a
                    ' spur gear.
                    GBBacklashCalculations.Location = New Point(10, 250)
                    GBBacklashCalculations.Size = New Size(655, 180)
                    TabControl1.TabPages(3).Controls.Add(GBBacklashCalculations)

                    'INPUT
                    Dim GBInput As New GroupBox
                    GBInput.Text = lblAC_Input
                    GBInput.Location = New Point(10, 20)
                    GBInput.Size = New Size(390, 155)
                    GBBacklashCalculations.Controls.Add(GBInput)

                    'create cells
                    Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
                    Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
                    Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
                    Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
                    Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
                    DGVBacklashInputs = New System.Windows.Forms.DataGridView
                    ColName1 = New DataGridViewTextBoxColumn
                    ColUpperTolerance = New DataGridViewTextBoxColumn
                    ColLowerTolerance = New DataGridViewTextBoxColumn
                    ' BeginInit lets the grid defer layout and validation while its columns, rows
                    ' and styles are configured below.
                    DirectCast(Me.DGVBacklashInputs, System.ComponentModel.ISupportInitialize).BeginInit()

                    DGVBacklashInputs.AllowUserToAddRows = False
                    DGVBacklashInputs.AllowUserToDeleteRows = False
                    DGVBacklashInputs.AllowUserToResizeColumns = False
                    DGVBacklashInputs.AllowUserToResizeRows = False
                    DGVBacklashInputs.ColumnHeadersHeight = 20
                    DGVBacklashInputs.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    ' Column order defines the cell addressing used below and in the edit handler:
                    ' column 0 holds the label, column 1 the upper tolerance and column 2 the
                    ' lower tolerance.
                    DGVBacklashInputs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {ColName1, ColUpperTolerance, ColLowerTolerance})
                    DGVBacklashInputs.Cursor = System.Windows.Forms.Cursors.Default
                    DGVBacklashInputs.Location = New System.Drawing.Point(10, 20)
                    DGVBacklashInputs.Name = "DGVBacklashInputs"
                    DGVBacklashInputs.RowHeadersVisible = False
                    DGVBacklashInputs.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                    DGVBacklashInputs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
                    DGVBacklashInputs.Size = New System.Drawing.Size(370, 120)
                    DGVBacklashInputs.ColumnHeadersHeight = 20
                    DGVBacklashInputs.MultiSelect = False
                    DGVBacklashInputs.BackgroundColor = Color.FromArgb(232, 232, 232)

                    'Column1
                    ColName1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                    ColName1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    ColName1.HeaderText = SEList1_header1
                    ColNAme.Name = "ColName"
                    ' Header visual styles must be off for the custom header ForeColor to take
                    ' effect. On a dark background the headers get white text, while the body
                    ' cells are forced to black further down.
                    If Luminance < 128 Then
                        DGVBacklashInputs.EnableHeadersVisualStyles = False
                        DGVBacklashInputs.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                    End If

                    'Column2
                    ColUpperTolerance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    ColUpperTolerance.HeaderText = lblAC_UpperTolerance
                    ColUpperTolerance.Name = "ColUpperTolerance"
                    'Column3
                    ColLowerTolerance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    ColLowerTolerance.HeaderText = lblAC_LowerTolerance
                    ColLowerTolerance.Name = "ColLowerTolerance"

                    ' Exactly three rows are created: row 0 is the center distance, row 1 the
                    ' pinion tooth thickness and row 2 the gear tooth thickness. The edit handler
                    ' relies on this row order.
                    DGVBacklashInputs.Rows.Add()
                    DGVBacklashInputs.Rows.Add()
                    DGVBacklashInputs.Rows.Add()

                    ' The label column is read-only, so only the tolerance cells in columns 1 and
                    ' 2 can start an edit.
                    DGVBacklashInputs.Columns(0).ReadOnly = True
                    DGVBacklashInputs(0, 0).Value = lblAC_CenterDistanceTolerance
                    DGVBacklashInputs(0, 1).Value = lblAC_ToothThicknessForPinion
                    DGVBacklashInputs(0, 2).Value = lblAC_ToothThicknessForGear

                    DGVBacklashInputs.Columns(0).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                    DGVBacklashInputs.Columns(0).DefaultCellStyle.BackColor = Color.FromArgb(232, 232, 232)
                    If Luminance < 128 Then
                        DGVBacklashInputs.Columns(0).DefaultCellStyle.ForeColor = Color.Black
                    End If

                    ' The first editable cell (upper center distance tolerance) is selected, so
                    ' the initial focus is not on a read-only label.
                    DGVBacklashInputs.Item(1, 0).Selected = True

                    GBInput.Controls.Add(DGVBacklashInputs)
                    GBInput.FlatStyle = System.Windows.Forms.FlatStyle.System
                    ' Tolerances are held in millimetres and formatted as metres-based lengths
                    ' with 4 decimals, in the same way the edit handler reloads them.
                    DGVBacklashInputs(1, 0).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.CDUpperTol / 1000, 4)
                    DGVBacklashInputs(1, 1).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionUpperTol / 1000, 4)
                    DGVBacklashInputs(1, 2).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearUpperTol / 1000, 4)

                    DGVBacklashInputs(2, 0).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.CDLowerTol / 1000, 4)
                    DGVBacklashInputs(2, 1).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionLowerTol / 1000, 4)
                    DGVBacklashInputs(2, 2).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearLowerTol / 1000, 4)
                    ' AllCells autosizing for columns and rows is enabled after the values are
                    ' filled, so the sizes fit the formatted text.
                    DGVBacklashInputs.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
                    DGVBacklashInputs.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
                    DGVBacklashInputs.AutoResizeColumnHeadersHeight()

                    'OUTPUT
                    Dim GBOutput As New GroupBox
                    GBOutput.Text = lblAC_Output
                    GBOutput.Location = New Point(405, 20)
                    GBOutput.Size = New Size(240, 155)
                    GBBacklashCalculations.Controls.Add(GBOutput)
                    GBBacklashCalculations.FlatStyle = System.Windows.Forms.FlatStyle.System

                    ' The backlash output list reuses ListViewGroup1 and ListViewItem1/2 a third
                    ' time, after the span and chordal lists have taken their own instances.
                    ListViewGroup1 = New ListViewGroup(lblAC_Output, HorizontalAlignment.Left)
                    ' Each output row holds the backlash kind, its minimum and its maximum, all
                    ' converted from millimetres to metres for formatting.
                    ListViewItem1 = New ListViewItem(New String() {lblAC_Circular, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.MinimumBcklsCircular / 1000, 4), swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.MaximumBcklsCircular / 1000, 4)}, -1)
                    If Luminance < 128 Then
                        ListViewItem1.UseItemStyleForSubItems = False
                        ListViewItem1.SubItems.Item(0).ForeColor = Color.Black
                        ListViewItem1.SubItems.Item(1).ForeColor = Color.Black
                        ListViewItem1.SubItems.Item(2).ForeColor = Color.Black
                    End If
                    ListViewItem2 = New ListViewItem(New String() {lblAC_Normal, swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.MinimumBcklsNormal / 1000, 4), swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.MaximumBcklsNormal / 1000, 4)}, -1)
                    If Luminance < 128 Then
                        ListViewItem2.UseItemStyleForSubItems = False
                        ListViewItem2.SubItems.Item(0).ForeColor = Color.Black
                        ListViewItem2.SubItems.Item(1).ForeColor = Color.Black
                        ListViewItem2.SubItems.Item(2).ForeColor = Color.Black
                    End If

                    'Add listview for backlash output
                    LVBacklashOutput = New ListView()
                    ColBacklash = New ColumnHeader()
                    ColMinimum = New ColumnHeader()
                    ColMaximum = New ColumnHeader()
                    LVBacklashOutput.BackColor = Color.FromArgb(232, 232, 232)
                    LVBacklashOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColBacklash, ColMinimum, ColMaximum})
                    ListViewGroup1.Name = "LVOutput"
                    LVBacklashOutput.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
                    ListViewItem1.Group = ListViewGroup1
                    ListViewItem2.Group = ListViewGroup1
                    LVBacklashOutput.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
                    LVBacklashOutput.Location = New System.Drawing.Point(15, 20)
                    LVBacklashOutput.Name = "ListView2"
                    LVBacklashOutput.Size = New System.Drawing.Size(215, 120)
                    LVBacklashOutput.HeaderStyle = ColumnHeaderStyle.Nonclickable
                    LVBacklashOutput.UseCompatibleStateImageBehavior = False
                    LVBacklashOutput.View = System.Windows.Forms.View.Details
                    LVBacklashOutput.MultiSelect = False 'To avoid multi selection
                    ColBacklash.Text = lblAC_Backlash
                    ColBacklash.Width = 70
                    ColMinimum.Text = lblAC_Minimum
                    ColMinimum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                    ColMinimum.Width = 72
                    ColMaximum.Text = lblAC_Maximum
                    ColMaximum.Width = 68
                    Dim k As Integer
                    ' The -2 autosize replaces the fixed widths 70/72/68 so the minimum and
                    ' maximum values fit.
                    For k = 0 To LVBacklashOutput.Columns.Count - 1
                        LVBacklashOutput.Columns.Item(k).Width = -2
                    Next
                    GBOutput.Controls.Add(LVBacklashOutput)
                    GBOutput.FlatStyle = System.Windows.Forms.FlatStyle.System

                    'call sub procedure to calculate backlash calculations and frame the output listview
                    BacklashCalculations()
                Else
                    BCLS = False   'Backlash calculation was not selected
                End If

                ' The final sizes depend only on gear type. A spur gear keeps the 235/200 heights;
                ' other types shrink the group boxes to 215 and the lists to 175, which leaves
                ' room for the backlash box only in the spur layout.
                If SpurGear.Guide.GearType = enumGearType.Spur Then
                    GBSpanMeasurement.Size = New Size(285, 235)
                    LVSpan.Size = New System.Drawing.Size(260, 200)
                    GBChordalDimensions.Size = New Size(365, 235)
                    LVChordalDim.Size = New System.Drawing.Size(340, 200)
                Else
                    GBSpanMeasurement.Size = New Size(285, 215)
                    LVSpan.Size = New System.Drawing.Size(260, 175)
                    GBChordalDimensions.Size = New Size(365, 215)
                    LVChordalDim.Size = New System.Drawing.Size(340, 175)
                End If

                ' Resumes the layout suspended at the start of this branch so the new controls are
                ' arranged in one pass.
                Me.ResumeLayout()
            End If

        Catch ex As Exception

        End Try
    End Sub

    'this event handles the datagridview cell starting to edit and display the number in the unit system
    Private Sub DGVBacklashInputs_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DGVBacklashInputs.CellBeginEdit

        ' The Solid Edge document is looked up again on every edit, because the handler has no
        ' other reference to the units of measure.
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

        ' Zero formatted with 0 decimals gives a sample whose first character is taken as the
        ' digit. Substring(1) keeps the rest as the unit text, which is removed from the cell
        ' value at the end of this handler.
        Dim SampleMasureString As String = swDoc.UnitsOfMeasure.FormatUnit(1, 0, 0)

        ' Before editing, each tolerance cell is reloaded from its stored millimetre value (row 0
        ' center distance, row 1 pinion, row 2 gear; column 1 upper, column 2 lower), so editing
        ' starts from the stored 4-decimal value rather than the text currently shown.
        If e.RowIndex = 0 And e.ColumnIndex = 1 Then
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.CDUpperTol / 1000, 4)
        ElseIf e.RowIndex = 0 And e.ColumnIndex = 2 Then
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.CDLowerTol / 1000, 4)
        ElseIf e.RowIndex = 1 And e.ColumnIndex = 1 Then
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionUpperTol / 1000, 4)
        ElseIf e.RowIndex = 1 And e.ColumnIndex = 2 Then
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PinionLowerTol / 1000, 4)
        ElseIf e.RowIndex = 2 And e.ColumnIndex = 1 Then
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearUpperTol / 1000, 4)
        ElseIf e.RowIndex = 2 And e.ColumnIndex = 2 Then
            ' Any cell outside these six combinations keeps its current value, but the unit-text
            ' removal below still applies to it.
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = swDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.GearLowerTol / 1000, 4)
        End If

        'to avoid the unit separator while startig to edit
        DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value.ToString.Replace(SampleMasureString.Substring(1), "")

    End Sub

#End Region

End Class
End Namespace
