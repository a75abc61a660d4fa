' A dialog for picking two materials and editing each one's modulus of elasticity and Poisson's
' ratio, plus an allowed specific pressure. On load it applies the font and captions, then copies
' the text boxes' starting values into the org_ fields. Picking a list entry other than index 0
' reads E and Nu from the SQLite table over the shared connection rado and locks those boxes;
' index 0 unlocks them for manual entry. Each Leave handler keeps a positive entry and otherwise
' puts back the last accepted value. Ok closes the dialog with DialogResult.OK.
Imports System.Data.SQLite
Imports SEERCommon
Namespace Cam
Friend Class frmMaterial
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shared default instance, created lazily by DefInstance.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmMaterial
	''' <summary>
	''' True only while DefInstance's getter is running the constructor.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Material table; its ID column is matched against the selected list index.
	''' </summary>
	Private Const tableName As String = "Cams_Material2"
	Private loadStatus As Short
	''' <summary>
	''' Last accepted value of each box, filled by InitAll and updated by the Leave handlers; the
	''' Leave handlers restore the box from this value when the entry is rejected.
	''' </summary>
	Private org_ModOfElasticity1 As Double
	Private org_ModOfElasticity12 As Double
    Private org_AllSpecficPressure As Double
    Private org_PoissonsRatio1 As Double
    Private org_PoissonsRatio2 As Double

    Public Shared Property DefInstance() As frmMaterial
        Get
            ' A disposed instance, such as one that was shown and then closed, is replaced by a
            ' new form instead of being returned.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMaterial()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMaterial)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Any setup failure shows errCheckInput instead of propagating, so the form still opens.
    ''' </summary>
    Private Sub frmMaterial_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Call MapStrings()
            Call SetFlatStyleForAllButtons(Me)
            Call SetBackColorForAllTextBoxes(Me)
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
    ''' <summary>
    ''' Help failures are ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        Try
            ShowHtmlHelp("SEER_Help.chm", "cams_design.htm")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
		DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

    Private Sub comboMaterial1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboMaterial1.SelectedIndexChanged
        Dim sqlTransmissionAdap As New SQLiteDataAdapter
        Dim sqlTransmissionSet As New DataSet
        Dim sqlTransmissionComm As New SQLiteCommand
        Try
            ' The list index is used directly as the row ID, so list order must match table IDs:
            ' index 3 selects the row with ID = 3.
            Dim sqlQuery As String = "select * from " & tableName & " where ID = " & CStr(comboMaterial1.SelectedIndex)
            ' Reset to 206000 on every selection, before the branch, so choosing index 0 also
            ' resets it.
            modOfElasticityP = 206000
            ' Index 0 is manual entry: both boxes become editable and take the editable background
            ' of txtAllSpecficPressure.
            If comboMaterial1.SelectedIndex = 0 Then
                txtModOfElasticity1.ReadOnly = False : txtPoisRatio1.ReadOnly = False
                txtModOfElasticity1.BackColor = txtAllSpecficPressure.BackColor
                txtPoisRatio1.BackColor = txtAllSpecficPressure.BackColor
            Else
                sqlTransmissionComm.Connection = rado
                sqlTransmissionComm.CommandText = sqlQuery
                sqlTransmissionAdap.SelectCommand = sqlTransmissionComm
                sqlTransmissionAdap.Fill(sqlTransmissionSet)
                ' If no row matches, the boxes keep their previous text but are still locked
                ' below.
                If sqlTransmissionSet.Tables(0).Rows.Count <> 0 Then
                    txtModOfElasticity1.Text = regionalObj.FormatNumber(sqlTransmissionSet.Tables(0).Rows(0).Item("E"), "")
                    txtPoisRatio1.Text = regionalObj.FormatNumber(sqlTransmissionSet.Tables(0).Rows(0).Item("Nu"), "")
                End If

                txtModOfElasticity1.ReadOnly = True
                txtPoisRatio1.ReadOnly = True
                ' The frame's colour marks the locked boxes as read-only.
                txtModOfElasticity1.BackColor = Frame1.BackColor
                txtPoisRatio1.BackColor = Frame1.BackColor
            End If
        Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
            Exit Sub
        Finally
            sqlTransmissionAdap.Dispose()
            sqlTransmissionComm.Dispose()
            sqlTransmissionSet.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same as comboMaterial1's handler, but fills the second material's boxes and resets
    ''' modOfElasticityG.
    ''' </summary>
    Private Sub comboMaterial2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboMaterial2.SelectedIndexChanged
        Dim sqlTransmissionAdap As New SQLiteDataAdapter
        Dim sqlTransmissionSet As New DataSet
        Dim sqlTransmissionComm As New SQLiteCommand
        Try
            Dim sqlQuery As String = "select * from " & tableName & " where ID = " & CStr(comboMaterial2.SelectedIndex)
            modOfElasticityG = 206000
            If comboMaterial2.SelectedIndex = 0 Then
                txtModOfElasticity2.ReadOnly = False : txtPoisRatio2.ReadOnly = False
                txtModOfElasticity2.BackColor = txtAllSpecficPressure.BackColor
                txtPoisRatio2.BackColor = txtAllSpecficPressure.BackColor
            Else
                sqlTransmissionComm.Connection = rado
                sqlTransmissionComm.CommandText = sqlQuery
                sqlTransmissionAdap.SelectCommand = sqlTransmissionComm
                sqlTransmissionAdap.Fill(sqlTransmissionSet)
                If sqlTransmissionSet.Tables(0).Rows.Count <> 0 Then
                    txtModOfElasticity2.Text = regionalObj.FormatNumber(sqlTransmissionSet.Tables(0).Rows(0).Item("E"), "")
                    txtPoisRatio2.Text = regionalObj.FormatNumber(sqlTransmissionSet.Tables(0).Rows(0).Item("Nu"), "")
                End If

                txtModOfElasticity2.ReadOnly = True
                txtPoisRatio2.ReadOnly = True
                txtModOfElasticity2.BackColor = Frame2.BackColor
                txtPoisRatio2.BackColor = Frame2.BackColor
            End If
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
            Exit Sub
        Finally
            sqlTransmissionAdap.Dispose()
            sqlTransmissionComm.Dispose()
            sqlTransmissionSet.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs from Load; the unit string is cleared and InitAll is called last, so the snapshot
    ''' reflects the boxes as they stand at load.
    ''' </summary>
    Private Sub MapStrings()
        Dim formFont As New Font(Font_Name, Font_Size)
        Me.Font = formFont
        ModOfElasticityUnit = ""
        Me.Text = materialFormCaption
        lblAllowedSPecificPressure.Text = allowedSPecificPressureCaption
        Me.Frame1.Text = frame1Caption
        Me.lblMaterial1.Text = lblMaterial1Caption
        Me.lblModOfElasticity1.Text = lblModOfElasticity1Caption
        Me.lblPoisRatio1.Text = lblPoisRatio1Caption
        Me.Frame2.Text = frame2Caption
        Me.lblMaterial2.Text = lblMaterial2Caption
        Me.lblModOfElasticity2.Text = lblModOfElasticity2Caption
        Me.lblPoisRatio2.Text = lblPoisRatio2Caption
        Me.btnOk.Text = btnOkCaption
        Me.btnHelp.Text = btnHelpCaption
        Call InitAll()
    End Sub
    ''' <summary>
    ''' Each Text is converted to Double implicitly; an empty or non-numeric box throws, and the
    ''' exception is caught by the Try in Load.
    ''' </summary>
    Private Sub InitAll()
        org_ModOfElasticity1 = txtModOfElasticity1.Text
        ' org_ModOfElasticity12 holds the second material's modulus.
        org_ModOfElasticity12 = txtModOfElasticity2.Text
        org_AllSpecficPressure = txtAllSpecficPressure.Text
        org_PoissonsRatio1 = txtPoisRatio1.Text
        org_PoissonsRatio2 = txtPoisRatio2.Text

    End Sub

    Private Sub txtModOfElasticity1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtModOfElasticity1.Leave
        ' Any failure below moves on to the next statement, so a bad conversion never raises out
        ' of the handler.
        On Error Resume Next
        ' Val reads only the leading number: for "abc" or "-5" it gives 0 or less, and the else
        ' branch puts back the stored value, e.g. 206000.
        If Val(txtModOfElasticity1.Text) > 0 Then
            ' The entry is validated against the stored value in local number format; for "210000"
            ' num would be 210000.
            Dim num As Double = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_ModOfElasticity1), txtModOfElasticity1.Text, ""), "")
            ' A result of zero or less leaves the stored value unchanged, so the next line
            ' redisplays the old number.
            If num > 0 Then org_ModOfElasticity1 = num
            ' The box always ends up showing the stored value, so it holds the reformatted number
            ' rather than the raw entry.
            txtModOfElasticity1.Text = regionalObj.FormatNumber(org_ModOfElasticity1, "")
        Else
            txtModOfElasticity1.Text = org_ModOfElasticity1
        End If
    End Sub

    ''' <summary>
    ''' Same accept-or-restore pattern as txtModOfElasticity1, using org_ModOfElasticity12.
    ''' </summary>
    Private Sub txtModOfElasticity2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtModOfElasticity2.Leave
        On Error Resume Next
        If Val(txtModOfElasticity2.Text) > 0 Then
            Dim num As Double = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_ModOfElasticity12), txtModOfElasticity2.Text, ""), "")
            If num > 0 Then org_ModOfElasticity12 = num
            txtModOfElasticity2.Text = regionalObj.FormatNumber(org_ModOfElasticity12, "")
        Else
            txtModOfElasticity2.Text = org_ModOfElasticity12
        End If
    End Sub
    ''' <summary>
    ''' Same accept-or-restore pattern for the allowed specific pressure.
    ''' </summary>
    Private Sub txtAllSpecficPressure_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAllSpecficPressure.Leave
        On Error Resume Next
        If Val(txtAllSpecficPressure.Text) > 0 Then
            Dim num As Double = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_AllSpecficPressure), txtAllSpecficPressure.Text, ""), "")
            If num > 0 Then org_AllSpecficPressure = num
            txtAllSpecficPressure.Text = regionalObj.FormatNumber(org_AllSpecficPressure, "")
        Else
            txtAllSpecficPressure.Text = org_AllSpecficPressure
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the first Poisson's ratio; a typed "0" or empty box restores the stored
    ''' ratio.
    ''' </summary>
    Private Sub txtPoisRatio1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPoisRatio1.Leave
        On Error Resume Next
        If Val(txtPoisRatio1.Text) > 0 Then
            Dim num As Double = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_PoissonsRatio1), txtPoisRatio1.Text, ""), "")
            If num > 0 Then org_PoissonsRatio1 = num
            txtPoisRatio1.Text = regionalObj.FormatNumber(org_PoissonsRatio1, "")
        Else
            txtPoisRatio1.Text = org_PoissonsRatio1
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the second Poisson's ratio.
    ''' </summary>
    Private Sub txtPoisRatio2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPoisRatio2.Leave
        On Error Resume Next
        If Val(txtPoisRatio2.Text) > 0 Then
            Dim num As Double = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(org_PoissonsRatio2), txtPoisRatio2.Text, ""), "")
            If num > 0 Then org_PoissonsRatio2 = num
            txtPoisRatio2.Text = regionalObj.FormatNumber(org_PoissonsRatio2, "")
        Else
            txtPoisRatio2.Text = org_PoissonsRatio2
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the Help button, and errors are likewise ignored.
    ''' </summary>
    Private Sub frmMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            ShowHtmlHelp("SEER_Help.chm", "cams_design.htm")
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
