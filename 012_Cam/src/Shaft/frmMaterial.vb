Option Explicit On
Imports System.Data.SQLite

Namespace Shaft
''' <summary>
''' DWG: frmMaterial
''' </summary>
Friend Class frmMaterial
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' Sub: frmMaterial_FormClosed
    ''' Purpose: sub that occurs when the form closes
    ''' </summary>
    Private Sub frmMaterial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    ''' <summary>
    ''' Sub: frmMaterial_Load
    ''' Purpose: sub that occurs when the form loads.
    ''' </summary>
    Private Sub frmMaterial_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim losFont As New System.Drawing.Font(Font_Name, Font_Size)
            Me.Font = losFont
            Call Assign_strings()

            Call FillCombo()

            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)

            Call HandleFormActivateEvent()

        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub


    ''' <summary>
    ''' Sub: HandleFormActivateEvent
    ''' Purpose: This sub is called from the Form Load event
    ''' </summary>
    Private Sub HandleFormActivateEvent()
        Try
            ' All branches write the same three values. They differ only in whether the saved list
            ' position is restored first.
            If (EditFlag = False) Then
                If (Material <> "") Then

                    cmbSelectMaterial.SelectedIndex = MaterialIndex
                    txtModElasShaft.Text = ModOfElas
                    txtModRigidity.Text = ModOfRigidity
                    txtSpMassShaft.Text = Rho

                Else
                    txtModElasShaft.Text = ModOfElas
                    txtModRigidity.Text = ModOfRigidity
                    txtSpMassShaft.Text = Rho
                End If

            ElseIf EditFlag = True Then
                cmbSelectMaterial.SelectedIndex = MaterialIndex

                txtModElasShaft.Text = ModOfElas
                txtModRigidity.Text = ModOfRigidity
                txtSpMassShaft.Text = Rho
            End If



        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Sub: cmbSelectMaterial_SelectedIndexChanged, 
    ''' this sub occurs when the index of the material combo box is changed
    ''' </summary>
    Private Sub cmbSelectMaterial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectMaterial.SelectedIndexChanged
        Dim Index As Integer
        Dim sCommandText As String


        Dim da As New SQLiteDataAdapter
        Dim ds As New DataSet
        Dim cmd As New SQLiteCommand

        Try
            Index = cmbSelectMaterial.SelectedIndex
            ' Position 0 is the custom entry: the boxes become editable and show the stored values
            ' instead of database ones.
            If Index = 0 Then
                txtModElasShaft.ReadOnly = False
                txtModRigidity.ReadOnly = False
                txtSpMassShaft.ReadOnly = False
                SetBackColorForAllTextBoxes(Me)

                txtModElasShaft.Text = ModOfElas
                txtModRigidity.Text = ModOfRigidity
                txtSpMassShaft.Text = Rho
            Else
                txtModElasShaft.ReadOnly = True
                txtModRigidity.ReadOnly = True
                txtSpMassShaft.ReadOnly = True

                ' Read-only boxes take the group colour so they look inactive.
                txtModElasShaft.BackColor = groupMaterial.BackColor
                txtModRigidity.BackColor = groupMaterial.BackColor
                txtSpMassShaft.BackColor = groupMaterial.BackColor

                ' Material_ID is matched to the list position, so the order of arrMaterialNames
                ' must follow the IDs in Shafts_Material. Position 0 never reaches this query.
                sCommandText = "Select * from Shafts_Material where Material_ID = " & Index
                cmd.Connection = DbConnection
                cmd.CommandText = sCommandText

                da.SelectCommand = cmd
                ' Fill opens the connection if it is closed and closes it again afterwards.
                da.Fill(ds)

                ' Columns are read by position: 2 elasticity, 3 rigidity, 5 specific mass, so
                ' reordering the table shifts them. With no matching row Rows(0) throws, the
                ' generic message shows and the boxes keep their old text.
                txtModElasShaft.Text = ds.Tables(0).Rows(0).Item(2)
                txtModRigidity.Text = ds.Tables(0).Rows(0).Item(3)
                txtSpMassShaft.Text = ds.Tables(0).Rows(0).Item(5)


            End If
        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        Finally
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    '''  Sub: btnOK_Click
    ''' Purpose: sub that occurs when the OK button is clicked
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim losFont As New System.Drawing.Font(Font_Name, Font_Size)
            Dim validValue As Double

            Me.Font = losFont
            Material = cmbSelectMaterial.Text
            MaterialIndex = cmbSelectMaterial.SelectedIndex

            validValue = regionalObj.Get_ValidLocalValue(ModOfElas, txtModElasShaft.Text, "")
            ' A result of 0 leaves the stored value as it was, so zero is never saved here. The
            ' form closes only when all three conversions finish without an exception, and
            ' Material and MaterialIndex are already updated by then.
            If validValue <> 0 Then
                ModOfElas = validValue
            End If

            validValue = regionalObj.Get_ValidLocalValue(ModOfRigidity, txtModRigidity.Text, "")
            If validValue <> 0 Then
                ModOfRigidity = validValue
            End If

            validValue = regionalObj.Get_ValidLocalValue(Rho, txtSpMassShaft.Text, "")
            If validValue <> 0 Then
                Rho = validValue
            End If

            Me.Close()

        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Sub: btnHelp_Click
    ''' Purpose: sub that occurs when the Help button is clicked
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ShowHtmlHelp("SEER_Help.chm", "shafts_design.htm")
        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    '''  Sub: Assign_strings
    ''' Purpose: this sub assigns the strings for the form 
    ''' </summary>
    Private Sub Assign_strings()
        Try
            Me.Text = strSelectMaterial
            lblModulusofElasticity.Text = strModofElasticity
            lblSpecificMass.Text = strSpecificMass
            lblModulusofRigidity.Text = strModofRigidity
            groupMaterial.Text = strMaterial
            lblModRigidity.Text = strUnit_MPA
            lblUnitModofElas.Text = strUnit_MPA
            lblUnitSpMass.Text = strUnit_kgm3
            btnOK.Text = strOk
            btnHelp.Text = strHelp
        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Sub: FillCombo
    ''' Purpose: this sub add items to the Material combo box
    ''' </summary>
    Private Sub FillCombo()
        Try
            Dim Inc As Short

            cmbSelectMaterial.Items.Clear()

            ' Exactly twelve entries are added. arrMaterialNames needs at least that many, and
            ' MaterialIndex must lie between -1 and 11, or the Catch shows the generic message.
            For Inc = 0 To 11
                cmbSelectMaterial.Items.Add(arrMaterialNames(Inc))
            Next Inc

            ' After Items.Clear the index is -1, so a non-negative MaterialIndex raises
            ' SelectedIndexChanged, which fills the boxes. HandleFormActivateEvent runs later and
            ' overwrites them with the stored values.
            cmbSelectMaterial.SelectedIndex = MaterialIndex

        Catch excep As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Sub: txtModElasShaft_LostFocus
    ''' Purpose: this sub occurs when the Modulus of Elasticity textbox loses focus
    ''' </summary>
    Private Sub txtModElasShaft_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtModElasShaft.LostFocus
        Dim inTextVal As Double

        Try

            ' This also runs on read-only boxes, so tabbing out of one after picking a standard
            ' material stores its database value in ModOfElas.
            inTextVal = GetDecimalValue(ModOfElas, txtModElasShaft.Text, "")

            ' Only finite values above zero are kept. For example "7850" is stored, while "0",
            ' "-3" or text that fails to convert puts the previous value back in the box.
            If inTextVal > 0 And inTextVal < Double.MaxValue Then
                ModOfElas = inTextVal
                txtModElasShaft.Text = ModOfElas
            Else
                txtModElasShaft.Text = ModOfElas
            End If

        Catch excep As Exception
            txtModElasShaft.Text = ModOfElas
        End Try
    End Sub

    ''' <summary>
    ''' Sub: txtModRigidity_LostFocus
    ''' Purpose:this sub occurs when the Modulus of Rigidity textbox loses focus
    ''' </summary>
    Private Sub txtModRigidity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtModRigidity.LostFocus
        Dim inTextVal As Double

        Try

            inTextVal = GetDecimalValue(ModOfRigidity, txtModRigidity.Text, "")

            If inTextVal > 0 And inTextVal < Double.MaxValue Then
                ModOfRigidity = inTextVal
                txtModRigidity.Text = ModOfRigidity
            Else
                txtModRigidity.Text = ModOfRigidity
            End If

        Catch excep As Exception
            txtModRigidity.Text = ModOfRigidity
        End Try
    End Sub

    ''' <summary>
    ''' Sub: txtSpMassShaft_LostFocus
    ''' Purpose: this sub occurs when the Specific Mass textbox loses focus
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub txtSpMassShaft_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpMassShaft.LostFocus
        Dim inTextVal As Double

        Try
            inTextVal = GetDecimalValue(Rho, txtSpMassShaft.Text, "")

            If inTextVal > 0 And inTextVal < Double.MaxValue Then
                Rho = inTextVal
                txtSpMassShaft.Text = Rho
            Else
                txtSpMassShaft.Text = Rho
            End If

        Catch excep As Exception
            txtSpMassShaft.Text = Rho
        End Try
    End Sub

    ''' <summary>
    ''' Sub: ShowHtmlHelp
    ''' Purpose: this sub displays the Html help file when called
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    ''' <summary>
    ''' Sub: frmMaterial_HelpRequested
    ''' Purpose: calls the sub ShowHtmlHelp
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="hlpevent">HelpEventArgs</param>
    Private Sub frmMaterial_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Errors here are dropped without a message, unlike btnHelp_Click.
        Try
            ShowHtmlHelp("SEER_Help.chm", "shafts_design.htm")
        Catch excep As Exception
        End Try
    End Sub

End Class
End Namespace
