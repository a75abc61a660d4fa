' A dialog for choosing the pinion and gear materials of a bevel gear pair, each from its own
' combo box. Choosing any entry after the first looks up two stress values and an elastic modulus
' in the SQLite material table, shows the stresses in that side's text boxes and locks them. The
' first entry unlocks the boxes for typed values. Each stress box keeps a last accepted value in
' an org_ field, which its Leave handler restores when the typed number is out of range; Load
' fills those fields through MapStrings and InitAll.
Option Strict Off
Option Explicit On
Imports SEERCommon

Namespace BevelGear
Friend Class frmBevelGearMaterial
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shared default instance, created lazily by DefInstance.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmBevelGearMaterial
	''' <summary>
	''' Raised only while DefInstance is constructing a new form.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean

	''' <summary>
	''' Snapshots of the selections and stress values; the Leave handlers treat the stress fields as
	''' the last accepted value to fall back on.
	''' </summary>
	Private org_matIndex1 As Integer
	Private org_ContactStress1 As Double
	Private org_BendingStress1 As Double
	Private org_matIndex2 As Double
	Private org_ContactStress2 As Double
	Private org_BendingStress2 As Double

	Public Shared Property DefInstance() As frmBevelGearMaterial
		Get
			' A disposed form is replaced too, so callers never get back a closed dialog.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmBevelGearMaterial()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmBevelGearMaterial)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Both the Help button and F1 (HelpRequested) open the same topic, with this form as the
	''' owner.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
	End Sub
	
    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")
    End Sub
	
    Private Sub frmBevelGearMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")
    End Sub
	
    Private Sub frmBevelGearMaterial_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            ' MapStrings ends by calling InitAll, so the snapshot is taken here; any exception
            ' from it or from the styling calls shows errCheckInput instead of stopping the load.
            MapStrings()

            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub
	
    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        ' Only sets the result for a ShowDialog caller; the values were already checked box by box
        ' in the Leave handlers.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
	
    Private Sub comboSelectMaterial_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial.SelectedIndexChanged
        ' Any failure in the query or in reading its result jumps to the label at the end and
        ' shows errCheckInput.
        On Error GoTo ComboSelectIndexChanged_ERR

        Dim rs As New System.Data.SQLite.SQLiteDataAdapter
        Dim rs0 As New System.Data.DataSet
        Dim cms As New System.Data.SQLite.SQLiteCommand

        Dim cmdMaterial As String

        cmdMaterial = "select sHlim,sFlim,E from BgSg_Material_ISO where ID = @ID"

        ' The modulus is reset before the lookup, so index 0 and a lookup that finds no row both
        ' leave 206000.
        modOfElasticityP = 206000.0#

        ' Index 0 is the user-defined material: the boxes become editable and take the combo's
        ' back color, and no query runs.
        If Me.comboSelectMaterial.SelectedIndex = 0 Then
            Me.txtContactStress1.ReadOnly = False
            Me.txtBendingStress1.ReadOnly = False

            Me.txtContactStress1.BackColor = Me.comboSelectMaterial.BackColor
            Me.txtBendingStress1.BackColor = Me.comboSelectMaterial.BackColor

            Exit Sub
        End If

        cms.Connection = rado
        cms.CommandText = cmdMaterial
        ' The combo index is used directly as the row ID, so list order must match the table IDs;
        ' choosing the third entry (index 2) queries ID = 2.
        cms.Parameters.AddWithValue("@ID", Me.comboSelectMaterial.SelectedIndex)
        rs.SelectCommand = cms
        rs.Fill(rs0)

        ' When no row matches, the boxes keep their previous text but are still locked below.
        If rs0.Tables(0).Rows.Count <> 0 Then
            Me.txtBendingStress1.Text = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(0), "")
            Me.txtContactStress1.Text = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(1), "")
            modOfElasticityP = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(2), "")
        End If
		
        ' Locked boxes take the frame's back color so they look read-only.
        Me.txtContactStress1.ReadOnly = True
        Me.txtBendingStress1.ReadOnly = True
		
        Me.txtContactStress1.BackColor = Me.Frame1.BackColor
        Me.txtBendingStress1.BackColor = Me.Frame1.BackColor
        Exit Sub
		
ComboSelectIndexChanged_ERR: 
        MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
	End Sub
	
    ''' <summary>
    ''' Same as the pinion handler, but for the gear side: it writes modOfElasticityG and uses
    ''' Frame2's color.
    ''' </summary>
    Private Sub comboSelectMaterial2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial2.SelectedIndexChanged
        On Error GoTo ComboSelectIndexChanged_ERR

        Dim rs As New System.Data.SQLite.SQLiteDataAdapter
        Dim rs0 As New System.Data.DataSet
        Dim cms As New System.Data.SQLite.SQLiteCommand

        Dim cmdMaterial As String

        cmdMaterial = "select sHlim,sFlim,E from BgSg_Material_ISO where ID = @ID"

        modOfElasticityG = 206000.0#

        If Me.comboSelectMaterial2.SelectedIndex = 0 Then
            Me.txtContactStress2.ReadOnly = False
            Me.txtBendingStress2.ReadOnly = False

            Me.txtContactStress2.BackColor = Me.comboSelectMaterial2.BackColor
            Me.txtBendingStress2.BackColor = Me.comboSelectMaterial2.BackColor

            Exit Sub
        End If

        cms.Connection = rado
        cms.CommandText = cmdMaterial
        cms.Parameters.AddWithValue("@ID", Me.comboSelectMaterial2.SelectedIndex)
        rs.SelectCommand = cms
        rs.Fill(rs0)

        If rs0.Tables(0).Rows.Count <> 0 Then
            Me.txtBendingStress2.Text = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(0), "")
            Me.txtContactStress2.Text = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(1), "")
            modOfElasticityG = regionalObj.FormatNumber(rs0.Tables(0).Rows(0)(2), "")
        End If

        Me.txtContactStress2.ReadOnly = True
        Me.txtBendingStress2.ReadOnly = True

        Me.txtContactStress2.BackColor = Me.Frame2.BackColor
        Me.txtBendingStress2.BackColor = Me.Frame2.BackColor
        Exit Sub

ComboSelectIndexChanged_ERR:
        MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
	End Sub
	
    Private Sub MapStrings()
        ' Font name and size come from shared settings, not from the designer.
        Dim myFont As New Font(Font_Name, Font_Size)

        Me.Font = myFont

        Me.Text = MaterialFormCaption

        Me.Frame1.Text = AdvancedPinion
        Me.lblMaterial.Text = MaterialLabel
        Me.lblContactStress.Text = MaterialContactStress
        Me.lblBendingStress.Text = MaterialBendingStress

        Me.Frame2.Text = AdvancedGear
        Me.lblMaterialG.Text = MaterialLabel
        Me.lblContactStressG.Text = MaterialContactStress
        Me.lblBendingStressG.Text = MaterialBendingStress


        Me.btnOk.Text = btnOkCaption
        Me.btnHelp.Text = btnHelpCaption

        ' StressUnit is cleared here, so all four unit labels show an empty caption.
        StressUnit = ""

        Me.lblBendingStressUnit.Text = StressUnit
        Me.lblBendingStressGUnit.Text = StressUnit
        Me.lblContactStressUnit.Text = StressUnit
        Me.lblContactStressGUnit.Text = StressUnit

        ' Runs last, so the snapshot holds whatever the controls show after setup.
        Call InitAll()
    End Sub
	
	''' <summary>
	''' Box text is converted to Double implicitly under Option Strict Off; non-numeric text throws
	''' here, and Load's Catch reports it.
	''' </summary>
	Private Sub InitAll()
        org_matIndex1 = Me.comboSelectMaterial.SelectedIndex
        org_BendingStress1 = Me.txtBendingStress1.Text
        org_ContactStress1 = Me.txtContactStress1.Text
        org_matIndex2 = Me.comboSelectMaterial2.SelectedIndex
        org_ContactStress2 = Me.txtContactStress2.Text
        org_BendingStress2 = Me.txtBendingStress2.Text
	End Sub
	
	''' <summary>
	''' Both combos get the same list in the same order, so one index means the same material on
	''' each side.
	''' </summary>
	Private Sub FillMaterialCombo()
		Dim i As Short

		Me.comboSelectMaterial.Items.Clear()
        Me.comboSelectMaterial2.Items.Clear()

        For i = 0 To UBound(ArrayMaterial)
            Me.comboSelectMaterial.Items.Add(ArrayMaterial(i))
            Me.comboSelectMaterial2.Items.Add(ArrayMaterial(i))
        Next i
		
        ' Selecting index 0 fires the SelectedIndexChanged handlers, which make all four stress
        ' boxes editable.
        Me.comboSelectMaterial.SelectedIndex = 0
        Me.comboSelectMaterial2.SelectedIndex = 0
		
        ' Resets both moduli to the default through a format and back-conversion.
        modOfElasticityP = CDbl(CStr(regionalObj.FormatNumber(206000.0#, "")))
        modOfElasticityG = CDbl(CStr(regionalObj.FormatNumber(206000.0#, "")))
	End Sub
	
    ''' <summary>
    ''' Accepts a value only if Val of the text is above 0 and at most 10000; otherwise the box
    ''' shows the previous accepted value again.
    ''' </summary>
    Private Sub txtBendingStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress1.Leave
        Dim BendingStress As Double

        ' A conversion failure skips just the failing statement, so the box may keep what was
        ' typed.
        On Error Resume Next


        ' Val reads only the leading number, so "250abc" gives 250 and passes; if
        ' org_BendingStress1 is 300 and the user types 12000, the else branch puts 300 back.
        If (Val(Me.txtBendingStress1.Text) > 0) And (Val(Me.txtBendingStress1.Text) <= 10000) Then
            ' Get_ValidLocalValue receives the old value as its fallback, and only a positive
            ' result replaces the snapshot.
            BendingStress = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(org_BendingStress1, Me.txtBendingStress1.Text, ""), "")
            If BendingStress > 0 Then org_BendingStress1 = BendingStress
            Me.txtBendingStress1.Text = regionalObj.FormatNumber(org_BendingStress1, "")
        Else
            Me.txtBendingStress1.Text = org_BendingStress1
        End If

    End Sub
	
    ''' <summary>
    ''' Same range check and fallback as txtBendingStress1_Leave, using org_BendingStress2.
    ''' </summary>
    Private Sub txtBendingStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress2.Leave
        Dim BendingStress As Double

        On Error Resume Next


        If (Val(Me.txtBendingStress2.Text) > 0) And (Val(Me.txtBendingStress2.Text) <= 10000) Then
            BendingStress = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(org_BendingStress2, Me.txtBendingStress2.Text, ""), "")
            If BendingStress > 0 Then org_BendingStress2 = BendingStress
            Me.txtBendingStress2.Text = regionalObj.FormatNumber(org_BendingStress2, "")
        Else
            Me.txtBendingStress2.Text = org_BendingStress2
        End If

	End Sub
	
    ''' <summary>
    ''' Same range check and fallback, using org_ContactStress1.
    ''' </summary>
    Private Sub txtContactStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress1.Leave
        Dim ContactStress As Double

        On Error Resume Next


        If (Val(Me.txtContactStress1.Text) > 0) And (Val(Me.txtContactStress1.Text) <= 10000) Then
            ContactStress = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(org_ContactStress1, Me.txtContactStress1.Text, ""), "")
            If ContactStress > 0 Then org_ContactStress1 = ContactStress
            Me.txtContactStress1.Text = regionalObj.FormatNumber(org_ContactStress1, "")
        Else
            Me.txtContactStress1.Text = org_ContactStress1
        End If

	End Sub
	
    ''' <summary>
    ''' Same range check and fallback, using org_ContactStress2.
    ''' </summary>
    Private Sub txtContactStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress2.Leave
        Dim ContactStress As Double

        On Error Resume Next


        If (Val(Me.txtContactStress2.Text) > 0) And (Val(Me.txtContactStress2.Text) <= 10000) Then
            ContactStress = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(org_ContactStress2, Me.txtContactStress2.Text, ""), "")
            If ContactStress > 0 Then org_ContactStress2 = ContactStress
            Me.txtContactStress2.Text = regionalObj.FormatNumber(org_ContactStress2, "")
        Else
            Me.txtContactStress2.Text = org_ContactStress2
        End If

	End Sub
End Class
End Namespace
