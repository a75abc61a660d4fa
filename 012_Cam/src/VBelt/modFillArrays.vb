' Loads the lists the VBelt code picks from, kept as public module-level Object arrays.
' FillArraySections reads the groove dimensions table and sorts belt types by the first digit of
' Belt_ID. FillArrayBeltPitchLength and FillArrayPitchdiameter first look up the belt type for a
' profile/section pair, then use that type as a column name in a second table. The other subs fill
' fixed lists. Every database sub runs its commands on the shared Dbconnection, which must already
' be open.
Imports System.Reflection
Imports System.Data.SQLite
Namespace VBelt
Module modFillArrays

    ''' <summary>
    ''' Grown one slot at a time by FillArraySections with the belt types whose Belt_ID starts with
    ''' "1"; it stays Nothing until that sub finds a match.
    ''' </summary>
    Public ArraySection1() As Object
    ''' <summary>
    ''' Same as ArraySection1 but for Belt_IDs starting with "2".
    ''' </summary>
    Public ArraySection2() As Object
    Public ArrayNumOfPullys(1) As Object
    ''' <summary>
    ''' Upper bound 9 gives ten slots, which FillArrayArrayNumOfBelts fills with "1" to "10".
    ''' </summary>
    Public ArrayNumOfBelts(9) As Object
    Public ArrayBeltPitchLength() As Object
    ''' <summary>
    ''' Upper bound 22 gives the 23 slots filled by both transmission ratio subs.
    ''' </summary>
    Public ArrayTransmissionRatio(22) As Object
    Public ArrayPitchDiameter() As Object

    Public Sub FillArraySections()
        ' Purpose   : Fills Belt Sections-Array
        Dim MyAdapter As New SQLiteDataAdapter
        Dim strText As String
        Dim BeltsRef As String
        Dim myDs As New DataSet
        Dim Mycommand As New SQLiteCommand

        ' Every row is read, and the Belt_ID test below picks which ones count.
        strText = "Select * from VBelts_GrooveDimensions"
        Mycommand.Connection = Dbconnection
        Mycommand.CommandText = strText
        MyAdapter.SelectCommand = Mycommand
        MyAdapter.Fill(myDs)
        Dim SectionCounter1 As Integer = 0
        Dim SectionCounter2 As Integer = 0
        Dim Counter1 As Integer
        For Counter1 = 0 To myDs.Tables(0).Rows.Count - 1
            ' Rows with a null or zero Belt_ID are skipped; the others are read as text so that
            ' their leading digit can be tested.
            If Not IsDBNull(myDs.Tables(0).Rows(Counter1).Item("Belt_ID")) AndAlso myDs.Tables(0).Rows(Counter1).Item("Belt_ID") <> 0 Then
                BeltsRef = myDs.Tables(0).Rows(Counter1).Item("Belt_ID")
                ' The first digit of Belt_ID is the groove profile index plus one, the same rule
                ' the other fill subs use when they build an ID, so ArraySection1 gets profile 0
                ' and ArraySection2 gets profile 1.
                If BeltsRef.StartsWith("1") Then
                    ' ReDim Preserve keeps the earlier entries, and the counter starts again at 0
                    ' on each call, so the array ends up exactly as long as the number of matches.
                    ReDim Preserve ArraySection1(SectionCounter1)
                    ArraySection1(SectionCounter1) = myDs.Tables(0).Rows(Counter1).Item("Belt_Type")
                    SectionCounter1 = SectionCounter1 + 1
                ElseIf BeltsRef.StartsWith("2") Then                    'For Section 2
                    ReDim Preserve ArraySection2(SectionCounter2)
                    ArraySection2(SectionCounter2) = myDs.Tables(0).Rows(Counter1).Item("Belt_Type")
                    SectionCounter2 = SectionCounter2 + 1
                End If
            End If
        Next
        myDs.Clear()
        ' When StdChoosen is 1 or 2, the text in strSection is added to each section 1 name, so a
        ' type "A" with strSection "X" becomes "A - X".
        If StdChoosen = 1 Or StdChoosen = 2 Then
            For Counter1 = 0 To UBound(ArraySection1)
                ArraySection1(Counter1) = ArraySection1(Counter1) & " - " & strSection
            Next
        End If

        ' For standard 4, the section 2 names get a " V" suffix.
        If StdChoosen = 4 Then
            For Counter1 = 0 To UBound(ArraySection2)
                ArraySection2(Counter1) = ArraySection2(Counter1) & " V"
            Next
        End If

    End Sub

    Public Sub FillArrayNumOfPullys()
        ArrayNumOfPullys(0) = "2"
        ArrayNumOfPullys(1) = "3"
    End Sub

    Public Sub FillArrayArrayNumOfBelts()
        Dim Counter1 As Integer
        ' Each slot holds its own index plus one, as text.
        For Counter1 = 0 To UBound(ArrayNumOfBelts)
            ArrayNumOfBelts(Counter1) = CStr(Counter1 + 1)
        Next
    End Sub

    Public Sub FillArrayBeltPitchLength(GrooveProfile As Integer, Section As Integer)
        ' Purpose: Fills Pitch Lengths-Array
        Dim Counter1 As Integer
        Dim BeltType As String
        Dim EndingBeltLength As Integer
        Dim StrText As String

        ' Decide which Belt_Id is selected
        Dim StrBeltid As String = CStr(GrooveProfile + 1) & CStr(Section + 1)
        Dim MyAdapter As New SQLiteDataAdapter
        Dim myDs As New DataSet

        Dim Mycommand As New SQLiteCommand
        Dim Count As Integer

        'get critical data reguarding the selected povided Belt_id.
        Try
            StrText = "Select * from VBelts_GrooveDimensions where Belt_ID = @BeltId"

            Mycommand.Connection = Dbconnection
            Mycommand.CommandText = StrText
            ' The ID goes in as a parameter instead of being joined into the SQL text.
            Mycommand.Parameters.AddWithValue("@BeltId", StrBeltid)
            MyAdapter.SelectCommand = Mycommand
            MyAdapter.Fill(myDs)
            ' Rows(0) throws if no row has this ID; the Catch then shows the message and
            ' ArrayBeltPitchLength keeps its old contents.
            BeltType = myDs.Tables(0).Rows(0).Item("Belt_Type")
            ' Ending_Belt_Length sets the largest IndexNumber used from the lengths table in the
            ' next query.
            EndingBeltLength = myDs.Tables(0).Rows(0).Item("Ending_Belt_Length")

            ' Clearing the rows means Tables(0) holds only the rows of the next Fill.
            myDs.Clear()

            StrText = "Select * from VBelts_BeltLenghts where IndexNumber <= @EndingBeltLength"
            Mycommand.Connection = Dbconnection
            Mycommand.CommandText = StrText
            ' The command object is reused, so the old @BeltId parameter has to be removed first.
            Mycommand.Parameters.Clear()
            Mycommand.Parameters.AddWithValue("@EndingBeltLength", regionalObj.Convert_LocalisedDecimalNumToDecimalNum(EndingBeltLength))
            MyAdapter.SelectCommand = Mycommand
            MyAdapter.Fill(myDs)

            'Get Dimension of Array by counting the rows
            For Counter1 = 0 To myDs.Tables(0).Rows.Count - 1
                ' The Belt_Type value names a column of the lengths table, and only rows with a
                ' non-null, nonzero value in that column count.
                If Not IsDBNull(myDs.Tables(0).Rows(Counter1).Item(BeltType)) AndAlso myDs.Tables(0).Rows(Counter1).Item(BeltType) <> 0 Then
                    Count = Count + 1
                End If
            Next
            ' The first pass only counts matches, so the array can be sized once; with no matches
            ' it becomes an empty array.
            ReDim ArrayBeltPitchLength(0 To Count - 1)
            'Get values
            Count = 0
            For Counter1 = 0 To myDs.Tables(0).Rows.Count - 1

                If Not IsDBNull(myDs.Tables(0).Rows(Counter1).Item(BeltType)) AndAlso myDs.Tables(0).Rows(Counter1).Item(BeltType) <> 0 Then
                    ' The stored value is divided by 1000 and turned into text, so 1250 becomes
                    ' "1.25"; CStr uses the current culture's decimal separator.
                    ArrayBeltPitchLength(Count) = CStr(myDs.Tables(0).Rows(Counter1).Item(BeltType) / 1000)
                    Count = Count + 1
                End If
            Next
            myDs.Clear()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub FillArrayPitchdiameter(GrooveProfile As Integer, Section As Integer)
        ' Purpose: Fills PitchDiameter-Array
        Dim Counter1, Count As Integer
        Dim MyAdapter As New SQLiteDataAdapter
        Dim myDs1 As New DataSet
        Dim Mycommand As New SQLiteCommand
        Dim BeltType, StrText As String

        ' Decide which Pitchidiameter-ID is selected
        Dim StrPitchid As String = CStr(GrooveProfile + 1) & CStr(Section + 1)

        'get critical data reguarding the selected povided Belt_id.
        Try
            StrText = "Select * from VBelts_GrooveDimensions where Belt_ID = @BeltId"
            Mycommand.Connection = Dbconnection
            Mycommand.CommandText = StrText
            ' The ID is built the same way as in FillArrayBeltPitchLength and is used only to find
            ' the belt type column.
            Mycommand.Parameters.AddWithValue("@BeltId", StrPitchid)
            MyAdapter.SelectCommand = Mycommand
            MyAdapter.Fill(myDs1)
            BeltType = myDs1.Tables(0).Rows(0).Item("Belt_Type")
            myDs1.Clear()
            'Get Dimension of Array by counting the rows

            StrText = "Select * from VBelts_PitchDiameters"
            Mycommand.Connection = Dbconnection
            Mycommand.CommandText = StrText
            Mycommand.Parameters.Clear()
            MyAdapter.SelectCommand = Mycommand
            ' No row limit is applied here, so every row of VBelts_PitchDiameters is checked
            ' against the belt type column.
            MyAdapter.Fill(myDs1)

            For Counter1 = 0 To myDs1.Tables(0).Rows.Count - 1
                If Not IsDBNull(myDs1.Tables(0).Rows(Counter1).Item(BeltType)) AndAlso myDs1.Tables(0).Rows(Counter1).Item(BeltType) <> 0 Then
                    Count = Count + 1
                End If
            Next
            ' The values are gathered in a local array first, and the public array is only
            ' replaced once all of them are read.
            Dim pd(0 To Count - 1) As Object
            'Get values
            Count = 0
            For Counter1 = 0 To myDs1.Tables(0).Rows.Count - 1
                If Not IsDBNull(myDs1.Tables(0).Rows(Counter1).Item(BeltType)) AndAlso myDs1.Tables(0).Rows(Counter1).Item(BeltType) <> 0 Then
                    ' Each value is divided by 1000 and turned into text in the same way as the
                    ' belt pitch lengths.
                    pd(Count) = CStr(myDs1.Tables(0).Rows(Counter1).Item(BeltType) / 1000)
                    Count = Count + 1
                End If
            Next
            ReDim ArrayPitchDiameter(0 To Count - 1)

            ' Count now matches the size of pd, so the full local list is copied into the new
            ' public array.
            Array.Copy(pd, ArrayPitchDiameter, ArrayPitchDiameter.Length)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub FillArrayTransmissionRatio()
        ' Purpose   : Fills Transmission Ratio-Array
        ArrayTransmissionRatio(0) = "1.0"
        ArrayTransmissionRatio(1) = "1.12"
        ArrayTransmissionRatio(2) = "1.25"
        ArrayTransmissionRatio(3) = "1.4"
        ArrayTransmissionRatio(4) = "1.6"
        ArrayTransmissionRatio(5) = "1.8"
        ArrayTransmissionRatio(6) = "2.0"
        ArrayTransmissionRatio(7) = "2.24"
        ArrayTransmissionRatio(8) = "2.5"
        ArrayTransmissionRatio(9) = "2.8"
        ArrayTransmissionRatio(10) = "3.15"
        ArrayTransmissionRatio(11) = "3.55"
        ArrayTransmissionRatio(12) = "4.0"
        ArrayTransmissionRatio(13) = "4.5"
        ArrayTransmissionRatio(14) = "5.0"
        ArrayTransmissionRatio(15) = "5.6"
        ArrayTransmissionRatio(16) = "6.3"
        ArrayTransmissionRatio(17) = "7.1"
        ArrayTransmissionRatio(18) = "8.0"
        ArrayTransmissionRatio(19) = "9.0"
        ArrayTransmissionRatio(20) = "10.0"
        ArrayTransmissionRatio(21) = "11.2"
        ArrayTransmissionRatio(22) = "12.5"
    End Sub

    Public Sub FillArrayTransmissionRatio_CommaDelimiter()

        ' This version stores the same 23 ratios as Double values rather than strings, so any
        ' later text conversion uses the current culture's decimal separator.
        ArrayTransmissionRatio = Nothing
        ReDim ArrayTransmissionRatio(22)
        ArrayTransmissionRatio(0) = 1.0
        ArrayTransmissionRatio(1) = 1.12
        ArrayTransmissionRatio(2) = 1.25
        ArrayTransmissionRatio(3) = 1.4
        ArrayTransmissionRatio(4) = 1.6
        ArrayTransmissionRatio(5) = 1.8
        ArrayTransmissionRatio(6) = 2.0
        ArrayTransmissionRatio(7) = 2.24
        ArrayTransmissionRatio(8) = 2.5
        ArrayTransmissionRatio(9) = 2.8
        ArrayTransmissionRatio(10) = 3.15
        ArrayTransmissionRatio(11) = 3.55
        ArrayTransmissionRatio(12) = 4.0
        ArrayTransmissionRatio(13) = 4.5
        ArrayTransmissionRatio(14) = 5.0
        ArrayTransmissionRatio(15) = 5.6
        ArrayTransmissionRatio(16) = 6.3
        ArrayTransmissionRatio(17) = 7.1
        ArrayTransmissionRatio(18) = 8.0
        ArrayTransmissionRatio(19) = 9.0
        ArrayTransmissionRatio(20) = 10.0
        ArrayTransmissionRatio(21) = 11.2
        ArrayTransmissionRatio(22) = 12.5
    End Sub

End Module
End Namespace
