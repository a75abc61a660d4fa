' Edits the material data for the pinion and the gear of a spur gear pair, with each side kept in
' its own frame and its own set of controls. Choosing entry 0 in a material combo unlocks that
' side's contact and bending stress boxes for typed values. Any other entry looks up limit
' stresses and an elasticity modulus in the SQLite table, using the combo index as the row ID, and
' locks the boxes. On load the form sets its localized captions and font, then takes a snapshot of
' the current selections and box texts into the org_ fields. The Leave handlers check each edited
' box against that snapshot and restore it when the input is rejected.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Namespace SpurGear
Friend Class frmSpurGearMaterial
	Inherits System.Windows.Forms.Form
#Region "Upgrade Support "
	''' <summary>
	''' Cached instance returned by DefInstance and shared by every caller.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmSpurGearMaterial
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmSpurGearMaterial
		Get
			' A new form is created on first access or once the cached one has been disposed, so
			' callers never get back a closed form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag is raised only while the constructor runs.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmSpurGearMaterial()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmSpurGearMaterial)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
    End Sub

    Private Sub frmSpurGearMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
    End Sub

    ''' <summary>
    ''' Any exception while captions or styling are applied is caught here and shown as the generic
    ''' input message instead of stopping the load.
    ''' </summary>
    Private Sub frmSpurGearMaterial_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try


            ' MapStrings also calls InitAll, so the snapshot is taken only after the captions are
            ' set.
            MapStrings()

            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

	Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
		' The caller can read OK from the dialog result after the form closes.
		DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

    Private Sub comboSelectMaterial_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial.SelectedIndexChanged
        ' Any error in this handler, such as a failed query, jumps to the message at the end. The
        ' Exit Sub before the label keeps that message from showing on success.
        On Error GoTo Err_Renamed
        Dim dtAdapter As New SQLiteDataAdapter
        Dim DTS As New DataSet
        Dim cmd As New SQLiteCommand
        Dim Query As String

        ' Columns are read by position below, so the order of this select list decides which box
        ' gets which value.
        Query = "select sHlim,sFlim,E from BgSg_Material_ISO where ID = @ID"
        ' This resets the pinion modulus before the branch. It stays at this value for entry 0 and
        ' when the lookup finds no row.
        modOfElasticityP = 206000


        ' Entry 0 makes the boxes editable and gives them the combo's back color, so they look
        ' like input fields.
        If comboSelectMaterial.SelectedIndex = 0 Then ' u r selecting userdefined
            txtContactStress1.ReadOnly = False
            txtBendingStress1.ReadOnly = False
            txtContactStress1.BackColor = comboSelectMaterial.BackColor
            txtBendingStress1.BackColor = comboSelectMaterial.BackColor
        Else
            cmd.Connection = rado
            cmd.CommandText = Query
            ' The list index itself is the table ID. Entry 3, for example, queries the row with ID
            ' = 3, so the combo order must match the table IDs.
            cmd.Parameters.AddWithValue("@ID", comboSelectMaterial.SelectedIndex)
            dtAdapter.SelectCommand = cmd
            dtAdapter.Fill(DTS)


            ' With Option Strict Off, a count of zero is treated as False. In that case the box
            ' texts keep their previous values.
            If DTS.Tables(0).Rows.Count Then
                txtBendingStress1.Text = regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(0), "")
                txtContactStress1.Text = regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(1), "")
                modOfElasticityP = CStr(regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(2), ""))
            End If

            ' Table-backed values are locked and take the frame's back color, so they look
            ' read-only.
            txtContactStress1.ReadOnly = True
            txtBendingStress1.ReadOnly = True
            txtContactStress1.BackColor = Frame1.BackColor
            txtBendingStress1.BackColor = Frame1.BackColor

        End If
        Exit Sub

Err_Renamed:
        MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)

    End Sub

    ''' <summary>
    ''' Does the same as the pinion handler but for the gear side. It writes modOfElasticityG and
    ''' the controls inside Frame2.
    ''' </summary>
    Private Sub comboSelectMaterial2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboSelectMaterial2.SelectedIndexChanged

        On Error GoTo Err_Renamed
        Dim dtAdapter As New SQLiteDataAdapter
        Dim DTS As New DataSet
        Dim cmd As New SQLiteCommand
        Dim Query As String

        Query = "select sHlim,sFlim,E from BgSg_Material_ISO where ID = @ID"
        modOfElasticityG = 206000


        If comboSelectMaterial2.SelectedIndex = 0 Then            ' u r selecting userdefined
            txtContactStress2.ReadOnly = False
            txtBendingStress2.ReadOnly = False
            txtContactStress2.BackColor = comboSelectMaterial2.BackColor
            txtBendingStress2.BackColor = comboSelectMaterial2.BackColor
        Else
            cmd.Connection = rado
            cmd.CommandText = Query
            cmd.Parameters.AddWithValue("@ID", comboSelectMaterial2.SelectedIndex)
            dtAdapter.SelectCommand = cmd
            dtAdapter.Fill(DTS)

            If DTS.Tables(0).Rows.Count Then
                txtBendingStress2.Text = regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(0), "")
                txtContactStress2.Text = regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(1), "")
                modOfElasticityG = CStr(regionalObj.FormatNumber(DTS.Tables(0).Rows(0).Item(2), ""))
            End If

            txtContactStress2.ReadOnly = True
            txtBendingStress2.ReadOnly = True
            txtContactStress2.BackColor = Frame2.BackColor
            txtBendingStress2.BackColor = Frame2.BackColor
        End If
        Exit Sub

Err_Renamed:
        MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
    End Sub

    ''' <summary>
    ''' Font_Name, Font_Size and the caption strings come from shared globals, so every label
    ''' follows the current language settings.
    ''' </summary>
    Private Sub MapStrings()
        Dim MaterialFont As New System.Drawing.Font(Font_Name, Font_Size)

        Me.Font = MaterialFont
        Me.Text = MaterialFormCaption
        Me.Frame1.Text = AdvancedPinion
        Me.lblMaterial.Text = MaterialLabel
        Me.lblContactStress.Text = MaterialContactStress
        Me.lblBendingStress.Text = MaterialBendingStress
        Me.Frame2.Text = AdvancedGear   'Gear
        Me.lblMaterialG.Text = MaterialLabel
        Me.lblContactStressG.Text = MaterialContactStress
        Me.lblBendingStressG.Text = MaterialBendingStress
        btnOk.Text = MaterialBtnOk
        btnHelp.Text = MaterialBtnHelp
        InitAll()
    End Sub

    ''' <summary>
    ''' Stores the values that the Leave handlers fall back to. It must run after the controls hold
    ''' their starting values.
    ''' </summary>
    Private Sub InitAll()
        org_matIndex1 = comboSelectMaterial.SelectedIndex
        org_BendingStress1 = txtBendingStress1.Text
        org_ContactStress1 = txtContactStress1.Text
        org_matIndex2 = comboSelectMaterial2.SelectedIndex
        org_ContactStress2 = txtContactStress2.Text
        org_BendingStress2 = txtBendingStress2.Text
    End Sub

    ''' <summary>
    ''' Both combos get the same list in the same order, so one index means the same material on
    ''' either side. Both start at entry 0, and both moduli are set to 206000 in regional number
    ''' format.
    ''' </summary>
    Private Sub FillMaterialCombo()
        Dim indexCount As Short
        comboSelectMaterial.Items.Clear()
        comboSelectMaterial2.Items.Clear()
        For indexCount = 0 To UBound(ArrayMaterial)
            comboSelectMaterial.Items.Add(ArrayMaterial(indexCount))
            comboSelectMaterial2.Items.Add(ArrayMaterial(indexCount))
        Next indexCount
        comboSelectMaterial.SelectedIndex = 0
        comboSelectMaterial2.SelectedIndex = 0
        modOfElasticityP = CStr(regionalObj.FormatNumber(206000, ""))
        modOfElasticityG = CStr(regionalObj.FormatNumber(206000, ""))
    End Sub

    ''' <summary>
    ''' Val reads only the leading number, so "250" gives 250 and passes, while "abc" gives 0 and
    ''' restores the stored value. Values up to and including 10000 are accepted.
    ''' </summary>
    Private Sub txtBendingStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress1.Leave
        Dim validLocalValue As Double
        ' Errors in this handler are skipped and run continues at the next statement, so a failed
        ' conversion leaves the stored value as it was.
        On Error Resume Next
        If (Val(txtBendingStress1.Text) > 0) And (Val(txtBendingStress1.Text) <= 10000) Then
            validLocalValue = CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_BendingStress1), txtBendingStress1.Text, ""), ""))
            ' The stored value changes only when the validated result is positive. The box is then
            ' rewritten from the stored value, in regional format.
            If validLocalValue > 0 Then
                org_BendingStress1 = validLocalValue
            End If
            txtBendingStress1.Text = regionalObj.FormatNumber(org_BendingStress1, "")
        Else
            txtBendingStress1.Text = CStr(org_BendingStress1)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rules as the pinion bending box, applied to the gear bending box and its
    ''' stored value.
    ''' </summary>
    Private Sub txtBendingStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBendingStress2.Leave
        Dim validLocalValue As Double
        On Error Resume Next
        If (Val(txtBendingStress2.Text) > 0) And (Val(txtBendingStress2.Text) <= 10000) Then
            validLocalValue = CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_BendingStress2), txtBendingStress2.Text, ""), ""))
            If validLocalValue > 0 Then
                org_BendingStress2 = validLocalValue
            End If
            txtBendingStress2.Text = regionalObj.FormatNumber(org_BendingStress2, "")
        Else
            txtBendingStress2.Text = CStr(org_BendingStress2)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rules as the bending boxes: a value in range (0, 10000] can update the
    ''' stored value, and any other input brings the stored value back.
    ''' </summary>
    Private Sub txtContactStress1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress1.Leave
        Dim validLocalValue As Double
        On Error Resume Next
        If (Val(txtContactStress1.Text) > 0) And (Val(txtContactStress1.Text) <= 10000) Then
            validLocalValue = CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_ContactStress1), txtContactStress1.Text, ""), ""))
            If validLocalValue > 0 Then
                org_ContactStress1 = validLocalValue
            End If
            txtContactStress1.Text = regionalObj.FormatNumber(org_ContactStress1, "")
        Else
            txtContactStress1.Text = CStr(org_ContactStress1)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the pinion contact handler, applied to the gear contact box.
    ''' </summary>
    Private Sub txtContactStress2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContactStress2.Leave
        Dim validLocalValue As Double
        On Error Resume Next
        If (Val(txtContactStress2.Text) > 0) And (Val(txtContactStress2.Text) <= 10000) Then
            validLocalValue = CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_ContactStress2), txtContactStress2.Text, ""), ""))
            If validLocalValue > 0 Then
                org_ContactStress2 = validLocalValue
            End If
            txtContactStress2.Text = regionalObj.FormatNumber(org_ContactStress2, "")
        Else
            txtContactStress2.Text = CStr(org_ContactStress2)
        End If
    End Sub

    ''' <summary>
    ''' These fields hold the last accepted values. InitAll fills them and the Leave handlers update
    ''' them.
    ''' </summary>
    Private org_matIndex1 As Integer
    Private org_ContactStress1 As Double
    Private org_BendingStress1 As Double
    Private org_matIndex2 As Double
    Private org_ContactStress2 As Double
    Private org_BendingStress2 As Double

End Class
End Namespace
