Namespace Chains
''' <summary>
''' Lookups in two-way tables: a key column for rows, such as speed, and numeric headers for
''' columns, such as diameter. -1 means the input could not be bracketed.
''' </summary>
Module ChainsInterpolation
 
    Public dbObj As New SEERCommon.SEERDataBaseClass("DTSEERV19")
    ''' <summary>
    ''' Every query here runs on this connection, so it must be assigned first. Fill opens it if it
    ''' is closed and closes it again.
    ''' </summary>
    Public rado As System.Data.SQLite.SQLiteConnection
    ''' <summary>
    ''' Performs linear interpolation on the two sets of x and y points assumes
    ''' greaterX1>middleX1>smallerX1
    ''' </summary>
    Function GetInterpolForMiddleY1(ByVal SmallerX1 As Double, ByVal MiddleX1 As Double,
                                    ByVal GreaterX1 As Double, ByVal SmallerY1 As Double, ByVal GreaterY1 As Double) As Double


        Dim tempdbl As Double
        Dim numerator As Double
        Dim dinominator As Double

        Try
            'interpolating using linear method
            numerator = (MiddleX1 - SmallerX1)
            ' Example: 10, 12, 20 gives t = 2/8 = 0.25. With y values 100 and 200 the result is
            ' (0.25*200 + 100)/1.25 = 120.
            dinominator = (GreaterX1 - MiddleX1)

            '-----------------------INTERPOLATION CALCULTIONS ---------------------------------------
            tempdbl = Math.Abs(numerator / dinominator)

            ' Abs keeps t at or above 0, so the result never leaves the range SmallerY1 to
            ' GreaterY1. If MiddleX1 equals GreaterX1, Double division gives infinity, not an
            ' exception, so the result is NaN rather than -1.
            GetInterpolForMiddleY1 = ((tempdbl * GreaterY1) + SmallerY1) / (1 + tempdbl)

        Catch ex As Exception
            GetInterpolForMiddleY1 = -1
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' This should return top 1 or 2 rows x1,y1
    ''' </summary>
    Sub FetchRecords(ByVal tblName As String, ByVal ResultColName As String, ByVal InputColName As String, ByVal InputValue As Double, _
    ByVal AddZeroRowAtMinBoundry As Boolean,
                     ByRef SmallerX1 As Double, ByVal MiddleX1 As Double, ByRef GreaterX1 As Double, _
                     ByRef SmallerY1 As Double, ByRef MiddleY1 As Double, ByRef GreaterY1 As Double)

        Dim cmdstr As String
        Dim oda As New System.Data.SQLite.SQLiteDataAdapter
        Dim ds As New DataSet
        Dim cmd As New System.Data.SQLite.SQLiteCommand
        Dim RegionalValidator As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

        ' The number is pasted into the SQL text, so it must come out as one numeric literal. Key
        ' matches are exact Double comparisons.
        Dim InputValueText As String = RegionalValidator.Convert_LocalisedDecimalNumToDecimalNum((InputValue))

        ' On an exact hit the cell goes to MiddleY1, and SmallerX1 and GreaterX1 stay as they came
        ' in. Callers use that to spot an exact row.
        cmdstr = "Select [" & InputColName & "] , [" & ResultColName & "] from " & tblName & " where " & InputColName & " = " & InputValueText

        cmd.Connection = rado

        cmd.CommandText = cmdstr

        'this should fetch result exactly equal to our value sought


        oda.SelectCommand = cmd
        oda.Fill(ds)

        Dim data As Double

        If ds.Tables(0).Rows.Count <> 0 Then
            ' A null cell here throws when assigned to a Double; only the loop below maps null to
            ' 0.
            data = ds.Tables(0).Rows(0).Item(1)
            MiddleY1 = data
            Exit Sub
        End If

        'this should fetch top1 row x1,y1
        cmdstr = "Select [" & InputColName & "] , [" & ResultColName & "] from " & tblName & " where " & InputColName & " < " & InputValueText

        cmd.Connection = rado

        cmd.CommandText = cmdstr


        oda.SelectCommand = cmd
        oda.Fill(ds)

        Dim i, RowCtr As Integer

        RowCtr = ds.Tables(0).Rows.Count - 1

        ' SmallerX1 is only raised, never reset. Starting from 0, the largest key below the input
        ' wins whatever the row order, and keys at or below 0 are never taken.
        For i = 0 To RowCtr
            If ds.Tables(0).Rows(i).Item(0) > SmallerX1 Then
                SmallerX1 = ds.Tables(0).Rows(i).Item(0)

                If IsDBNull(ds.Tables(0).Rows(i).Item(1)) Then
                    SmallerY1 = 0
                Else
                    SmallerY1 = ds.Tables(0).Rows(i).Item(1)
                End If
            End If
        Next

        ' With True, an input below the first key keeps the incoming lower point, which is 0, 0
        ' for fresh variables. With False, that point means no value.
        If AddZeroRowAtMinBoundry = False Then
            If SmallerX1 = 0 And SmallerY1 = 0 Then
                MiddleY1 = -1
                Exit Sub
            End If
        End If


        ' A fresh DataSet keeps Rows(0) below to the rows above the input only.
        Dim oda1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim ds1 As New DataSet

        'this should fetch ONLY top 1 row of x2y2
        cmdstr = "Select [" & InputColName & "] , [" & ResultColName & "] from " & tblName & " where " & InputColName & " > " & InputValueText & " order by [" & InputColName & "]"

        cmd.Connection = rado

        cmd.CommandText = cmdstr

        oda1.SelectCommand = cmd
        oda1.Fill(ds1)

        ' Rows come back in ascending key order, so Rows(0) is the nearest key above.
        If ds1.Tables(0).Rows.Count <> 0 Then
            GreaterX1 = ds1.Tables(0).Rows(0).Item(0)
            GreaterY1 = ds1.Tables(0).Rows(0).Item(1)
        Else

            MiddleY1 = -1
            Exit Sub
        End If

        ' A stored cell of exactly 1 or -1 reads the same as these codes.
        MiddleY1 = 1

    End Sub


    ''' <summary>
    ''' This sub populates the column names of the data table
    ''' </summary>
    Sub FetchColumnNames(ByVal tblName As String, ByVal InputColName As Double, ByRef ResultCol1 As Double, ByRef ResultCol2 As Double)
        Dim cmdstr As String
        Dim oda1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim ds1 As New DataSet
        Dim cmd As New System.Data.SQLite.SQLiteCommand

        ' Example with headers Speed, 50, 100, 150: 120 gives (100, 150), 100 gives (100, 0), 30
        ' gives (0, 50) and 200 gives (150, -1). No numeric header gives (-1, -1).
        ResultCol1 = -1
        ResultCol2 = -1

        cmdstr = " Select * from " & tblName

        cmd.Connection = rado

        cmd.CommandText = cmdstr

        oda1.SelectCommand = cmd
        oda1.Fill(ds1)

        Dim ic As Integer
        ' The scan stops at the first header above the input, so it brackets correctly only if
        ' numeric headers ascend. Header text is parsed with the current culture.
        For ic = 0 To ds1.Tables(0).Columns.Count - 1
            'it is meant to determine the intersection points
            'that is the pair of columns between which the input falls  
            'if input is less than the lesser col incrementally then it 
            'could be less than all of them
            If IsNumeric(ds1.Tables(0).Columns(ic).ToString) Then
                'this is for points that fall on a value in the table
                If Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString) = InputColName Then
                    ResultCol1 = Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString)
                    ResultCol2 = 0
                    Exit Sub
                Else

                    If Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString) < InputColName Then
                        ResultCol1 = Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString)
                    End If

                    If Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString) > InputColName Then
                        ResultCol2 = Convert.ToDouble(ds1.Tables(0).Columns(ic).ToString)
                        'this is only if the input is less than the minimu value provide in the column array
                        'this is not interpolation case but case when we use the minimum value
                        If Val(ResultCol1) = -1 And ResultCol2 <> 0 And ResultCol2 <> -1 Then 'means that the input val is less than the minimum value in the array
                            ResultCol1 = 0
                            Exit Sub
                        End If

                        Exit For
                    End If

                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' This functions returns the value of the the cell based on spd,dia,Field,tblName
    ''' </summary>
    Public Function GetInterPolationResult(ByVal spd As Double, ByVal dia As Double, _
                                            ByVal tblName As String, ByVal FieldForRow As String) As Double
        Dim colX, colY As Double

        ' colX and colY go back to column names through text, so 100.0 must match a header written
        ' "100".
        FetchColumnNames(tblName, dia, colX, colY)

        Dim rowX1, rowX2 As Double
        Dim mainFieldX1, mainFieldY1, mainFieldY2, rowY2, mainFieldX2, mainFieldY3 As Double

        ' FieldForRow is both key and result here. An exact hit returns spd and leaves both bounds
        ' at 0; a bracket returns 1 with the keys around spd.
        FetchRecords(tblName, FieldForRow, FieldForRow, spd, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)

        If rowY2 = -1 Then
            GetInterPolationResult = -1
            Exit Function
        Else
            'set the row X1 and rowX2
            rowX1 = mainFieldX1 'speed value
            rowX2 = mainFieldX2 ' speed value greater
        End If


        'fecth column names and set : 
        'set the column x1,y1,x2,y2, after checking for values
        If colX = -1 And colY = -1 Then 'values less than the minimum column are not available: so return -1
            GetInterPolationResult = -1
            Exit Function
        ElseIf colX = -1 Or colY = -1 Then 'one of the x,y value should be present 
            GetInterPolationResult = -1
            Exit Function
        Else
            ' colY = 0 means dia equals a header, so only colX is read and only spd is
            ' interpolated.
            Dim smX1, smX2 As Double
            'set the column values accordingly
            If colY = 0 Then
                ' Both keys still 0 means spd matched a row exactly.
                If rowX1 = 0 And rowX2 = 0 Then
                    FetchRecords(tblName, colX, FieldForRow, spd, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)

                    GetInterPolationResult = rowY2
                Else
                    'calculating the rowY which then will be the colY1 value in each table
                    If rowX1 = 0 Then
                        smX1 = 0
                    Else
                        FetchRecords(tblName, colX, FieldForRow, rowX1, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                        ' rowY2 holds the cell only when rowX1 is itself a key, so the fetch took the
                        ' exact path.
                        smX1 = rowY2
                    End If
                    FetchRecords(tblName, colX, FieldForRow, rowX2, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                    smX2 = rowY2
                    mainFieldX1 = rowX1
                    mainFieldX2 = rowX2
                    mainFieldY2 = spd

                    GetInterPolationResult = GetInterpolForMiddleY1(mainFieldX1, mainFieldY2, mainFieldX2, smX1, smX2)

                End If

            Else ' if colY[colX] > than the smallest column value available
                If colX <> -1 And colY <> -1 Then
                    If rowX1 = 0 And rowX2 = 0 Then
                        'this case seems wrong to me, but i am following as code is written which seems wrong
                        'the code fetches value for spd=0 ..

                        If colX = 0 Then
                            ' colX = 0 means dia is below the first header, so the lower cell
                            ' counts as 0. Example: header 50 holding 5 with dia 30 gives (1.5*5 +
                            ' 0)/2.5 = 3.
                            smX1 = 0
                        Else
                            FetchRecords(tblName, colX, FieldForRow, spd, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                            smX1 = rowY2
                        End If

                        FetchRecords(tblName, colY, FieldForRow, spd, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                        smX2 = rowY2

                        ' These are set after the last fetch because FetchRecords writes into
                        ' mainFieldX1 and mainFieldX2.
                        mainFieldX1 = colX
                        mainFieldX2 = colY
                        mainFieldY2 = dia

                        GetInterPolationResult = GetInterpolForMiddleY1(mainFieldX1, mainFieldY2, mainFieldX2, smX1, smX2)


                    Else
                        ' Interpolate across columns at rowX1 and at rowX2, then across rows.
                        ' Example: keys 1000 and 2000, headers 100 and 150, cells 2, 3 and 4, 5.
                        ' Then spd 1500 and dia 120 give 2.4 and 4.4, then 3.4.
                        If colX = 0 Or rowX1 = 0 Then
                            smX1 = 0
                        Else
                            FetchRecords(tblName, colX, FieldForRow, rowX1, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                            smX1 = rowY2
                        End If

                        If rowX1 = 0 Then
                            smX2 = 0
                        Else
                            FetchRecords(tblName, colY, FieldForRow, rowX1, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                            smX2 = rowY2
                        End If

                        mainFieldX1 = colX
                        mainFieldX2 = colY
                        mainFieldY2 = dia

                        'this returns the y value for colX, colY at 1rowX value [spd]
                        Dim value1 As Double = GetInterpolForMiddleY1(mainFieldX1, mainFieldY2, mainFieldX2, smX1, smX2)

                        If colX = 0 Then
                            smX1 = 0
                        Else
                            FetchRecords(tblName, colX, FieldForRow, rowX2, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                            smX1 = rowY2
                        End If

                        FetchRecords(tblName, colY, FieldForRow, rowX2, True, mainFieldX1, mainFieldY2, mainFieldX2, mainFieldY1, rowY2, mainFieldY3)
                        smX2 = rowY2

                        mainFieldX1 = colX
                        mainFieldX2 = colY
                        mainFieldY2 = dia
                        Dim value2 As Double = GetInterpolForMiddleY1(mainFieldX1, mainFieldY2, mainFieldX2, smX1, smX2)

                        mainFieldX1 = rowX1
                        mainFieldX2 = rowX2
                        mainFieldY2 = spd

                        GetInterPolationResult = GetInterpolForMiddleY1(mainFieldX1, mainFieldY2, mainFieldX2, value1, value2)

                    End If

                End If


            End If

        End If

    End Function

    Public Function getFieldNameForFieldNumber(ByVal tblName As String, ByVal fieldNumber As Integer) As String

        Dim cmdstr As String
        Dim cmd As New System.Data.SQLite.SQLiteCommand

        Dim oda1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim ds1 As New DataSet

        cmdstr = "select * from " & tblName

        cmd.Connection = rado

        cmd.CommandText = cmdstr

        oda1.SelectCommand = cmd
        oda1.Fill(ds1)

        Dim f1 As String

        ' fieldNumber is zero-based and throws when out of range. An empty table returns Nothing.
        If ds1.Tables(0).Rows.Count <> 0 Then
            f1 = ds1.Tables(0).Columns(fieldNumber).ToString
        End If

        getFieldNameForFieldNumber = f1

    End Function
End Module
End Namespace
