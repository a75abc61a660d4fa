' Lets the user pick a material for each of two panels (Frame1 and Frame2) and shows its contact
' stress, bending stress and modulus of elasticity. On load, MapStrings sets the captions and then
' calls InitAll, which copies the current combo indexes and stress texts into the org_ fields.
' Choosing a combo entry other than index 0 reads the values from the SQLite table whose ID equals
' that index, then locks the boxes; index 0 leaves them editable. Each Leave handler accepts a
' typed value only within (0, 10000] and otherwise restores the matching org_ value, so those
' fields always hold the last accepted entry.
Option Strict Off
Option Explicit On
Imports SEERCommon

Namespace RackGear
Friend Class frmRackGearMaterial
	Inherits System.Windows.Forms.Form
	'UPGRADE_NOTE: Declaration of 'm_vb6FormDefInstance' was changed from Private to Static.
	Private Shared m_vb6FormDefInstance As frmRackGearMaterial
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Builds the shared instance on first use and builds it again after it is disposed.
	''' m_InitializingDefInstance is True only while the constructor runs.
	''' </summary>
	Public Shared Property DefInstance() As frmRackGearMaterial
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmRackGearMaterial()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property

	'==========================================================================
	'Declaration part
	'**************************************************************************
	'Declaration of original Value Variable
	Dim org_matIndex1 As Integer
	''' <summary>
	''' The org_ fields hold the last accepted value for each box. The Leave handlers write them
	''' back when input is rejected.
	''' </summary>
	Dim org_ContactStress1 As Double
	Dim org_BendingStress1 As Double
	'Declaration of original Value Variable 
	Dim org_matIndex2 As Double
	Dim org_ContactStress2 As Double
	Dim org_BendingStress2 As Double

	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
	End Sub
	Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
		ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")
	End Sub
	Private Sub frmRackGearMaterial_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
		ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")
	End Sub
	''' <summary>
	''' MapStrings also runs InitAll, so a failure in either one ends here and shows the generic
	''' message.
	''' </summary>
	Private Sub frmRackGearMaterial_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			Me.MapStrings()
			Globals.SetFlatStyleForAllButtons(Me)
			Globals.SetBackColorForAllTextBoxes(Me)

		Catch ex As Exception
			MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub

	Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub
	''' <summary>
	''' Handles the Frame1 material combo and writes modOfElasticityP.
	''' </summary>
	Private Sub comboSelectMaterial_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial.SelectedIndexChanged
		Dim sqlAdapt As New SQLite.SQLiteDataAdapter()
		Dim DtDataSet As New DataSet
		Dim DtCommand As New SQLite.SQLiteCommand
		Dim QueryBuilder As String = "select sHlim,sFlim,E from RackGear_BgSg_Material_ISO where ID = @ID"
		On Error GoTo Err_Renamed
		' Resetting to 206000 first means that index 0 and a query with no rows both leave this
		' default in place.
		modOfElasticityP = 206000
		' Index 0 is manual entry. The boxes become editable and take the combo's back color
		' instead of the locked frame color.
		If comboSelectMaterial.SelectedIndex = 0 Then
			txtContactStress1.ReadOnly = False
			txtBendingStress1.ReadOnly = False
			txtContactStress1.BackColor = comboSelectMaterial.BackColor
			txtBendingStress1.BackColor = comboSelectMaterial.BackColor
			Exit Sub
		End If
		With DtCommand
			.Connection = Dbconnection
			.CommandText = QueryBuilder
			' The combo index is used directly as the row ID, so the item order in the combo must
			' match the table's IDs.
			.Parameters.AddWithValue("@ID", comboSelectMaterial.SelectedIndex)

			sqlAdapt.SelectCommand = DtCommand
			sqlAdapt.Fill(DtDataSet)
			' Rows.Count is read as a Boolean. With zero rows, the texts keep their old values,
			' but the boxes are still locked below.
			If DtDataSet.Tables(0).Rows.Count Then
				' Row columns are read by position: 0 goes to the bending box, 1 to the contact
				' box and 2 to the elasticity value.
				txtBendingStress1.Text = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(0)), ""))
				txtContactStress1.Text = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(1)), ""))
				modOfElasticityP = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(2)), ""))
			End If
		End With
		' Locked boxes take the frame's color, so values from the database look different from
		' editable ones.
		txtContactStress1.ReadOnly = True
		txtBendingStress1.ReadOnly = True
		txtContactStress1.BackColor = Frame1.BackColor
		txtBendingStress1.BackColor = Frame1.BackColor
		Exit Sub
' A failure in the query or in a conversion jumps here. The boxes stay in whatever state they had
' reached.
Err_Renamed:
		MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
	End Sub
	'UPGRADE_WARNING: Event comboSelectMaterial2.SelectedIndexChanged may fire when form is initialized.
	Private Sub comboSelectMaterial2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial2.SelectedIndexChanged
		' Handles the Frame2 combo the same way and writes modOfElasticityG.
		Dim sqlAdapt As New SQLite.SQLiteDataAdapter()
		Dim DtDataSet As New DataSet
		Dim DtCommand As New SQLite.SQLiteCommand
		Dim QueryBuilder As String = "select sHlim,sFlim,E from RackGear_BgSg_Material_ISO where ID = @ID"
		On Error GoTo Err_Renamed
		modOfElasticityG = 206000
		If comboSelectMaterial2.SelectedIndex = 0 Then
			txtContactStress2.ReadOnly = False
			txtBendingStress2.ReadOnly = False
			txtContactStress2.BackColor = comboSelectMaterial2.BackColor
			txtBendingStress2.BackColor = comboSelectMaterial2.BackColor
			Exit Sub
		End If
		With DtCommand
			.Connection = Dbconnection
			.CommandText = QueryBuilder
			.Parameters.AddWithValue("@ID", comboSelectMaterial2.SelectedIndex)

			sqlAdapt.SelectCommand = DtCommand
			sqlAdapt.Fill(DtDataSet)
			If DtDataSet.Tables(0).Rows.Count Then
				txtBendingStress2.Text = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(0)), ""))
				txtContactStress2.Text = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(1)), ""))
				modOfElasticityG = CStr(regionalObj.FormatNumber(CDbl(DtDataSet.Tables(0).Rows(0)(2)), ""))
			End If
		End With
		txtContactStress2.ReadOnly = True
		txtBendingStress2.ReadOnly = True
		txtContactStress2.BackColor = Frame2.BackColor
		txtBendingStress2.BackColor = Frame2.BackColor
		Exit Sub
Err_Renamed:
		MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
	End Sub
	''' <summary>
	''' Applies the shared font and captions, then takes the snapshot of the original values.
	''' </summary>
	Private Sub MapStrings()
		Dim Font As New Font(Font_Name, Font_Size)
		Me.Font = Font
		Me.Text = modIOVariables.MaterialFormCaption 'Material
		Frame1.Text = modIOVariables.MaterialFrame1 'Pinion
		lblMaterial.Text = modIOVariables.MaterialLabel 'Material
		lblContactStress.Text = modIOVariables.MaterialContactStress 'Contact Stress
		lblBendingStress.Text = modIOVariables.MaterialBendingStress  'Bending Stress
		Frame2.Text = modIOVariables.MaterialFrame2 'Gear
		lblMaterialG.Text = modIOVariables.MaterialLabel 'Material
		lblContactStressG.Text = modIOVariables.MaterialContactStress 'Contact Stress
		lblBendingStressG.Text = modIOVariables.MaterialBendingStress  'Bending Stress
		btnOk.Text = modIOVariables.ButtonOK
		btnHelp.Text = modIOVariables.ButtonHelp
		lblMPaCSP.Text = modIOVariables.UnitMPa
		lblMPaCSG.Text = modIOVariables.UnitMPa
		lblMPaBSP.Text = modIOVariables.UnitMPa
		lblMPaBSG.Text = modIOVariables.UnitMPa
		Call InitAll()
	End Sub
	''' <summary>
	''' CDbl throws on a box with empty or non-numeric text. Load's handler catches that, and the
	''' later org_ fields are then not set.
	''' </summary>
	Private Sub InitAll()
		'Initializing all original variable		
		'Save oriinal Value
		org_matIndex1 = comboSelectMaterial.SelectedIndex
		org_BendingStress1 = CDbl(txtBendingStress1.Text)
		org_ContactStress1 = CDbl(txtContactStress1.Text)
		'
		org_matIndex2 = comboSelectMaterial2.SelectedIndex
		org_ContactStress2 = CDbl(txtContactStress2.Text)
		org_BendingStress2 = CDbl(txtBendingStress2.Text)
	End Sub
	''' <summary>
	''' Refills both combos from ArrayMaterial. Setting SelectedIndex to 0 runs both
	''' SelectedIndexChanged handlers, which unlock the boxes and set both elasticity values to
	''' 206000. The two lines after that replace those with regionally formatted text.
	''' </summary>
	Private Sub FillMaterialCombo()
		Dim i As Short
		comboSelectMaterial.Items.Clear()
		comboSelectMaterial2.Items.Clear()
		For i = 0 To UBound(ArrayMaterial, 1)
			comboSelectMaterial.Items.Add(ArrayMaterial(i))
			comboSelectMaterial2.Items.Add(ArrayMaterial(i))
		Next
		comboSelectMaterial.SelectedIndex = 0
		comboSelectMaterial2.SelectedIndex = 0
		modOfElasticityP = CStr(regionalObj.FormatNumber(206000, ""))
		modOfElasticityG = CStr(regionalObj.FormatNumber(206000, ""))
	End Sub
	''' <summary>
	''' Val reads leading digits regardless of locale. For example, "250" passes the check, but "0",
	''' "12000" and "abc" (read as 0) fail it and restore the stored value. For text that passes,
	''' Get_ValidLocalValue receives the old value and the typed text, and its result is formatted
	''' and converted back to Double.
	''' </summary>
	Private Sub txtBendingStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress1.Leave
		Dim newval As Double
		' If any conversion throws, Resume Next skips the assignment, so newval stays 0 and the
		' stored value is kept.
		On Error Resume Next
		If Val(txtBendingStress1.Text) > 0 And Val(txtBendingStress1.Text) <= 10000 Then
			newval = CDbl(CStr(regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(org_BendingStress1), txtBendingStress1.Text, "")), "")))
			' Only a positive parsed result replaces the stored value, and the box then shows that
			' value in regional format.
			If newval > 0 Then
				org_BendingStress1 = newval
			End If
			txtBendingStress1.Text = CStr(regionalObj.FormatNumber(org_BendingStress1, ""))
		Else
			' The restored text is built with plain CStr, without the regional formatting used in
			' the accepted branch.
			txtBendingStress1.Text = CStr(org_BendingStress1) 'Value Restoration
		End If
	End Sub
	''' <summary>
	''' Same range check and fallback for the bending stress box in Frame2.
	''' </summary>
	Private Sub txtBendingStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress2.Leave
		Dim newval As Double
		On Error Resume Next
		If Val(txtBendingStress2.Text) > 0 And Val(txtBendingStress2.Text) <= 10000 Then
			newval = CDbl(CStr(regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(org_BendingStress2), txtBendingStress2.Text, "")), "")))
			If newval > 0 Then
				org_BendingStress2 = newval
			End If
			txtBendingStress2.Text = CStr(regionalObj.FormatNumber(org_BendingStress2, ""))
		Else
			txtBendingStress2.Text = CStr(org_BendingStress2) 'Value Restoration
		End If
	End Sub
	''' <summary>
	''' Same range check and fallback for the contact stress box in Frame1.
	''' </summary>
	Private Sub txtContactStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress1.Leave
		Dim newval As Double
		On Error Resume Next
		If Val(txtContactStress1.Text) > 0 And Val(txtContactStress1.Text) <= 10000 Then
			newval = CDbl(CStr(regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(org_ContactStress1), txtContactStress1.Text, "")), "")))
			If newval > 0 Then
				org_ContactStress1 = newval
			End If
			txtContactStress1.Text = CStr(regionalObj.FormatNumber(org_ContactStress1, ""))
		Else
			txtContactStress1.Text = CStr(org_ContactStress1) 'Value Restoration
		End If
	End Sub
	''' <summary>
	''' Same range check and fallback for the contact stress box in Frame2.
	''' </summary>
	Private Sub txtContactStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress2.Leave
		Dim newval As Double
		On Error Resume Next
		If Val(txtContactStress2.Text) > 0 And Val(txtContactStress2.Text) <= 10000 Then
			newval = CDbl(CStr(regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(org_ContactStress2), txtContactStress2.Text, "")), "")))
			If newval > 0 Then
				org_ContactStress2 = newval
			End If
			txtContactStress2.Text = CStr(regionalObj.FormatNumber(org_ContactStress2, ""))
		Else
			txtContactStress2.Text = CStr(org_ContactStress2) 'Value Restoration
		End If
	End Sub
End Class
End Namespace
