' Checks a three-pulley V-belt layout and matches a calculated belt pitch length to the standard
' lengths stored in the SQLite table VBelts_BeltLenghts. Each lookup picks one column of that
' table from the standard, groove profile and section indices, writes the query into the shared
' Tempstr2 and reads it over the shared connection VBelts.VBeltInterpolation.rado. Criteria_1 runs
' the checks in order: minimum center distances, foul length, computed belt length against the
' limit from GetMaxBeltLength, the nearest standard length from getStdCBL, and then correction of
' one center distance. Results go back through module-level fields, chiefly the out_ values,
' BL_max and FailureString, which collects failure numbers each followed by "##".
Imports System
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports ERR = SEERCommon.HtmlErrorFile

Partial Module VBelts_Cal

    ''' <summary>
    ''' Maps the standard, groove profile and section indices to a belt section name, using the same
    ''' index scheme as the column choice in the lookups below. Any combination not listed leaves
    ''' tempBeltType unassigned, so Nothing is returned.
    ''' </summary>
    Private Function getBeltType(ByVal gStandardChoosen As Short, ByVal gSectionID As Short, ByVal gGrooveProfile As Short) As String
        Dim tempBeltType As String
        ' Standards 1 and 2 share one set of section names, while standards 3 and 4 each have
        ' their own.
        If gStandardChoosen = 1 Or gStandardChoosen = 2 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "Y"
                    Case 1
                        tempBeltType = "Z"
                    Case 2
                        tempBeltType = "A"
                    Case 3
                        tempBeltType = "B"
                    Case 4
                        tempBeltType = "C"
                    Case 5
                        tempBeltType = "D"
                    Case 6
                        tempBeltType = "E"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "SPZ"
                    Case 1
                        tempBeltType = "SPA"
                    Case 2
                        tempBeltType = "SPB"
                    Case 3
                        tempBeltType = "SPC"

                End Select
            End If
        ElseIf gStandardChoosen = 3 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "P5"
                    Case 1
                        tempBeltType = "P6"
                    Case 2
                        tempBeltType = "P8"
                    Case 3
                        tempBeltType = "P20"
                    Case 4
                        tempBeltType = "P25"
                    Case 5
                        tempBeltType = "P32"
                    Case 6
                        tempBeltType = "P40"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "P10"
                    Case 1
                        tempBeltType = "P13"
                    Case 2
                        tempBeltType = "P17"
                    Case 3
                        tempBeltType = "P22"
                End Select
            End If
        ElseIf gStandardChoosen = 4 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "M"
                    Case 1
                        tempBeltType = "A"
                    Case 2
                        tempBeltType = "B"
                    Case 3
                        tempBeltType = "C"
                    Case 4
                        tempBeltType = "D"
                    Case 5
                        tempBeltType = "E"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        tempBeltType = "3"
                    Case 1
                        tempBeltType = "5"
                    Case 2
                        tempBeltType = "8"
                End Select

            End If
        End If
        ' Assigning to the function name sets the return value, as a Return statement would.
        getBeltType = tempBeltType
    End Function


    ' To get one level up standard length of belt for a calculated belt length.
    Public Function getStdCBL(ByVal gStandardChoosen As Short, ByVal gGrooveProfile As Short, ByVal gSectionID As Short, ByVal cOut_BeltPitchLength As Double, ByVal gBL_Max As Double) As Double
        ' Rounds the calculated length to the nearest stored standard length rather than always
        ' taking the next one up. Callers must pass a standard, profile and section combination
        ' that one of the cases below covers, because the query text is kept in the shared
        ' Tempstr2. A result of 0 means no standard length was picked, either because the scan
        ' reached gBL_Max or because the length lies past the last row.
        Dim lower As Double
        Dim higher As Double
        Dim avg As Double
        Dim adp As New SQLiteDataAdapter
        Dim datasete As New DataSet
        Dim cmd As New SQLiteCommand
        ' The result is held in a shared module field, so it is reset here before any return path
        ' can use it.
        out_stdBeltPitchLength = 0


        ' Each case selects a single column, so every row of the result holds one length for the
        ' chosen section. The columns named by digits or starting with P are bracketed so SQLite
        ' reads them as identifiers.
        If gStandardChoosen = 1 Or gStandardChoosen = 2 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select Y from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select Z from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select E from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select SPZ from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select SPA from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select SPB from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select SPC from VBelts_BeltLenghts"

                End Select
            End If
        ElseIf gStandardChoosen = 3 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P5] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P6] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P8] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P20] from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select [P25] from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select [P32] from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select [P40] from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P10] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P13] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P17] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P22] from VBelts_BeltLenghts"
                End Select
            End If
        ElseIf gStandardChoosen = 4 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select M from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select E from VBelts_BeltLenghts"

                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [3] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [5] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [8] from VBelts_BeltLenghts"
                End Select
            End If
        End If

        ' The adapter opens and closes the shared connection around Fill if it is not already
        ' open.
        cmd.Connection = VBelts.VBeltInterpolation.rado
        cmd.CommandText = Tempstr2
        adp.SelectCommand = cmd
        adp.Fill(datasete)

        ' Row 0 is taken as the shortest stored length, and the whole scan relies on rows arriving
        ' in ascending length order.
        lower = datasete.Tables(0).Rows(0).Item(0)
        ' A length at or below the shortest standard is raised to that standard and marked with
        ' failure 14. For example, with a first row of 500 and a calculated length of 450, the
        ' result is 500 and "14##" is appended.
        If (Val(cOut_BeltPitchLength) <= Val(lower)) Then
            FailureNumber = 14
            FailureString = FailureString & FailureNumber & "##"
            out_stdBeltPitchLength = Val(lower)
            datasete.Clear()
            Return out_stdBeltPitchLength
        ElseIf lower = gBL_Max Then
            datasete.Clear()
            Return out_stdBeltPitchLength
        Else

            ' Reading Rows(1) here requires the column to have at least two rows.
            lower = datasete.Tables(0).Rows(0).Item(0)
            higher = datasete.Tables(0).Rows(1).Item(0)


            ' Walks adjacent pairs, with lower trailing higher by one row. On count 0 both hold
            ' row 0, so that pass only sets up the pair. For rows 500, 560 and 630 and a length of
            ' 590, the pass for 500 and 560 gives a midpoint of 530 and no match, and the pass for
            ' 560 and 630 gives a midpoint of 595, so 560 is returned.
            For count As Integer = 0 To (datasete.Tables(0).Rows.Count) - 1
                ' The scan stops once the lower bound reaches the section maximum, which leaves
                ' the result at 0.
                If lower = gBL_Max Then
                    datasete.Clear()
                    Exit For
                End If
                higher = datasete.Tables(0).Rows(count).Item(0)
                ' An exact match on either bound returns the calculated length unchanged.
                If (cOut_BeltPitchLength = lower Or cOut_BeltPitchLength = higher) Then
                    out_stdBeltPitchLength = Val(cOut_BeltPitchLength)
                    datasete.Clear()
                    Exit For

                End If
                ' The midpoint between two neighbouring standards decides which way the length is
                ' rounded.
                avg = Val((lower + higher) / 2)
                ' Below the midpoint, the length rounds down to the lower standard.
                If (cOut_BeltPitchLength < avg And cOut_BeltPitchLength >= lower) Then
                    out_stdBeltPitchLength = Val(lower)
                    datasete.Clear()
                    Exit For
                ElseIf (cOut_BeltPitchLength > avg And cOut_BeltPitchLength <= higher) Then
                    out_stdBeltPitchLength = Val(higher)
                    datasete.Clear()
                    Exit For
                End If
                ' The current higher value becomes the lower bound of the next pair.
                lower = higher
            Next
        End If
        ' Returns whatever the loop left in the shared field, which is 0 if no branch assigned it.
        Return out_stdBeltPitchLength
    End Function

    ' To get one level Higher standard length of belt  for a calculated belt length.
    Public Function getNextCBL(ByVal gStandardChoosen As Short, ByVal gGrooveProfile As Short, ByVal gSectionID As Short, ByVal cOut_BeltPitchLength As Double) As Double
        ' Returns the first stored length strictly greater than the calculated one, using the same
        ' column choice as getStdCBL. For rows 500, 560 and 630, a length of 560 gives 630, and a
        ' length of 630 or more gives 0.
        Dim higher As Double
        Dim adp As New SQLiteDataAdapter
        Dim datasetv As New DataSet
        Dim cmd As New SQLiteCommand
        ' A result of 0 is left when no stored length exceeds the calculated one.
        out_stdBeltPitchLength = 0

        If gStandardChoosen = 1 Or gStandardChoosen = 2 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select Y from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select Z from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select E from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select SPZ from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select SPA from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select SPB from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select SPC from VBelts_BeltLenghts"

                End Select
            End If
        ElseIf gStandardChoosen = 3 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P5] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P6] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P8] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P20] from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select [P25] from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select [P32] from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select [P40] from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P10] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P13] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P17] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P22] from VBelts_BeltLenghts"
                End Select
            End If
        ElseIf gStandardChoosen = 4 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select M from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select E from VBelts_BeltLenghts"

                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [3] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [5] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [8] from VBelts_BeltLenghts"
                End Select
            End If
        End If

        cmd.Connection = VBelts.VBeltInterpolation.rado
        cmd.CommandText = Tempstr2
        adp.SelectCommand = cmd
        adp.Fill(datasetv)

        ' The first hit is taken, so this relies on the rows being in ascending order.
        For count As Integer = 0 To (datasetv.Tables(0).Rows.Count) - 1
            ' Each cell is converted to Double so the comparison is numeric.
            higher = CType(datasetv.Tables(0).Rows(count).Item(0), Double)
            If higher > cOut_BeltPitchLength Then
                out_stdBeltPitchLength = higher
                Exit For
            End If
        Next
        Return out_stdBeltPitchLength

    End Function



    ' To get one level lower standard length of belt  for a calculated belt length.
    Public Function getPreviousCBL(ByVal gStandardChoosen As Short, ByVal gGrooveProfile As Short, ByVal gSectionID As Short, ByVal cOut_BeltPitchLength As Double) As Double
        ' Returns the stored length just before the first one that reaches the calculated length.
        ' For rows 500, 560 and 630, a length of 560 gives 500 and a length of 600 gives 560. If
        ' no row reaches the length, the loop finishes without assigning, and the result stays 0.
        Dim adp As New SQLiteDataAdapter
        Dim datasetw As New DataSet
        Dim cmd As New SQLiteCommand

        ' The shared result is cleared first so that every path not finding a previous row returns
        ' 0.
        out_stdBeltPitchLength = 0


        If gStandardChoosen = 1 Or gStandardChoosen = 2 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select Y from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select Z from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select E from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select SPZ from VBelts_BeltLenghts"
                    Case 1
                        ' The extra space in this query text does not change the SQL.
                        Tempstr2 = "select  SPA from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select SPB from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select SPC from VBelts_BeltLenghts"

                End Select
            End If
        ElseIf gStandardChoosen = 3 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P5] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P6] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P8] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P20] from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select [P25] from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select [P32] from VBelts_BeltLenghts"
                    Case 6
                        Tempstr2 = "select [P40] from VBelts_BeltLenghts"
                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [P10] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [P13] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [P17] from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select [P22] from VBelts_BeltLenghts"
                End Select
            End If
        ElseIf gStandardChoosen = 4 Then
            If gGrooveProfile = 1 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select M from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select A from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select B from VBelts_BeltLenghts"
                    Case 3
                        Tempstr2 = "select C from VBelts_BeltLenghts"
                    Case 4
                        Tempstr2 = "select D from VBelts_BeltLenghts"
                    Case 5
                        Tempstr2 = "select E from VBelts_BeltLenghts"

                End Select
            ElseIf gGrooveProfile = 2 Then
                Select Case gSectionID
                    Case 0
                        Tempstr2 = "select [3] from VBelts_BeltLenghts"
                    Case 1
                        Tempstr2 = "select [5] from VBelts_BeltLenghts"
                    Case 2
                        Tempstr2 = "select [8] from VBelts_BeltLenghts"
                End Select
            End If
        End If

        cmd.Connection = VBelts.VBeltInterpolation.rado
        cmd.CommandText = Tempstr2
        adp.SelectCommand = cmd
        adp.Fill(datasetw)

        For count As Integer = 0 To (datasetw.Tables(0).Rows.Count) - 1
            ' Uses greater-or-equal, so a length equal to a stored standard returns the standard
            ' before it, not the standard itself.
            If (CType(datasetw.Tables(0).Rows(count).Item(0), Double) >= cOut_BeltPitchLength) Then
                ' When the calculated length does not exceed the first stored length, there is no
                ' previous row and 0 is returned.
                If count > 0 Then out_stdBeltPitchLength = CType(datasetw.Tables(0).Rows(count - 1).Item(0), Double)
                datasetw.Clear()
                Exit For
            End If
        Next
        Return out_stdBeltPitchLength

    End Function

    ''' <summary>
    ''' Sets the shared BL_max to the longest allowed belt length for the section and returns it.
    ''' The parameter order here is standard, section, profile, which differs from the lookup
    ''' functions. A combination not listed leaves BL_max at its previous value.
    ''' </summary>
    Private Function GetMaxBeltLength(ByVal pStandardChoosen As Short, ByVal pSectionID As Short, ByVal pGrooveProfile As Short) As Double
        ' Standards 1, 2 and 4 share one limit table. Standard 3 differs only for groove profile
        ' 1.
        If pStandardChoosen = 1 Or pStandardChoosen = 2 Or pStandardChoosen = 4 Then
            If pGrooveProfile = 1 Then
                Select Case pSectionID
                    Case 0
                        BL_max = 500
                    Case 1
                        BL_max = 1420
                    Case 2
                        BL_max = 2700
                    Case 3
                        BL_max = 6070
                    Case 4
                        BL_max = 10700
                    Case 5
                        BL_max = 15200
                    Case 6
                        BL_max = 16800
                End Select
            ElseIf pGrooveProfile = 2 Then
                Select Case pSectionID
                    Case 0
                        BL_max = 3550
                    Case 1
                        BL_max = 4500
                    Case 2
                        BL_max = 8000
                    Case 3
                        BL_max = 12500
                End Select
            End If
        ElseIf pStandardChoosen = 3 Then
            If pGrooveProfile = 1 Then
                Select Case pSectionID
                    Case 0
                        BL_max = 500
                    Case 1
                        BL_max = 500
                    Case 2
                        BL_max = 1420
                    Case 3
                        BL_max = 10700
                    Case 4
                        BL_max = 15200
                    Case 5
                        BL_max = 15200
                    Case 6
                        BL_max = 16800
                End Select
            ElseIf pGrooveProfile = 2 Then
                Select Case pSectionID
                    Case 0
                        BL_max = 3550
                    Case 1
                        BL_max = 4500
                    Case 2
                        BL_max = 8000
                    Case 3
                        BL_max = 12500
                End Select
            End If
        End If
        Return BL_max
    End Function


    ''' <summary>
    ''' Checks a three-pulley layout and passes its results back through the shared out_ fields and
    ''' FailureString rather than through the return value. Center distance 13 is corrected when
    ''' t1CDFlag13 is 1; otherwise center distance 23 is corrected when t1CDFlag23 is 1.
    ''' </summary>
    Public Function Criteria_1(ByVal t1StdChoosen As Short, ByVal t1GrooveProfile As Short, ByVal t1SectionID As Short, ByVal t1PitchDiameter_P1 As Double, ByVal t1PitchDiameter_P2 As Double, ByVal t1PitchDiameter_P3 As Double, ByVal t1CenterDistance12 As Double, ByVal t1CenterDistance13 As Double, ByVal t1CenterDistance23 As Double, ByVal t1CDFlag13 As Integer, ByVal t1CDFlag23 As Integer) As Object
        'First to check if selected pulleys have satisfied the minimum Center Distance
        out_PitchDiameter_P1 = t1PitchDiameter_P1
        ' The inputs are copied into shared fields because the foul-length and belt-length helpers
        ' below are given these out_ values.
        out_PitchDiameter_P2 = t1PitchDiameter_P2
        out_PitchDiameter_P3 = t1PitchDiameter_P3
        out_CenterDistance_12 = t1CenterDistance12
        out_CenterDistance_13 = t1CenterDistance13
        out_CenterDistance_23 = t1CenterDistance23

        ' The minimum center distance for each pulley pair is 0.55 times the sum of their pitch
        ' diameters plus BT. For diameters of 100 and 200 and a BT of 10, it is 0.55 × 300 + 10 =
        ' 175.
        MinCD_12 = 0.55 * (t1PitchDiameter_P1 + out_PitchDiameter_P2) + BT
        MinCD_13 = 0.55 * (t1PitchDiameter_P1 + out_PitchDiameter_P3) + BT
        MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + BT

        ' Each pair whose given center distance is below its minimum appends its own failure code
        ' (6 for 12, 7 for 13, 8 for 23), and the checks go on, so several codes can accumulate.
        ' The values are compared after a conversion to String and back through Val.
        If (Val(CType(MinCD_12, String)) > Val(CType(t1CenterDistance12, String))) Then
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If (Val(CType(MinCD_13, String)) > Val(CType(t1CenterDistance13, String))) Then
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If (Val(CType(MinCD_23, String)) > Val(CType(t1CenterDistance23, String))) Then
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Check if belt is foul or not. 
        BL_max = GetMaxBeltLength(t1StdChoosen, t1SectionID, t1GrooveProfile)
        ' BL_max is set just above, before getStdCBL needs it. getFoulLength is then checked: -1
        ' lets the belt length be computed directly, 0 is failure 11, and any other value is
        ' compared with half the outside diameter of pulley 1.
        FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13)
        If (FoulLength = -1) Then
            out_BeltPitchLength = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3)
        ElseIf (FoulLength = 0) Then
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        ElseIf (FoulLength <> 0) Then
            ' A foul length shorter than the radius of pulley 1 is failure 10, and in that case no
            ' belt length is computed.
            If (FoulLength < (out_OutsideDiameter_P1 / 2)) Then
                FailureNumber = 10
                FailureString = FailureString & FailureNumber & "##"
            Else
                out_BeltPitchLength = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3)
            End If
        End If
        ' A belt longer than the section maximum is failure 2, and the standard length lookup is
        ' skipped.
        If (out_BeltPitchLength > BL_max) Then
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        Else
            Try
                ' BL_max must be set before this call, because getStdCBL stops scanning at that
                ' length. An exception from the lookup goes on to Calculate, which reports it as
                ' failure 4 as it does for the two-pulley lookup.
                out_stdBeltPitchLength = getStdCBL(t1StdChoosen, t1GrooveProfile, t1SectionID, out_BeltPitchLength, BL_max)

            Catch ex As Exception
                Throw
            End Try
        End If
        ' FailureString is not reset here, so any code appended earlier, whether in this call or
        ' before it, skips the center distance correction.
        If FailureString = "" Then
            ' Only one center distance is corrected, and flag 13 takes precedence over flag 23.
            If t1CDFlag13 = 1 Then
                out_CenterDistance_13 = out_CenterDistance_13
                ' getCD_3 recomputes center distance 13 from the standard belt length, so the
                ' lookup above must have filled out_stdBeltPitchLength first. The other distances
                ' stay as given.
                out_CD13Corrected = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_stdBeltPitchLength, t1CDFlag13, t1CDFlag23, t1StdChoosen, t1SectionID, t1GrooveProfile, MinCD_23, MinCD_13, out_BeltPitchLength, 1)
                ' The foul check is repeated with the corrected distance, because a shorter or
                ' longer 13 distance can bring the belt into contact. The failure codes are the
                ' same as in the first check.
                FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CD13Corrected)
                If Not FoulLength = -1 Then

                    If (FoulLength = 0) Then
                        FailureNumber = 11
                        FailureString = FailureString & FailureNumber & "##"
                    ElseIf (FoulLength <> 0) Then
                        If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                            FailureNumber = 10
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            ElseIf t1CDFlag23 = 1 Then
                out_CenterDistance_23 = out_CenterDistance_23
                ' Same correction as for 13, but getCD_3 returns the corrected 23 distance, and
                ' the foul check below uses it in place of the given one.
                out_CD23Corrected = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_stdBeltPitchLength, t1CDFlag13, t1CDFlag23, t1StdChoosen, t1SectionID, t1GrooveProfile, MinCD_23, MinCD_13, out_BeltPitchLength, 1)
                ' The corrected 23 distance is passed in the second position, matching the
                ' argument order getFoulLength is called with above.
                FoulLength = getFoulLength(out_CenterDistance_12, out_CD23Corrected, out_CenterDistance_13)
                If Not FoulLength = -1 Then

                    If (FoulLength = 0) Then

                        FailureNumber = 11
                        FailureString = FailureString & FailureNumber & "##"

                    ElseIf (FoulLength <> 0) Then
                        If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                            FailureNumber = 10
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        End If
    End Function

End Module
