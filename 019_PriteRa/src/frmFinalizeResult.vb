' Shows a gear pair's tooth counts, normal module, center distance, helix angle and pressure angle
' in the units of the active Solid Edge document, lets the user edit them and returns the results
' through public fields. The caller fills the Temp fields, Geartype and the three lblAC_ captions
' before the form is shown. Load converts the Temp values into the document's units, and
' LostFocus1 and FormClosed convert edits back to millimeters and degrees. TextChanged filters
' typing and recomputes the center distance through CDChange, and the teeth-type combo sets
' TeethType. Every handler swallows its own exceptions.
Imports SolidEdge.Framework.Interop
Imports SEERCommon
Public Class frmFinalizeResult
    ''' <summary>
    ''' Values exchanged with the caller, kept as text: tooth counts, module and center distance in
    ''' millimeters, and helix and pressure angles in degrees.
    ''' </summary>
    Public TempZ1 As String
    Public TempZ2 As String
    Public TempMn As String
    Public TempCD As String
    Public TempHA As String
    Public TempPA As String
    ''' <summary>
    ''' Chooses the center-distance formula in CDChange and which teeth-type choices are offered; 0
    ''' is the case that sums the tooth counts.
    ''' </summary>
    Public Geartype As Short
    ''' <summary>
    ''' Index of the chosen teeth-type entry, from 0 to 2; it stays 0 unless the combo selection
    ''' changes.
    ''' </summary>
    Public TeethType As Short = 0
    ''' <summary>
    ''' Set from the running Solid Edge session in Load and cleared in FormClosed; lDoc supplies the
    ''' unit conversions that the handlers rely on.
    ''' </summary>
    Dim lApp As SolidEdge.Framework.Interop.Application
    Dim lDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

    ''' <summary>
    ''' Captions for the teeth-type combo; they must be filled before Load, which adds them as
    ''' items.
    ''' </summary>
    Public lblAC_NA As String
    Public lblAC_StubbedGear As String
    Public lblAC_LongGear As String
    ''' <summary>
    ''' Closes the dialog; FormClosed takes the values and releases the Solid Edge references.
    ''' </summary>
    Private Sub btn_Ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Apply.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Copies the displayed text back into the Temp fields, the lengths and angles converted from
    ''' the document's units to millimeters and degrees as LostFocus1 does. A failed conversion
    ''' leaves that field and every later one unchanged; a Load that did not reach the document
    ''' leaves all of them unchanged.
    ''' </summary>
    Private Sub frmFinalizeResult_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If IsNothing(lDoc) Then Throw New Exception
            ' CInt rounds, so "20.6" is stored as "21".
            TempZ1 = CInt(txt_Z1.Text)
            TempZ2 = CInt(txt_Z2.Text)
            ' Multiplying by 1000, or by 180/π for angles, undoes the division by 1000 and the
            ' π/180 factor that Load applies before FormatUnit.
            TempMn = lDoc.UnitsOfMeasure.ParseUnit(1, txt_Mn.Text) * 1000
            TempCD = lDoc.UnitsOfMeasure.ParseUnit(1, txt_CD.Text) * 1000
            TempHA = lDoc.UnitsOfMeasure.ParseUnit(2, txt_HelixAngle.Text) * 180 / Math.PI
            TempPA = lDoc.UnitsOfMeasure.ParseUnit(2, txt_PressureAngle.Text) * 180 / Math.PI
        Catch ex As Exception

        End Try
        lApp = Nothing
        lDoc = Nothing
    End Sub
    Private Sub frmFinalizeResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim llResId As Long
        Dim liPos As Integer
        Dim lsFontName As String
        Dim lsFontSize As String
        Dim lfiSize As Single
        Dim loUserData As Object

        Try
            ' Resource strings at positions 1 and 2 hold the font name and size. An empty name
            ' raises and skips the rest of Load, so the Solid Edge connection is never made and
            ' lDoc stays Nothing.
            Dim loReg As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            Dim RM As New SEERCommon.SEERDataBaseClass("DTSEERV19")
            Dim SEERRegistry As New SEERCommon.SEERRegistryClass("DTSEERV19")
            Dim rm1 As New SEERCommon.SEERResourceClass("DTSEERV19", "SpurGear.drx")


            If IsNothing(rm1) Then
                Throw New Exception
            End If

            rm1.ReadResourceString(llResId)

            liPos = 1
            lsFontName = rm1.LoadResourceString(llResId, liPos)

            If lsFontName = "" Then
                Throw New Exception
            End If

            liPos = liPos + 1

            ' A numeric size is localized and checked against the current font size by
            ' Get_ValidLocalValue; otherwise 8 points is used. The result is rounded to whole
            ' points, so 8.6 becomes 9.
            If IsNumeric(rm1.LoadResourceString(llResId, liPos)) Then
                loUserData = loReg.Convert_DecimalNumToLocalisedDecimalNum(rm1.LoadResourceString(llResId, liPos))
                lsFontSize = Me.Font.SizeInPoints
                lsFontSize = CDbl(loReg.Get_ValidLocalValue(lsFontSize, loUserData, ""))
                lfiSize = CSng(lsFontSize)
            Else
                lfiSize = 8
            End If
            lfiSize = Math.Round(lfiSize, 0)

            Dim lf As New Font(lsFontName, lfiSize)
            Me.Font = lf


            Cmb_TeethType.Items.Clear()
            ' With Geartype 0, a module from 0.1 to 0.6 gets all three teeth types and any other
            ' module gets only the first two.
            If Geartype = 0 Then
                If CDbl(txt_Mn.Text) >= 0.1 And CDbl(txt_Mn.Text) <= 0.6 Then
                    Cmb_TeethType.Items.Add(lblAC_NA)
                    Cmb_TeethType.Items.Add(lblAC_StubbedGear)
                    Cmb_TeethType.Items.Add(lblAC_LongGear)
                    Cmb_TeethType.SelectedIndex = 0
                Else
                    Cmb_TeethType.Items.Add(lblAC_NA)
                    Cmb_TeethType.Items.Add(lblAC_StubbedGear)
                    Cmb_TeethType.SelectedIndex = 0
                End If

            Else
                Cmb_TeethType.SelectedItem = lblAC_NA

            End If

            ' GetObject with no path attaches to an already running Solid Edge; if none is running
            ' it raises and the rest of Load is skipped.
            lApp = GetObject(, "SolidEdge.Application")
            lDoc = lApp.ActiveDocument

            Dim temp As String

            ' Formatting zero and dropping the first character leaves the unit text shown beside
            ' the length and angle boxes.
            temp = lDoc.UnitsOfMeasure.FormatUnit(1, 0, 0)
            lblUniModule.Text = temp.Substring(1)
            lblUnitCD.Text = temp.Substring(1)

            temp = lDoc.UnitsOfMeasure.FormatUnit(2, 0, 0)
            lblUniHexAng.Text = temp.Substring(1)
            lblUniPreAng.Text = temp.Substring(1)

            txt_Z1.Text = TempZ1
            txt_Z2.Text = TempZ2
            ' Millimeters are divided by 1000 and degrees are turned into radians before
            ' FormatUnit renders them in the document's units. txt_CD is not filled here; the
            ' CDChange call at the end computes it.
            txt_Mn.Text = lDoc.UnitsOfMeasure.FormatUnit(1, CDbl(TempMn) / 1000, 2)
            txt_HelixAngle.Text = lDoc.UnitsOfMeasure.FormatUnit(2, CDbl(TempHA) * Math.PI / 180, 2)
            txt_PressureAngle.Text = lDoc.UnitsOfMeasure.FormatUnit(2, CDbl(TempPA) * Math.PI / 180, 2)

            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)
            CDChange()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Commits a box's text to its Temp field when the box loses focus, using the same conversions
    ''' as FormClosed.
    ''' </summary>
    Private Sub LostFocus1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Z1.LostFocus, txt_Z2.LostFocus, _
                                                                                        txt_Mn.LostFocus, txt_CD.LostFocus, _
                                                                                        txt_HelixAngle.LostFocus, _
                                                                                        txt_PressureAngle.LostFocus
        Try
            If sender.name = "txt_Z1" Then
                TempZ1 = CDbl(txt_Z1.Text)
            ElseIf sender.name = "txt_Z2" Then
                TempZ2 = CDbl(txt_Z2.Text)
            ElseIf sender.name = "txt_Mn" Then
                TempMn = lDoc.UnitsOfMeasure.ParseUnit(1, txt_Mn.Text) * 1000
            ElseIf sender.name = "txt_CD" Then
                TempCD = lDoc.UnitsOfMeasure.ParseUnit(1, txt_CD.Text) * 1000
            ElseIf sender.name = "txt_HelixAngle" Then
                TempHA = lDoc.UnitsOfMeasure.ParseUnit(2, txt_HelixAngle.Text) * 180 / Math.PI
            ElseIf sender.name = "txt_PressureAngle" Then
                ' The pressure angle is accepted only when the text reads as a number from 10 to
                ' 30; entering 35, for example, restores the last stored TempPA. Text that CDbl
                ' cannot read raises and leaves TempPA unchanged.
                If CDbl(txt_PressureAngle.Text) >= 10 And CDbl(txt_PressureAngle.Text) <= 30 Then
                    TempPA = lDoc.UnitsOfMeasure.ParseUnit(2, txt_PressureAngle.Text) * 180 / Math.PI
                Else
                    txt_PressureAngle.Text = TempPA
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Z1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Z1.TextChanged, txt_Z2.TextChanged, _
                                                                                        txt_Mn.TextChanged, txt_CD.TextChanged, _
                                                                                        txt_HelixAngle.TextChanged, _
                                                                                        txt_PressureAngle.TextChanged
        Dim Value As Double = 0
        Try
            ' Text that is not a number loses its last character. Setting Text raises this handler
            ' again, so "1x2" trims to "1x" and then to "1". If trimming empties the box, the next
            ' branch refills it.
            If Double.TryParse(sender.Text, Value) = False And sender.Text.length > 0 Then
                sender.Text = sender.Text.Remove(sender.TextLength - 1)
                sender.SelectionStart = sender.TextLength
            ElseIf sender.Text.length = 0 Then

                ' An empty box is refilled with its stored Temp value, which is in millimeters or
                ' degrees rather than in the document's formatted units.
                Select Case sender.name
                    Case "txt_Z1"
                        sender.Text = TempZ1
                    Case "txt_Z2"
                        sender.Text = TempZ2
                    Case "txt_Mn"
                        sender.Text = TempMn
                    Case "txt_CD"
                        sender.Text = TempCD
                    Case "txt_HelixAngle"
                        sender.Text = TempHA
                    Case "txt_PressureAngle"
                        sender.Text = TempPA
                End Select
                sender.SelectionStart = sender.TextLength
            Else
                ' A module edit rebuilds the teeth-type choices by the same rule as Load and
                ' resets the selection to the first entry.
                If sender.name = "txt_Mn" Then
                    Cmb_TeethType.Items.Clear()
                    If Geartype = 0 Then
                        If CDbl(txt_Mn.Text) >= 0.1 And CDbl(txt_Mn.Text) <= 0.6 Then
                            Cmb_TeethType.Items.Add(lblAC_NA)
                            Cmb_TeethType.Items.Add(lblAC_StubbedGear)
                            Cmb_TeethType.Items.Add(lblAC_LongGear)
                            Cmb_TeethType.SelectedIndex = 0
                        Else
                            Cmb_TeethType.Items.Add(lblAC_NA)
                            Cmb_TeethType.Items.Add(lblAC_StubbedGear)
                            Cmb_TeethType.SelectedIndex = 0
                        End If
                    Else
                        Cmb_TeethType.Items.Add(lblAC_NA)
                    End If
                End If
                ' CDChange writes txt_CD, which raises this handler for txt_CD; skipping CDChange
                ' for that box stops the loop.
                If sender.name <> "txt_CD" Then
                    CDChange()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CDChange()
        Dim lAZ1 As Integer
        Dim lAZ2 As Integer
        Dim lAMn As Double
        Dim lAHA As Double
        Dim lACD As Double
        Try
            Try
                ' Runs only when the tooth counts, module and helix angle are all filled. Any text
                ' that cannot be converted raises and leaves txt_CD as it was.
                If txt_Z1.Text <> "" And txt_Z2.Text <> "" And txt_Mn.Text <> "" And txt_HelixAngle.Text <> "" Then
                    lAZ1 = CInt(txt_Z1.Text)
                    lAZ2 = CInt(txt_Z2.Text)
                    lAMn = CDbl(txt_Mn.Text)
                    lAHA = CDbl(txt_HelixAngle.Text) * Math.PI / 180

                    If Geartype = 0 Then
                        ' For example, z1 = 20, z2 = 40, module 2 and a helix of 0 degrees give
                        ' (20 + 40) / (2 * 1) * 2 = 60. With Geartype not 0, the difference gives
                        ' (40 − 20) / 2 * 2 = 20.
                        lACD = (lAZ1 + lAZ2) / (2 * Math.Cos(lAHA)) * lAMn
                    Else
                        lACD = (lAZ2 - lAZ1) / (2 * Math.Cos(lAHA)) * lAMn
                    End If
                    ' The result is rounded to three decimals before it is shown.
                    txt_CD.Text = Math.Round(lACD, 3)

                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the combo index to TeethType; with no selection (index -1), TeethType keeps its value.
    ''' </summary>
    Private Sub Cmb_TeethType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_TeethType.SelectedIndexChanged
        Try
            If Cmb_TeethType.SelectedIndex = 0 Then
                TeethType = 0
            ElseIf Cmb_TeethType.SelectedIndex = 1 Then
                TeethType = 1
            ElseIf Cmb_TeethType.SelectedIndex = 2 Then
                TeethType = 2
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
