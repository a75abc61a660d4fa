' Lets the user pick a beam material and view or edit its modulus of elasticity, modulus of
' rigidity and specific mass, keeping them in step with the Beams object reached through a
' frmBeams instance. On load, captions are set, the combo is filled from ArrayMaterials and
' positioned at MaterialIndex, and the Beams values are then copied into or out of the text boxes.
' Choosing the first entry gives editable default values, while any other entry loads fixed values
' from the Shafts_Material table. Each text box re-validates its value on losing focus, and OK
' stores the index, material name and accepted values back before closing.
Imports System.Data.SQLite

Namespace Beam
Friend Class frmMaterial
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Adapter, data set and command are form fields reused on every material change, so each query
    ''' must reset their parameters and rows first.
    ''' </summary>
    Private DataAdapter1 As New SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New SQLiteCommand


    ''' <summary>
    ''' Run last in Load, after FillCombo has already filled the text boxes through the combo's
    ''' change event, so the branch chosen here decides whether those values win or the Beams values
    ''' replace them.
    ''' </summary>
    Private Sub HandleFormActivateEvent()
        Dim BeamsObj As New frmBeams
        Try
            ' Outside edit mode with no material chosen yet, the combo-supplied values are pushed
            ' into Beams; in every other case Beams is the source and overwrites the text boxes.
            If EditFlag = False Then 'assign data from our beams object
                If BeamsObj.Beams.MaterialSelected <> "" Then
                    With BeamsObj.Beams
                        cboMaterial.SelectedIndex = MaterialIndex
                        txtModulusOFElasticity.Text = .ModulusOfElasticity
                        txtSpecificMass.Text = .SpecificMass
                        txtModulusOfRigidity.Text = .ModulusOfRigidity
                    End With
                Else
                    With BeamsObj.Beams
                        .ModulusOfElasticity = txtModulusOFElasticity.Text
                        .SpecificMass = txtSpecificMass.Text
                        .ModulusOfRigidity = txtModulusOfRigidity.Text
                    End With
                End If
            ElseIf EditFlag = True Then
                With BeamsObj.Beams
                    cboMaterial.SelectedIndex = MaterialIndex
                    txtModulusOFElasticity.Text = .ModulusOfElasticity
                    txtSpecificMass.Text = .SpecificMass
                    txtModulusOfRigidity.Text = .ModulusOfRigidity
                End With
            End If
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try
    End Sub

    Private Sub frmMaterial_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub


    Private Sub frmMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested


        Try

            ShowHtmlHelp("sesync.chm", "Beams_DesignTab.htm")

        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Order matters: captions and font first, then FillCombo (which fires SelectedIndexChanged),
    ''' then styling, and HandleFormActivateEvent last so it can override what the combo event
    ''' wrote.
    ''' </summary>
    Private Sub frmMaterial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            AssignStrings()
            FillCombo()
            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)
            HandleFormActivateEvent()
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try

    End Sub

    ''' <summary>
    ''' The combo index doubles as the Material_ID key, so entry 2 reads the row whose Material_ID
    ''' is 2.
    ''' </summary>
    Private Sub cboMaterial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMaterial.SelectedIndexChanged
        Dim UserIndex As Integer
        Dim Query As String

        Try
            UserIndex = cboMaterial.SelectedIndex
            ' Entry 0 is a user-defined material: defaults of 210000 MPa, 81000 MPa and 7850 kg/m3
            ' are filled in and the boxes are left editable with their normal colour.
            If UserIndex = 0 Then
                With Me
                    txtModulusOFElasticity.Text = 210000
                    txtModulusOfRigidity.Text = 81000
                    txtSpecificMass.Text = 7850
                    txtModulusOFElasticity.ReadOnly = False
                    txtModulusOfRigidity.ReadOnly = False
                    txtSpecificMass.ReadOnly = False
                    Globals.SetBackColorForAllTextBoxes(Me)
                End With
            Else
                ' Database materials are locked: boxes become read-only and take the group box
                ' colour so they look disabled.
                With Me
                    txtModulusOFElasticity.ReadOnly = True
                    txtModulusOfRigidity.ReadOnly = True
                    txtSpecificMass.ReadOnly = True
                    txtModulusOFElasticity.BackColor = GroupBox1.BackColor
                    txtModulusOfRigidity.BackColor = GroupBox1.BackColor
                    txtSpecificMass.BackColor = GroupBox1.BackColor
                    Query = "Select * from Shafts_Material where Material_ID = @MaterialID"
                    SqlCommand.Connection = Dbconnection
                    SqlCommand.CommandText = Query
                    ' Needed because SqlCommand is shared; without clearing, a second selection
                    ' would add another @MaterialID parameter.
                    SqlCommand.Parameters.Clear()
                    SqlCommand.Parameters.AddWithValue("@MaterialID", UserIndex)
                    DataAdapter1.SelectCommand = SqlCommand
                    ' Fill appends rows to an existing table, so clearing keeps Rows(0) the row
                    ' for the current selection rather than an earlier one.
                    DataSet1.Clear()
                    DataAdapter1.Fill(DataSet1)
                    ' Columns 2, 3 and 5 hold elasticity, rigidity and specific mass; if no row
                    ' matches, Rows(0) throws and the general error message is shown.
                    .txtModulusOFElasticity.Text = DataSet1.Tables(0).Rows(0).Item(2)
                    .txtModulusOfRigidity.Text = DataSet1.Tables(0).Rows(0).Item(3)
                    .txtSpecificMass.Text = DataSet1.Tables(0).Rows(0).Item(5)
                End With
            End If
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Index and material text are always stored, but each number is copied only when
    ''' Get_ValidLocalValue returns a nonzero result for its text.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim BeamsObj As New frmBeams

        Try
            MaterialIndex = cboMaterial.SelectedIndex
            BeamsObj.Beams.MaterialSelected = cboMaterial.Text
            If regionalObj.Get_ValidLocalValue(BeamsObj.Beams.ModulusOfElasticity, txtModulusOFElasticity.Text, "") <> 0 Then BeamsObj.Beams.ModulusOfElasticity = txtModulusOFElasticity.Text
            If regionalObj.Get_ValidLocalValue(BeamsObj.Beams.ModulusOfRigidity, txtModulusOfRigidity.Text, "") <> 0 Then BeamsObj.Beams.ModulusOfRigidity = txtModulusOfRigidity.Text
            If regionalObj.Get_ValidLocalValue(BeamsObj.Beams.SpecificMass, txtSpecificMass.Text, "") <> 0 Then BeamsObj.Beams.SpecificMass = txtSpecificMass.Text
            Me.Close()
        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Any failure while applying font or captions is swallowed, so the form still opens with its
    ''' designer text.
    ''' </summary>
    Private Sub AssignStrings()
        Try

            Dim f As New System.Drawing.Font(Font_Name, Font_Size)
            Me.Font = f

            Text = strMaterialFormCaption
            lblMaterial.Text = strMaterial
            lblModulusOfElasticity.Text = strModulusOfElasticity
            lblModulusOfRigidity.Text = strModulusOfRigidity
            lblSpecificMass.Text = strSpecificMass
            lblUnitModulusOfElasticity.Text = strUnitMPa
            lblUnitMoulusOfRigidity.Text = strUnitMPa
            lblUnitSpecifiMass.Text = strUnitKgPerM3
            btnOK.Text = strOK
            btnHelp.Text = strHelp

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Setting SelectedIndex here raises SelectedIndexChanged whenever the index differs, which
    ''' fills the text boxes before HandleFormActivateEvent runs.
    ''' </summary>
    Private Sub FillCombo()
        Dim intCount As Short
        Try
            cboMaterial.Items.Clear()
            For intCount = 0 To UBound(ArrayMaterials)
                cboMaterial.Items.Add(ArrayMaterials(intCount))
            Next
            cboMaterial.SelectedIndex = MaterialIndex
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The box is first reset to the stored value, then replaced by the parsed value only when it
    ''' lies strictly between 0 and Double.MaxValue; entering 0 or a negative number leaves Beams
    ''' unchanged and shows the old value again.
    ''' </summary>
    Private Sub txtModulusOFElasticity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtModulusOFElasticity.LostFocus
        ' Any error in parsing or formatting skips to the next statement instead of leaving the
        ' event handler.
        On Error Resume Next
        Dim tsValue As Double
        Dim parentObject As New frmBeams
        tsValue = regionalObj.Get_ValidLocalValue(parentObject.Beams.ModulusOfElasticity, txtModulusOFElasticity.Text, "")
        txtModulusOFElasticity.Text = regionalObj.FormatNumber(parentObject.Beams.ModulusOfElasticity, "")
        If tsValue > 0 And tsValue < Double.MaxValue Then
            parentObject.Beams.ModulusOfElasticity = tsValue
            txtModulusOFElasticity.Text = regionalObj.FormatNumber(tsValue, "")
        Else
            txtModulusOFElasticity.Text = regionalObj.FormatNumber(parentObject.Beams.ModulusOfElasticity, "")
        End If

    End Sub
    ''' <summary>
    ''' Same validation as for the modulus of elasticity, applied to the specific mass: only results
    ''' above 0 and below Double.MaxValue are stored.
    ''' </summary>
    Private Sub txtSpecificMass_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpecificMass.LostFocus
        On Error Resume Next
        Dim tsValue As Double
        Dim parentObject As New frmBeams
        tsValue = regionalObj.Get_ValidLocalValue(parentObject.Beams.SpecificMass, txtSpecificMass.Text, "")
        txtSpecificMass.Text = regionalObj.FormatNumber(parentObject.Beams.SpecificMass, "")
        If tsValue > 0 And tsValue < Double.MaxValue Then
            parentObject.Beams.SpecificMass = tsValue
            txtSpecificMass.Text = regionalObj.FormatNumber(tsValue, "")
        Else
            txtSpecificMass.Text = regionalObj.FormatNumber(parentObject.Beams.SpecificMass, "")
        End If

    End Sub
    ''' <summary>
    ''' Same validation again for the modulus of rigidity; rejected input is replaced by the
    ''' formatted stored value.
    ''' </summary>
    Private Sub txtModulusOfRigidity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtModulusOfRigidity.LostFocus
        On Error Resume Next
        Dim tsValue As Double
        Dim parentObject As New frmBeams
        tsValue = regionalObj.Get_ValidLocalValue(parentObject.Beams.ModulusOfRigidity, txtModulusOfRigidity.Text, "")
        txtModulusOfRigidity.Text = regionalObj.FormatNumber(parentObject.Beams.ModulusOfRigidity, "")
        If tsValue > 0 And tsValue < Double.MaxValue Then
            parentObject.Beams.ModulusOfRigidity = tsValue
            txtModulusOfRigidity.Text = regionalObj.FormatNumber(tsValue, "")
        Else
            txtModulusOfRigidity.Text = regionalObj.FormatNumber(parentObject.Beams.ModulusOfRigidity, "")
        End If

    End Sub

    ''' <summary>
    ''' Shared by the Help button and the F1 HelpRequested handler, both of which open the same
    ''' topic.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click


        Try

            ShowHtmlHelp("sesync.chm", "Beams_DesignTab.htm")

        Catch ex As Exception
            MsgBox(strErrorGeneral, vbInformation, ComponentTitle)
        End Try

    End Sub
End Class
End Namespace
