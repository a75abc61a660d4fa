' Builds the selection lists for the belt dialogs. Belt section names come from a database table,
' and the tooth counts and belt designations for a chosen section come from the tooth table.
' Pulley counts and transmission ratios are fixed lists. Each routine overwrites a public
' module-level array that callers read after the call returns. The database routines query through
' the shared Dbconnection in modIOVariables, which must be assigned before any of them runs.
Namespace SyncBelt
Module modFillArrays

#Region "Common Work Done"

    ''Public Array to store Belt Section Numbers later on taken for SyncBelt
    Public ArraySection() As Object

    ''' <summary>
    ''' Reads every row of the belt dimensions table and stores each row's Belt_Type value as a
    ''' string, one entry per row in table order.
    ''' </summary>
    Public Sub FillArraySection()
        ''Code Added DT-3104 03-02-2010
        Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim strsql As String
        Dim DataSet1 As New DataSet
        Dim SqlCommand As New System.Data.SQLite.SQLiteCommand
        Dim intNoOfRows, rowno As Integer

        strsql = "Select * From SyncBelt_BeltDimensions"

        ' DbDataAdapter.Fill opens a closed connection itself and closes it again afterwards. So
        ' only a non-null connection is needed here, not an open one.
        SqlCommand.Connection = Dbconnection
        SqlCommand.CommandText = strsql
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        intNoOfRows = 0
        ' Counts the rows one at a time; the result equals Rows.Count.
        For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
            intNoOfRows = intNoOfRows + 1
        Next rowno

        ' With no rows this becomes ReDim ArraySection(-1), which yields an empty array rather
        ' than an error.
        ReDim ArraySection(intNoOfRows - 1)
        intNoOfRows = 0
        For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
            ArraySection(rowno) = CStr(DataSet1.Tables(0).Rows(rowno)("Belt_Type"))
        Next rowno
    End Sub

#End Region

#Region "Solve Guide Dialog Work Done"

    ''Public array to store number of teeth of pullys othe basis of section selected
    Public ArrayNoOfTeeths() As Object
    ''' <summary>
    ''' Picks the tooth-count column for the section's belt family. It then copies that column's
    ''' non-null, non-zero cells into ArrayNoOfTeeths as strings, in row order.
    ''' </summary>
    Public Sub FillArrayNoOfTeeths(ByVal Section As Integer)
        Dim strsql As String
        Dim intNoOfRows, rowno As Integer
        Dim Columnname As String
        ' Any exception inside this block, including one from the query, is caught and not
        ' rethrown. The array is left as it was at the moment of failure, and the caller receives
        ' no error.
        Try
            ' Sections map to families in fixed groups: 0–2 MXL, 3–5 XXL, 6–8 XL, 9–11 L, 12–16 H,
            ' 17–19 XH, 20–23 XXH. For instance, the default section 11 selects L_PT. A section
            ' outside 0 to 23 matches no case and leaves Columnname unset.
            Select Case Section
                Case 0, 1, 2
                    Columnname = "MXL_PT"
                Case 3, 4, 5
                    Columnname = "XXL_PT"
                Case 6, 7, 8
                    Columnname = "XL_PT"
                Case 9, 10, 11
                    Columnname = "L_PT"
                Case 12, 13, 14, 15, 16
                    Columnname = "H_PT"
                Case 17, 18, 19
                    Columnname = "XH_PT"
                Case 20, 21, 22, 23
                    Columnname = "XXH_PT"
            End Select

            Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
            Dim DataSet1 As New DataSet
            Dim SqlCommand As New System.Data.SQLite.SQLiteCommand
            strsql = "Select * from SynBelt_teeth"

            SqlCommand.Connection = Dbconnection
            SqlCommand.CommandText = strsql
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)

            intNoOfRows = 0
            ' The first pass counts qualifying cells so the array can be sized exactly, and the
            ' second pass fills it with no gaps. Example: column values 10, NULL, 0, 12 give a
            ' count of 2 and the array {"10", "12"}.
            For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
                'Find the no of non zero column data
                'this includes heading as a row
                If Not IsDBNull(DataSet1.Tables(0).Rows(rowno).Item(Columnname)) Then
                    ' The cell is an Object, so this comparison with 0 is late-bound and evaluated
                    ' at run time against the cell's actual type.
                    If (DataSet1.Tables(0).Rows(rowno).Item(Columnname) <> 0) Then
                        intNoOfRows = intNoOfRows + 1
                    End If
                End If
            Next rowno

            ' When no cell qualifies, this is ReDim with -1, which gives an empty array.
            ReDim ArrayNoOfTeeths(intNoOfRows - 1)
            intNoOfRows = 0
            ' Must apply the same null and zero tests as the counting pass. Otherwise the index
            ' could run past the array sized above.
            For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
                If Not IsDBNull(DataSet1.Tables(0).Rows(rowno).Item(Columnname)) Then
                    If DataSet1.Tables(0).Rows(rowno).Item(Columnname) <> 0 Then
                        'Here title is not added in this array
                        ArrayNoOfTeeths(intNoOfRows) = CStr(DataSet1.Tables(0).Rows(rowno)(Columnname))
                        intNoOfRows = intNoOfRows + 1
                    End If
                End If

            Next rowno
        Catch ex As Exception

        End Try
    End Sub
    ''Public Array to store Belt Designations
    Public ArrayBeltDesignation() As Object
    ''' <summary>
    ''' Same two-pass pattern over the same table as FillArrayNoOfTeeths, but it reads the section
    ''' family's _DES column into ArrayBeltDesignation. The section groups are identical, and
    ''' exceptions are caught and dropped the same way.
    ''' </summary>
    Public Sub FillArrayBeltDesignation(ByVal Section As Integer)
        Dim strsql As String
        Dim intNoOfRows, rowno As Integer
        Dim Columnname As String
        Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        Dim SqlCommand As New System.Data.SQLite.SQLiteCommand
        Try
            Select Case Section
                Case 0, 1, 2
                    Columnname = "MXL_DES"
                Case 3, 4, 5
                    Columnname = "XXL_DES"
                Case 6, 7, 8
                    Columnname = "XL_DES"
                Case 9, 10, 11
                    Columnname = "L_DES"
                Case 12, 13, 14, 15, 16
                    Columnname = "H_DES"
                Case 17, 18, 19
                    Columnname = "XH_DES"
                Case 20, 21, 22, 23
                    Columnname = "XXH_DES"
            End Select

            strsql = "Select * from SynBelt_teeth"

            SqlCommand.Connection = Dbconnection
            SqlCommand.CommandText = strsql
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)

            intNoOfRows = 0
            For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
                'Find the no of non zero column data
                'this includes heading as a row
                If Not IsDBNull(DataSet1.Tables(0).Rows(rowno).Item(Columnname)) Then
                    If (DataSet1.Tables(0).Rows(rowno).Item(Columnname) <> 0) Then
                        intNoOfRows = intNoOfRows + 1
                    End If
                End If
            Next rowno

            ReDim ArrayBeltDesignation(intNoOfRows - 1)
            intNoOfRows = 0
            For rowno = 0 To DataSet1.Tables(0).Rows.Count - 1
                If Not IsDBNull(DataSet1.Tables(0).Rows(rowno).Item(Columnname)) Then
                    If DataSet1.Tables(0).Rows(rowno).Item(Columnname) <> 0 Then
                        'Here title is not added in this array
                        ArrayBeltDesignation(intNoOfRows) = CStr(DataSet1.Tables(0).Rows(rowno)(Columnname))
                        intNoOfRows = intNoOfRows + 1
                    End If
                End If

            Next rowno
        Catch Ex As Exception

        End Try
    End Sub

#End Region

#Region "New Solve Dialog"

    ''' <summary>
    ''' Two fixed entries, "2" and "3", at indices 0 and 1: the pulley counts offered.
    ''' </summary>
    Public ArrayNumOfPullys(1) As Object ''Public Array to store number of pullys
    Public Sub FillArrayNumOfPullys()
        ArrayNumOfPullys(0) = "2"
        ArrayNumOfPullys(1) = "3"
    End Sub
    ''' <summary>
    ''' Twenty-three slots (0 to 22), shared by both fill routines below.
    ''' </summary>
    Public ArrayTransmissionRatio(22) As Object ''Public Array to store transmission ratio

    ''' <summary>
    ''' Stores the ratios as strings with a period decimal separator. Each step is roughly 12
    ''' percent above the one before, for example 1.12 / 1.0 = 1.12 and 1.25 / 1.12 ≈ 1.116.
    ''' </summary>
    Public Sub FillArrayTransmissionRatio()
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

    ''' <summary>
    ''' Fills the same array with Double values instead of strings. Turning them into text then
    ''' follows the current culture's decimal separator, so 2.24 shows as "2,24" under a comma
    ''' culture. Whichever of the two routines ran last decides the element type callers see.
    ''' </summary>
    Public Sub FillArrayTransmissionRatio_CommaDelimiter()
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

#End Region

End Module
End Namespace
