Imports System.Data.SQLite

Namespace Column
''' <summary>
''' The column's material dialog: the materials of Columns.drx (entry 0 is typed in by hand, the
''' others come from table Columns_Material by Material_ID) with yield strength, modulus of
''' elasticity, Poisson's ratio and specific mass. OK writes them into the column model.
''' </summary>
Friend Class frmMaterial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DropDownList limits input to listed names. The selected index is sent as Material_ID in the
    ''' lookup, so the item order has to match the table's IDs.
    ''' </summary>
    Private WithEvents cboMaterial As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The three arrays are parallel, one row each: 0 yield strength, 1 modulus of elasticity, 2
    ''' Poisson's ratio, 3 specific mass. Text box i is filled from query column i + 1.
    ''' </summary>
    Private ReadOnly txtValues(3) As TextBox
    Private ReadOnly lblCaptions(3) As Label
    Private ReadOnly lblUnits(3) As Label
    Private WithEvents btnOK As New Button
    Private WithEvents btnHelp As New Button
    Private ReadOnly lblMaterial As New Label

    Public Sub New()
        ' Each value row sits 28 pixels below the one above. The material row is at 12 and the
        ' value rows are at 40, 68, 96 and 124, which leaves room for the buttons at 165 in the
        ' 200-pixel client area.
        Dim y As Integer = 12
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(400, 200)
        lblMaterial.SetBounds(12, y + 3, 160, 20)
        cboMaterial.SetBounds(180, y, 200, 21)
        Controls.Add(lblMaterial)
        Controls.Add(cboMaterial)
        For i As Integer = 0 To 3
            y += 28
            lblCaptions(i) = New Label
            lblCaptions(i).SetBounds(12, y + 3, 160, 20)
            txtValues(i) = New TextBox
            txtValues(i).SetBounds(180, y, 120, 20)
            lblUnits(i) = New Label
            lblUnits(i).SetBounds(305, y + 3, 80, 20)
            Controls.AddRange(New Control() {lblCaptions(i), txtValues(i), lblUnits(i)})
        Next
        btnOK.SetBounds(220, 165, 75, 23)
        btnHelp.SetBounds(305, 165, 75, 23)
        Controls.Add(btnOK)
        Controls.Add(btnHelp)
        ' Pressing Enter runs btnOK's Click handler, so the same parse-and-keep rules apply.
        Me.AcceptButton = btnOK
    End Sub

    Private Sub frmMaterial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Font = New System.Drawing.Font(Font_Name, Font_Size)
            Text = strMaterialFormCaption
            lblMaterial.Text = strMaterial
            lblCaptions(0).Text = strYieldStrength
            lblCaptions(1).Text = strModulusOfElasticity
            lblCaptions(2).Text = strPoissonRatio
            lblCaptions(3).Text = strSpecificMass
            lblUnits(0).Text = strUnitMPa
            lblUnits(1).Text = strUnitMPa
            ' lblUnits(2) gets no text because Poisson's ratio has no unit.
            lblUnits(3).Text = strUnitKgPerM3
            btnOK.Text = strOK
            btnHelp.Text = strHelp
            cboMaterial.Items.Clear()
            For Each Name As String In arrMaterial
                If Name <> "" Then cboMaterial.Items.Add(Name)
            Next
            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)
            ' Setting SelectedIndex raises SelectedIndexChanged, which loads a table row for
            ' indexes above 0. The With block below then overwrites those fields with the column's
            ' stored values. An out-of-range MaterialIndex leaves nothing selected, so the handler
            ' does not run and the fields keep their default editability.
            If MaterialIndex >= 0 And MaterialIndex < cboMaterial.Items.Count Then cboMaterial.SelectedIndex = MaterialIndex
            ' The column's stored values fill the fields (for a table material they are its values).
            With frmColumns.ColumnsModel()
                txtValues(0).Text = regionalObj.FormatNumber(.YieldStrength, "")
                txtValues(1).Text = regionalObj.FormatNumber(.ModulusOfElasticity, "")
                txtValues(2).Text = regionalObj.FormatNumber(.PoissonRatio, "")
                txtValues(3).Text = regionalObj.FormatNumber(.SpecificMass, "")
            End With
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try
    End Sub

    Private Sub cboMaterial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMaterial.SelectedIndexChanged
        Dim SqlCommand As New SQLiteCommand
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        Try
            ' Only index 0 leaves the fields editable. A table entry makes them read-only, and so
            ' does -1 (nothing selected), because -1 <> 0.
            Dim UserIndex As Integer = cboMaterial.SelectedIndex
            For i As Integer = 0 To 3
                txtValues(i).ReadOnly = (UserIndex <> 0)
            Next
            If UserIndex <= 0 Then Exit Sub
            SqlCommand.Connection = Dbconnection
            SqlCommand.CommandText = "Select Material_ID, YieldStrength, ModulusOfElasticity, PoissonRatio, SpecificMass from Columns_Material where Material_ID = @MaterialID"
            ' The index is the ID. For example, the third entry (index 2) reads the row whose
            ' Material_ID is 2.
            SqlCommand.Parameters.AddWithValue("@MaterialID", UserIndex)
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)
            ' If no row matches, Rows(0) throws. The catch shows the general message and the
            ' fields keep their previous text.
            With DataSet1.Tables(0).Rows(0)
                For i As Integer = 0 To 3
                    ' Column 0 of the result is Material_ID, so i + 1 skips it and follows the
                    ' SELECT order of the four values.
                    txtValues(i).Text = regionalObj.FormatNumber(.Item(i + 1), "")
                Next
            End With
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Saved before the model is written, so it is kept even if a later step throws. The
            ' next Load uses it to reselect the entry.
            MaterialIndex = cboMaterial.SelectedIndex
            With frmColumns.ColumnsModel()
                ' Stores the displayed name. This is an empty string when nothing is selected.
                .MaterialSelected = cboMaterial.Text
                ' As in the beam's material dialog: a field is taken only when Get_ValidLocalValue
                ' gives a nonzero value; otherwise the column keeps its earlier value.
                If regionalObj.Get_ValidLocalValue(.YieldStrength, txtValues(0).Text, "") <> 0 Then .YieldStrength = regionalObj.Get_ValidLocalValue(.YieldStrength, txtValues(0).Text, "")
                If regionalObj.Get_ValidLocalValue(.ModulusOfElasticity, txtValues(1).Text, "") <> 0 Then .ModulusOfElasticity = regionalObj.Get_ValidLocalValue(.ModulusOfElasticity, txtValues(1).Text, "")
                ' For example, typing 0 for Poisson's ratio makes the test fail, so the column
                ' keeps its earlier ratio.
                If regionalObj.Get_ValidLocalValue(.PoissonRatio, txtValues(2).Text, "") <> 0 Then .PoissonRatio = regionalObj.Get_ValidLocalValue(.PoissonRatio, txtValues(2).Text, "")
                If regionalObj.Get_ValidLocalValue(.SpecificMass, txtValues(3).Text, "") <> 0 Then .SpecificMass = regionalObj.Get_ValidLocalValue(.SpecificMass, txtValues(3).Text, "")
            End With
            ' On a modal dialog, setting DialogResult already ends the dialog. Close also ends a
            ' form shown modelessly.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the Columns design-tab topic of the shared help file, with this form as the owner.
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, SEER_Help_CHM, "Columns_DesignTab.htm")
    End Sub

End Class
End Namespace
