' Lets the user view and edit an extension spring's material: the combo index, modulus of
' elasticity, density and tensile strength. The caller must fill the public fields before the form
' loads, because Load formats them into the text boxes and selects the combo index. Changing the
' selection switches the text boxes between editable (index 0, user defined) and read-only. For
' predefined materials it also shows values taken from shared globals. Leave handlers check
' user-typed values, and OK copies the text back into the fields. It also shares
' MaterialChangedFlag, WireDiaComboFlag and regionalObj with the rest of the program.
Namespace ExtensionSpring
Friend Class frmExtensionMaterial
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' These fields carry values both in and out: Load reads them, and the Leave handlers and OK
    ''' write them. mMaterial is the combo index, and 0 means a user-defined material.
    ''' </summary>
    Public mModulusOfElasticity As Double
    Public mDensity As Double
    Public mTensileStrength As Double
    Public mMaterial As Integer

    Private Sub frmExtensionMaterial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Pressing F1 and clicking the Help button open the same help topic, and any failure shows
    ''' only the generic message.
    ''' </summary>
    Private Sub frmExtensionMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            Call ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub frmExtensionMaterial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtModulusOfElasticity.Text = regionalObj.FormatNumber(mModulusOfElasticity, "")
            txtDensity.Text = regionalObj.FormatNumber(mDensity, "")
            txtTensileStrength.Text = regionalObj.FormatNumber(mTensileStrength, "")

            ' Setting the index normally raises SelectedIndexChanged, which sets editability.
            ' Because the index then equals mMaterial, that handler neither refills wire diameters
            ' nor sets MaterialChangedFlag.
            cboSelectMaterial.SelectedIndex = mMaterial
            Call Mapstrings()
            Call SetBackColorForAllTextBoxes(Me)
            Call SetFlatStyleForAllButtons(Me)
        Catch ex As Exception
            ' The exception text is shown before the generic message, unlike the other handlers.
            MsgBox(ex.Message)
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Call ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub cboSelectMaterial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectMaterial.SelectedIndexChanged
        Try
            Dim TmpMaterial As Short
            ' Only a real change refills the wire diameter list and marks the material as changed.
            ' Storing the index in mMaterial stops the same index from triggering this again.
            If cboSelectMaterial.SelectedIndex <> mMaterial Then
                TmpMaterial = CShort(cboSelectMaterial.SelectedIndex)
                Call modFillCombo.fillWireDia(TmpMaterial)
                MaterialChangedFlag = CShort(1)
                mMaterial = cboSelectMaterial.SelectedIndex
            End If

            ' For a user-defined material, the boxes take the combo's back colour so they look
            ' editable. Tensile strength is restored from the stored field because the predefined
            ' branch blanks it.
            If cboSelectMaterial.SelectedIndex = 0 Then
                'User defined material
                txtModulusOfElasticity.ReadOnly = False
                txtDensity.ReadOnly = False
                txtModulusOfElasticity.BackColor = cboSelectMaterial.BackColor
                txtDensity.BackColor = cboSelectMaterial.BackColor
                WireDiaComboFlag = 1
                txtTensileStrength.BackColor = Me.cboSelectMaterial.BackColor
                txtTensileStrength.ReadOnly = False
                txtTensileStrength.Text = CStr(mTensileStrength)
            Else
                'predefined material
                txtModulusOfElasticity.Text = CStr(ModulusOfRigidity)
                txtDensity.Text = CStr(MatDensity)
                txtModulusOfElasticity.ReadOnly = True
                txtDensity.ReadOnly = True
                txtModulusOfElasticity.BackColor = Me.BackColor
                txtDensity.BackColor = Me.BackColor
                WireDiaComboFlag = 0
                txtTensileStrength.BackColor = Me.BackColor
                txtTensileStrength.ReadOnly = True
                txtTensileStrength.Text = ""
            End If

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub txtDensity_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDensity.Leave
        ' Parse errors, such as non-numeric text, are suppressed here instead of being reported.
        On Error Resume Next
        If cboSelectMaterial.SelectedIndex = 0 Then
            ' Only a positive entry is accepted, and the stored value is passed as the fallback.
            ' Zero or a negative number puts the stored value back, so a stored 7.85 with typed -1
            ' redisplays 7.85. Predefined materials skip this check because their boxes are
            ' read-only.
            If Convert.ToDouble(txtDensity.Text) > 0 Then
                mDensity = regionalObj.Get_ValidLocalValue(CStr(mDensity), txtDensity.Text, "")
                txtDensity.Text = regionalObj.FormatNumber(mDensity, "")
            Else
                txtDensity.Text = regionalObj.FormatNumber(mDensity, "")
            End If
        End If
    End Sub

    Private Sub txtModulusOfElasticity_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtModulusOfElasticity.Leave
        On Error Resume Next
        If cboSelectMaterial.SelectedIndex = 0 Then
            If Convert.ToDouble(txtModulusOfElasticity.Text) > 0 Then
                mModulusOfElasticity = regionalObj.Get_ValidLocalValue(CStr(mModulusOfElasticity), txtModulusOfElasticity.Text, "")
                txtModulusOfElasticity.Text = regionalObj.FormatNumber(mModulusOfElasticity, "")
            Else
                txtModulusOfElasticity.Text = regionalObj.FormatNumber(mModulusOfElasticity, "")
            End If
        End If
    End Sub

    Private Sub txtTensileStrength_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTensileStrength.Leave
        On Error Resume Next
        If cboSelectMaterial.SelectedIndex = 0 Then
            If Convert.ToDouble(txtTensileStrength.Text) > 0 Then
                mTensileStrength = regionalObj.Get_ValidLocalValue(CStr(mTensileStrength), txtTensileStrength.Text, "")
                txtTensileStrength.Text = regionalObj.FormatNumber(mTensileStrength, "")
            Else
                txtTensileStrength.Text = regionalObj.FormatNumber(mTensileStrength, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared font and the localized captions. The tensile strength label and its unit
    ''' use the allowed torsional stress strings.
    ''' </summary>
    Private Sub Mapstrings()
        Dim MyFont As System.Drawing.Font
        MyFont = New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = MyFont
        Me.Text = MaterialformCaption
        lblMaterial.Text = MateriallblMaterial
        lbl2.Text = MaterialModulusOfElasticity
        lbl3.Text = MaterialDensity
        btnOk.Text = ButtonOK
        btnHelp.Text = ButtonHelp
        lblTensileStrengthUnit.Text = MaterialAllowTortionalStressUnit
        lblTensileStrength.Text = MaterialAllowTortionalStress
        lblModEleUnit.Text = MaterialModOFElasticityUnit
        lblDensityUnit.Text = MaterialDensityUnit
    End Sub

    ''' <summary>
    ''' Opens the help with this form as the owner window.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Modulus and density are always read back from the boxes. For a predefined material
            ' this stores the global values those boxes display.
            mModulusOfElasticity = regionalObj.Get_ValidLocalValue(CStr(mModulusOfElasticity), txtModulusOfElasticity.Text, "")
            mDensity = regionalObj.Get_ValidLocalValue(CStr(mDensity), txtDensity.Text, "")
            mMaterial = Me.cboSelectMaterial.SelectedIndex
            ' Tensile strength is read back only for a user-defined material, so a predefined one
            ' keeps the earlier mTensileStrength.
            If cboSelectMaterial.SelectedIndex = 0 Then
                mTensileStrength = regionalObj.Get_ValidLocalValue(CStr(mTensileStrength), txtTensileStrength.Text, "")
            End If
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

End Class
End Namespace
