''' <summary>
''' Splits a total correction, read from txtTotalCor into Tot_Corr, into two values exposed as
''' Fin_X1 and Fin_X2 for the code that shows the form. The caller sets Geartype, Z1, Z2 and the
''' lblAC_ strings before the form loads, and Load fills cboCorrMethods from them. Each selection
''' brings one group box into view and recomputes the pair. When Geartype is 1 the second value is
''' the total plus the first, otherwise the total minus it. The input, percentage and track bar
''' handlers keep Fin_X1 and Fin_X2 current, and closing the form replaces non-finite results with 0
''' and the total.
''' </summary>
Public Class frmCorrectionMethods
    ''' <summary>
    ''' Set in Load, rounded to 4 decimals, and refreshed by the percentage handlers; the other
    ''' handlers rely on the Load value.
    ''' </summary>
    Dim Tot_Corr As Double
    Dim PercentageVal As Double
    ''' <summary>
    ''' Z1 and Z2 weight the proportional split, so their sum must not be zero for that method to
    ''' give finite values.
    ''' </summary>
    Public Z1 As Integer
    Public Z2 As Integer
    Dim X1 As Double
    Dim X2 As Double
    ''' <summary>
    ''' Results read back after the form closes; every method handler writes both, and FormClosed
    ''' resets them if either is NaN or infinite.
    ''' </summary>
    Public Fin_X1 As Double
    Public Fin_X2 As Double
    ''' <summary>
    ''' 1 offers two methods and adds X1 to the total; any other value offers four and subtracts X1.
    ''' </summary>
    Public Geartype As Short
    ''' <summary>
    ''' Display texts for the method list; the item order they are added in decides which Case each
    ''' SelectedIndex maps to.
    ''' </summary>
    Public lblAC_X1Eqlto0 As String
    Public lblAC_ProportionatewithSizes As String
    Public lblAC_X1Asinput As String
    Public lblAC_Percentage As String
    Dim temp As Double

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Try
            Tot_Corr = txtTotalCor.Text
            ' Track bar units are ten-thousandths of a percent, e.g. a value of 250000 gives 25,
            ' so X1 = Tot_Corr * 25 / 100; with Tot_Corr 0.8 and Geartype 0 that is X1 0.2 and X2
            ' 0.6.
            PercentageVal = Convert.ToDouble(TrackBar1.Value) / 10000.0
            ' Writing txtPercentage here does not recompute, because its handler only acts while
            ' that box has focus.
            txtPercentage.Text = Math.Round(PercentageVal, 2)
            txtOpt4_X1.Text = Math.Round(((Tot_Corr * PercentageVal) / 100.0), 4)
            If Geartype = 1 Then
                txtOpt4_X2.Text = Math.Round(Tot_Corr + txtOpt4_X1.Text, 4)
            Else
                txtOpt4_X2.Text = Math.Round(Tot_Corr - txtOpt4_X1.Text, 4)
            End If
            ' Final values are parsed back from the rounded text, so they carry 4 decimals; any
            ' conversion error is swallowed and leaves the previous values.
            Fin_X1 = txtOpt4_X1.Text
            Fin_X2 = txtOpt4_X2.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtOpt3_X1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOpt3_X1.TextChanged

        If Geartype = 1 Then
            temp = 0
            ' A failed parse sets temp to 0, so non-numeric input counts as X1 = 0 in this branch.
            Double.TryParse(sender.Text, temp)
            Try
                Fin_X1 = temp
                txtOpt3_X2.Text = Math.Round(Tot_Corr + temp, 4)
                Fin_X2 = txtOpt3_X2.Text
            Catch ex As Exception
            End Try
        ElseIf Geartype = 0 Then
            Dim num As Double
            ' Here unparsable input changes nothing, so the last valid X1 and X2 stay in force.
            If Double.TryParse(sender.Text, num) Then
                If sender.Text = Nothing Then
                    temp = 0
                Else
                    temp = sender.Text
                End If

                Try
                    Fin_X1 = temp
                    txtOpt3_X2.Text = Math.Round(Tot_Corr - temp, 4)
                    Fin_X2 = txtOpt3_X2.Text
                Catch ex As Exception
                    Fin_X1 = 0
                    Fin_X2 = txtOpt3_X2.Text
                End Try
            Else
                If sender.textlength > 0 Then
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typed percentages are clamped to 0..100 and pushed to the track bar, mirroring
    ''' TrackBar1_Scroll.
    ''' </summary>
    Private Sub txtPercentage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPercentage.TextChanged
        ' The focus check separates user typing from the programmatic writes made by Load and
        ' TrackBar1_Scroll.
        If txtPercentage.Focused Then
            Try
                Dim num As Double
                ' Replacing the text while focused raises this event again, which then runs with
                ' the corrected value.
                If Double.TryParse(txtPercentage.Text, num) = False Then
                    txtPercentage.Text = 0
                ElseIf txtPercentage.Text > 100 Then
                    txtPercentage.Text = 100
                ElseIf txtPercentage.Text < 0 Then
                    txtPercentage.Text = 0
                End If
                Tot_Corr = txtTotalCor.Text
                TrackBar1.Value = txtPercentage.Text * 10000.0
                TrackBar1.Update()
                ' Scaled by 100 and later divided by 10000, so the net factor is percent / 100,
                ' e.g. 25 gives Tot_Corr * 0.25.
                PercentageVal = (txtPercentage.Text) * 100.0
                Dim Corr_val As Double
                Corr_val = ((Tot_Corr * PercentageVal) / 10000.0)
                Dim Corr_Val1 As Double
                If Geartype = 1 Then
                    Corr_Val1 = Tot_Corr + Corr_val
                Else
                    Corr_Val1 = Tot_Corr - Corr_val
                End If
                txtOpt4_X1.Text = Math.Round(Corr_val, 4)
                txtOpt4_X2.Text = Math.Round(Corr_Val1, 4)
                Fin_X1 = txtOpt4_X1.Text
                Fin_X2 = txtOpt4_X2.Text
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows one group box by placing it at y = 73 and parks the others at y = 1000, then computes
    ''' Fin_X1 and Fin_X2 for the chosen method.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCorrMethods.SelectedIndexChanged
        If Geartype = 1 Then
            Select Case cboCorrMethods.SelectedIndex
                Case 0
                    GRB1.Location = New Point(6, 73)
                    GRB2.Location = New Point(6, 1000)
                    GRB3.Location = New Point(6, 1000)
                    GRB4.Location = New Point(6, 1000)
                Case 1
                    GRB1.Location = New Point(6, 1000)
                    GRB2.Location = New Point(6, 1000)
                    GRB3.Location = New Point(6, 73)
                    GRB4.Location = New Point(6, 1000)
            End Select
        Else
            Select Case cboCorrMethods.SelectedIndex
                Case 0
                    GRB1.Location = New Point(6, 73)
                    GRB2.Location = New Point(6, 1000)
                    GRB3.Location = New Point(6, 1000)
                    GRB4.Location = New Point(6, 1000)
                Case 1
                    GRB1.Location = New Point(6, 1000)
                    GRB2.Location = New Point(6, 73)
                    GRB3.Location = New Point(6, 1000)
                    GRB4.Location = New Point(6, 1000)
                Case 2
                    GRB1.Location = New Point(6, 1000)
                    GRB2.Location = New Point(6, 1000)
                    GRB3.Location = New Point(6, 73)
                    GRB4.Location = New Point(6, 1000)
                Case 3
                    GRB1.Location = New Point(6, 1000)
                    GRB2.Location = New Point(6, 1000)
                    GRB3.Location = New Point(6, 1000)
                    GRB4.Location = New Point(6, 73)
            End Select
        End If
        ' With a zero total, Load lists only the input method, so the input group box is forced
        ' into view whatever the index.
        If Tot_Corr = 0 Then
            GRB1.Location = New Point(6, 1000)
            GRB2.Location = New Point(6, 1000)
            GRB3.Location = New Point(6, 73)
            GRB4.Location = New Point(6, 1000)
        End If
        If Geartype = 1 Then
            Select Case cboCorrMethods.SelectedIndex
                Case 0
                    ' X1 fixed at 0, so the second value equals the total text.
                    txtOpt1_X1.Text = 0
                    txtOpt1_X2.Text = txtTotalCor.Text
                    Fin_X1 = CDbl_Ex(txtOpt1_X1.Text)
                    Fin_X2 = CDbl_Ex(txtOpt1_X2.Text)

                Case 1
                    temp = 0
                    Double.TryParse(txtOpt3_X1.Text, temp)
                    txtOpt3_X2.Text = Math.Round(Tot_Corr + temp, 4)
                    Fin_X1 = temp
                    Fin_X2 = CDbl_Ex(txtOpt3_X2.Text)
            End Select
        Else
            Select Case cboCorrMethods.SelectedIndex
                Case 0

                    txtOpt1_X1.Text = 0
                    txtOpt1_X2.Text = txtTotalCor.Text
                    Fin_X1 = CDbl_Ex(txtOpt1_X1.Text)
                    Fin_X2 = CDbl_Ex(txtOpt1_X2.Text)

                Case 1
                    ' Splits the total by Z1's share, e.g. Tot_Corr 0.6, Z1 20, Z2 40 gives X1 0.2
                    ' and X2 0.4.
                    txtOpt2_X1.Text = Math.Round(((Tot_Corr * Z1) / (Z1 + Z2)), 4)
                    txtOpt2_X2.Text = Math.Round(Tot_Corr - txtOpt2_X1.Text, 4)
                    Fin_X1 = CDbl_Ex(txtOpt2_X1.Text)
                    Fin_X2 = CDbl_Ex(txtOpt2_X2.Text)

                Case 2
                    temp = 0
                    Double.TryParse(txtOpt3_X1.Text, temp)
                    txtOpt3_X2.Text = Math.Round(Tot_Corr - temp, 4)
                    Fin_X1 = temp
                    Fin_X2 = CDbl_Ex(txtOpt3_X2.Text)

                Case 3
                    ' Percentage results are already held in the txtOpt4 boxes, which Load resets
                    ' to 0 and the total.
                    Fin_X1 = CDbl_Ex(txtOpt4_X1.Text)
                    Fin_X2 = CDbl_Ex(txtOpt4_X2.Text)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Closing is all Apply does; the caller reads Fin_X1 and Fin_X2 once FormClosed has run.
    ''' </summary>
    Private Sub BtnApply_CorrMethod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Apply.Click
        Me.Close()
    End Sub

    Private Sub frmCorrectionMethods_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' A zero Z1 + Z2 or bad text can leave NaN or Infinity; the fallback is X1 = 0 and X2
            ' = Tot_Corr.
            If (Double.IsInfinity(Fin_X1) Or Double.IsNaN(Fin_X1) Or Double.IsInfinity(Fin_X2) Or Double.IsNaN(Fin_X2)) Then
                Fin_X1 = 0
                Fin_X2 = Tot_Corr
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Any failure in the font, unit or list setup is swallowed, leaving the steps after the
    ''' failing one undone.
    ''' </summary>
    Private Sub frmCorrectionMethods_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim FontString As String
            Dim FontSize As Single
            Dim TempValue As Object
            Dim Index As Integer
            Dim ResHandle As Long
            Dim Reg As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            Dim DB As New SEERCommon.SEERDataBaseClass("DTSEERV19")
            Dim REG1 As New SEERCommon.SEERRegistryClass("DTSEERV19")
            Dim RESC As New SEERCommon.SEERResourceClass("DTSEERV19", "SpurGear.drx")
            If IsNothing(RESC) Then Throw New Exception
            RESC.ReadResourceString(ResHandle)
            Index = 1
            FontString = RESC.LoadResourceString(ResHandle, Index)
            If FontString = "" Then Throw New Exception
            Index = Index + 1
            If IsNumeric(RESC.LoadResourceString(ResHandle, Index)) = True Then
                ' Font size from the resource is converted to the local decimal format and
                ' validated against the current font size; non-numeric text falls back to 8
                ' points.
                TempValue = Reg.Convert_DecimalNumToLocalisedDecimalNum((RESC.LoadResourceString(ResHandle, Index)))
                FontSize = CSng(CStr(CDbl(Reg.Get_ValidLocalValue(Me.Font.SizeInPoints, TempValue, ""))))
            Else
                FontSize = 8
            End If
            FontSize = Math.Round(FontSize)
            Dim drawFont As New System.Drawing.Font(FontString, FontSize)
            Me.Font = drawFont
            Dim SeApp As SolidEdge.Framework.Interop.Application
            Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
            Dim seSettings As SolidEdge.Framework.Interop.UnitsOfMeasure
            ' Attaches to a running Solid Edge instance and needs an active document to read its
            ' units.
            SeApp = GetObject(, "SolidEdge.Application")
            seDoc = SeApp.ActiveDocument
            seSettings = seDoc.UnitsOfMeasure
            Dim uni As String
            uni = seSettings.FormatUnit(1, 0.0, 0)
            ' The unit text comes from formatting 0.0 with the document's units; its first
            ' character is dropped before it is shown on each label.
            Label11.Text = uni.Substring(1)
            Label12.Text = uni.Substring(1)
            Label13.Text = uni.Substring(1)
            Label14.Text = uni.Substring(1)
            Label15.Text = uni.Substring(1)
            Label16.Text = uni.Substring(1)
            Label17.Text = uni.Substring(1)
            Label18.Text = uni.Substring(1)
            Label19.Text = uni.Substring(1)

            ' An empty box gives a zero total, which limits the list to the input method and
            ' disables it.
            If txtTotalCor.Text = Nothing Then
                Tot_Corr = 0
            Else
                Tot_Corr = Math.Round(CDbl(txtTotalCor.Text), 4)
            End If
            ' Clearing resets SelectedIndex to -1, so setting it to 0 below raises
            ' SelectedIndexChanged and computes the first Fin_X1 and Fin_X2 with the new Tot_Corr.
            cboCorrMethods.Items.Clear()
            If Geartype = 1 Then
                If Tot_Corr = 0 Then
                    cboCorrMethods.Items.Add(lblAC_X1Asinput)
                    cboCorrMethods.Enabled = False
                Else
                    cboCorrMethods.Items.Add(lblAC_X1Eqlto0)
                    cboCorrMethods.Items.Add(lblAC_X1Asinput)
                End If
            Else
                If Tot_Corr = 0 Then
                    cboCorrMethods.Items.Add(lblAC_X1Asinput)
                    cboCorrMethods.Enabled = False
                Else
                    cboCorrMethods.Items.Add(lblAC_X1Eqlto0)
                    cboCorrMethods.Items.Add(lblAC_ProportionatewithSizes)
                    cboCorrMethods.Items.Add(lblAC_X1Asinput)
                    cboCorrMethods.Items.Add(lblAC_Percentage)
                End If

            End If
            cboCorrMethods.SelectedIndex = 0
            X1 = 0
            If Geartype = 1 Then
                X2 = Tot_Corr + X1
            Else
                X2 = Tot_Corr - X1
            End If
            ' Percentage controls start at 0 percent, that is X1 = 0 and X2 = Tot_Corr.
            TrackBar1.Value = 0
            txtOpt4_X1.Text = 0
            txtOpt4_X2.Text = Tot_Corr
            txtPercentage.Text = 0

            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Text that compares equal to Nothing, such as an empty box, becomes 0 instead of raising a
    ''' conversion error.
    ''' </summary>
    Function CDbl_Ex(ByVal value As Object) As Double
        If value = Nothing Then
            CDbl_Ex = 0
        Else
            CDbl_Ex = CDbl(value)
        End If

    End Function
End Class
