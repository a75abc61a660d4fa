' Lets the user pick a worm material and a matching wheel material from the WormGear_Material
' table over the shared SQLite connection, and shows that pair's stresses and strength. Choosing a
' worm material reloads the wheel-material list and selects its first entry. That selection in
' turn queries the row for that exact pair and copies its stresses and factors into text boxes and
' into variables declared outside this class. Both handlers discard any exception. Load restores a
' wheel selection from a public field, then applies the shared font and styling; the Help button
' and F1 open the same help topic.
Imports System.Data.SQLite
Imports SEERCommon

Namespace WormGear
Friend Class frmMaterial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets this index before showing the form, and Load applies it to the
    ''' wheel-material combo.
    ''' </summary>
    Public comboSelectMaterialWG_selectedIndex As Integer

    Private Sub comboSelectMaterialW_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSelectMaterialW.SelectedIndexChanged

        Dim myAdapter As New SQLiteDataAdapter
        Dim myData As New DataSet
        Dim sqlQuery As String
        Dim sqlCmd As New SQLiteCommand

        Try
            comboSelectMaterialWG.Items.Clear()
            ' W_ID is the worm combo index offset by 4, so index 0 queries W_ID 4.
            sqlQuery = "Select * from WormGear_Material where W_ID=" & comboSelectMaterialW.SelectedIndex + 4
            sqlCmd.Connection = DbConnection
            sqlCmd.CommandText = sqlQuery
            myAdapter.SelectCommand = sqlCmd
            myAdapter.Fill(myData)

            For i As Integer = 0 To myData.Tables(0).Rows.Count - 1
                ' The third column holds a 1-based position in ArrayMaterial, so a value of 3 adds
                ' ArrayMaterial(2).
                comboSelectMaterialWG.Items.Add(ArrayMaterial(myData.Tables(0).Rows(i)(2) - 1))
            Next

            ' Selecting the first entry raises comboSelectMaterialWG_SelectedIndexChanged, which
            ' loads that pair's values.
            comboSelectMaterialWG.SelectedIndex = 0

        Catch ex As Exception
        End Try

    End Sub

    Private Sub comboSelectMaterialWG_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSelectMaterialWG.SelectedIndexChanged

        Dim myAdapter As New SQLiteDataAdapter
        Dim myData As New DataSet
        Dim sqlQuery As String
        Dim sqlCmd As New SQLiteCommand

        Try
            ' WG_ID is 1-based, so worm index 1 with wheel index 0 queries W_ID 5 and WG_ID 1.
            sqlQuery = "Select * from WormGear_Material where W_ID=" & comboSelectMaterialW.SelectedIndex + 4 & " and WG_ID=" & comboSelectMaterialWG.SelectedIndex + 1
            sqlCmd.Connection = DbConnection
            sqlCmd.CommandText = sqlQuery
            myAdapter.SelectCommand = sqlCmd
            myAdapter.Fill(myData)

            ' A nonzero row count converts to True; with no match, the text boxes and material
            ' values keep their earlier contents.
            If myData.Tables(0).Rows.Count Then
                txtBendingStressWG.Text = regionalObj.FormatNumber(myData.Tables(0).Rows(0).Item("sb2"), "")
                txtContactStressWG.Text = regionalObj.FormatNumber(myData.Tables(0).Rows(0).Item("sc2"), "")
                txtTensileStrengthWG.Text = regionalObj.FormatNumber(myData.Tables(0).Rows(0).Item("UTS"), "")

                txtBendingStressW.Text = regionalObj.FormatNumber(myData.Tables(0).Rows(0).Item("sb1"), "")
                txtContactStressW.Text = regionalObj.FormatNumber(myData.Tables(0).Rows(0).Item("sc1"), "")

                ' Only the first matching row supplies these values, none of which are declared in
                ' this class.
                materialCombinatioID = myData.Tables(0).Rows(0).Item("C_ID")
                materialFactor_Y = myData.Tables(0).Rows(0).Item("Factor_Y")
                materialFactor_K3 = myData.Tables(0).Rows(0).Item("Factor_K3")
                materialFactor_Yw = myData.Tables(0).Rows(0).Item("Factor_Yw")
                materialE_red = myData.Tables(0).Rows(0).Item("E_red")
                materialContactStress = myData.Tables(0).Rows(0).Item("Cont_Stress")
                materialBendingStress = myData.Tables(0).Rows(0).Item("Bend_Stress")
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Returning OK tells the caller the selection was confirmed.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmMaterial_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Applying the stored index raises the wheel handler, which fills the stress fields for
        ' the current worm selection before the form appears.
        comboSelectMaterialWG.SelectedIndex = comboSelectMaterialWG_selectedIndex

        Dim myFont As New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = myFont
        Globals.SetFlatStyleForAllButtons(Me)
        Globals.SetBackColorForAllTextBoxes(Me)
    End Sub

    Private Sub ShowHtmlHelp(ChmHelpFileName As String, HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")
    End Sub

    Private Sub frmMaterial_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")
    End Sub
End Class
End Namespace
