' Loads the list of available wire diameters from the SQLite database into the shared ArrayWireDia
' for the selected standard and spring material, and reads that material's G and D values into
' ModulusOfRigidity and MatDensity. fillWireDia is the entry point: it reads the material row,
' then picks one of three fillers by stdChoosen, passing the start and end diameters to Fill_Dia
' through module fields. Each filler zeroes the array, copies the first column of every returned
' row, sets ArrayWireDiaSize to the last used index and divides each entry by 1000. Every query
' uses the shared Dbconnection, which DataAdapter.Fill opens and closes again if it is closed.
Imports System.Data.SQLite
Imports SEERModel

Namespace CompressionSpring
Module modFillCombo

    Public ArrayWirediaIndex As Integer
    ''' <summary>
    ''' Six safety-factor choices stored as strings at indexes 0 to 5, filled by FillArraySafty.
    ''' </summary>
    Public ArraySafty(5)
	''' <summary>
	''' Holds at most 151 diameters, indexes 0 to 150; entries past ArrayWireDiaSize are left at 0
	''' after each fill.
	''' </summary>
	Public ArrayWireDia(150)

	Public Dbconnection As New SQLiteConnection 
	''' <summary>
	''' Index of the last valid entry in ArrayWireDia, not a count: 4 rows give 3, and no rows give
	''' -1 in Fill_ANSI_Dia and Fill_Din_Dia.
	''' </summary>
	Public ArrayWireDiaSize As Short
	
	''' <summary>
	''' Wire diameter range of the current material, set by fillWireDia only for standards 2 and 4
	''' and read as query bounds by Fill_Dia.
	''' </summary>
	Private StartDiameter As Double
	Private EndDiameter As Double
	
	Public ModulusOfRigidity As Double
	Public MatDensity As Double
	
	Public WireDiaComboFlag As Short
	Public MaterialChangedFlag As Short
	
	Public Sub FillArraySafty()
		
		ArraySafty(0) = "1"
		ArraySafty(1) = "1.5"
		ArraySafty(2) = "2"
		ArraySafty(3) = "2.5"
		ArraySafty(4) = "3"
		ArraySafty(5) = "4"
	End Sub
	
	'***********************************************************************
    Public Sub fillWireDia(ByRef SpringMaterial As Short)
        Dim da As SQLiteDataAdapter
        Dim ds As DataSet
        Dim cmd As SQLiteCommand
        Dim sql As String

        da = New SQLiteDataAdapter
        ds = New DataSet
        cmd = New SQLiteCommand

        ' Material 0 stands for the user's own wire list, so no material row is read and ds stays
        ' without tables.
        If SpringMaterial <> 0 Then

            sql = "Select * from spring_material where matID = @matID"
            cmd.Parameters.AddWithValue("@matID", SpringMaterial)

            sql = sql & ""

            cmd.Connection = Dbconnection

            cmd.CommandText = sql

            da.SelectCommand = cmd

            da.Fill(ds)

            ' An unknown matID returns no row, so Rows(0) throws here and no diameters are loaded.
            ModulusOfRigidity = ds.Tables(0).Rows(0)("G").ToString
            MatDensity = ds.Tables(0).Rows(0)("D").ToString

        End If

        ' stdChoosen picks the diameter source: 1 and 3 use fixed tables per material, and 2 and 4
        ' use the material's diameter range. Any other value leaves ArrayWireDia as it was.
        Select Case stdChoosen

            Case 1

                Call Fill_ANSI_Dia(SpringMaterial)

            Case 2

                ' A nonzero Short counts as True, and only then does ds hold the row read above.
                If SpringMaterial Then
                    StartDiameter = ds.Tables(0).Rows(0)("startWD").ToString
                    EndDiameter = ds.Tables(0).Rows(0)("endWD").ToString
                End If

                Call Fill_Dia(SpringMaterial)

            Case 3

                Call Fill_Din_Dia(SpringMaterial)

            Case 4

                If SpringMaterial Then
                    StartDiameter = ds.Tables(0).Rows(0)("startWD").ToString
                    EndDiameter = ds.Tables(0).Rows(0)("endWD").ToString
                End If

                Call Fill_Dia(SpringMaterial)

        End Select
		
        da.Dispose()
        cmd.Dispose()
        ds.Dispose()
		If Dbconnection.State = ConnectionState.Open Then
			da = Nothing
			ds = Nothing
			cmd = Nothing
			
		End If
		
	End Sub
	
	'***********************************************************************
    Private Sub Fill_Dia(ByRef SpringMaterial As Short)
        Dim da As SQLiteDataAdapter
        Dim ds As DataSet
        Dim cmd As SQLiteCommand
        Dim sql As String
        Dim i As Short
        Dim k As Integer

        da = New SQLiteDataAdapter
        ds = New DataSet
        cmd = New SQLiteCommand

        If SpringMaterial Then
            ' Both bounds are inclusive: with startWD 500 and endWD 2000, rows with wire_dia from
            ' 500 through 2000 are kept.
            sql = "select * from spring_wireDia where wire_dia >= @startDia and wire_dia <= @endDia"
            cmd.Parameters.AddWithValue("@startDia", StartDiameter)
            cmd.Parameters.AddWithValue("@endDia", EndDiameter)


        ElseIf SpringMaterial = 0 Then
            sql = "select * from SpringWireDia_User"
        End If

        cmd.Connection = Dbconnection
        cmd.CommandText = sql
        da.SelectCommand = cmd
		
        da.Fill(ds)
		
		' A nonzero row count counts as True; an empty result skips the refill, leaving the
		' previous diameters and ArrayWireDiaSize in place.
		If ds.Tables(0).Rows.Count Then 
			
			For i = 0 To UBound(ArrayWireDia)
				ArrayWireDia(i) = 0
			Next 
			
			i = 0
			ArrayWireDiaSize = 0
            For k = 0 To ds.Tables(0).Rows.Count - 1
                ' Only the first column of each row is used, so the table's first column must hold
                ' the diameter.
                ArrayWireDia(k) = ds.Tables(0).Rows(k).Item(0)
                ArrayWireDiaSize = ArrayWireDiaSize + 1
            Next k
			
			' The loop counted rows, so subtracting one turns the count into the last index: 3
			' rows give 2.
			ArrayWireDiaSize = ArrayWireDiaSize - 1

            For i = 0 To ArrayWireDiaSize
                ' Scales the stored values down by 1000, so 1250 becomes 1.25; unused slots stay
                ' 0.
                ArrayWireDia(i) = ArrayWireDia(i) / 1000
            Next i

        End If
        da.Dispose()
        cmd.Dispose()
        ds.Dispose()
		
	End Sub
	
	'***********************************************************************
    Private Sub Fill_ANSI_Dia(ByRef SpringMaterial As Short)
        Dim sql As String
        Dim da As SQLiteDataAdapter
        Dim ds As DataSet
        Dim cmd As SQLiteCommand
        Dim i As Short
        Dim k As Integer


        da = New SQLiteDataAdapter
        ds = New DataSet
        cmd = New SQLiteCommand
        ' Materials map to tables in ranges, so 4 and 5 both read SpringStainlessSteel_2, and 7 to
        ' 10 share SpringStainlessSteel_4.
        Select Case SpringMaterial
            Case 0
                sql = "select * from SpringWireDia_User"
            Case 1 To 2
                sql = "select * from spring_SteelWire"
            Case 3
                sql = "select * from SpringStainlessSteel_1"
            Case 4 To 5
                sql = "select * from SpringStainlessSteel_2"
            Case 6
                sql = "select * from SpringStainlessSteel_3"
            Case 7 To 10
                sql = "select * from SpringStainlessSteel_4"
            Case 11 To 12
                sql = "select * from SpringStainlessSteel_5"
            Case 13 To 14
                sql = "select * from SpringStainlessSteel_6"
            Case 15
                sql = "select * from SpringStainlessSteel_7"

        End Select

        cmd.Connection = Dbconnection
        cmd.CommandText = sql
        da.SelectCommand = cmd
        da.Fill(ds)

        ' Unlike Fill_Dia, this clears the array even when the query returns no rows, so an empty
        ' table leaves all zeros and ArrayWireDiaSize at -1.
        For i = 0 To UBound(ArrayWireDia)
            ArrayWireDia(i) = 0
        Next
        i = 0
        ArrayWireDiaSize = 0
        For k = 0 To ds.Tables(0).Rows.Count - 1
            ArrayWireDia(k) = ds.Tables(0).Rows(k).Item(0)
            ArrayWireDiaSize = ArrayWireDiaSize + 1
        Next k

        ArrayWireDiaSize = ArrayWireDiaSize - 1

        For i = 0 To ArrayWireDiaSize
            ArrayWireDia(i) = ArrayWireDia(i) / 1000
        Next i
        da.Dispose()
        cmd.Dispose()
        ds.Dispose()

    End Sub

    Private Sub Fill_Din_Dia(ByRef SpringMaterial As Short)
        Dim sql As String
        Dim da As SQLiteDataAdapter
        Dim ds As DataSet
        Dim cmd As SQLiteCommand
        Dim i As Short
        Dim k As Integer


        da = New SQLiteDataAdapter
        ds = New DataSet
        cmd = New SQLiteCommand
        ' Each DIN material has its own table except 2 and 3, which share spring_Steel_SMDM;
        ' material 0 again reads the user table.
        Select Case SpringMaterial
            Case 0
                sql = "select * from SpringWireDia_User"
            Case 1
                sql = "select * from spring_Steel_SL"

            Case 2 To 3
                sql = "select * from spring_Steel_SMDM"

            Case 4
                sql = "select * from spring_Steel_SH"

            Case 5
                sql = "select * from spring_Steel_DH"

            Case 6
                sql = "select * from Spring_OilHardened_FDC"

            Case 7
                sql = "select * from Spring_OilHardened_FDCrV"

            Case 8
                sql = "select * from Spring_OilHardened_FDSiCr"

            Case 9
                sql = "select * from spring_Steel_TDCVDC"

            Case 10
                sql = "select * from spring_Steel_TDCrVVDCrV"

            Case 11
                sql = "select * from spring_Steel_TDSiCrVDSiCr"

            Case 12
                sql = "select * from Spring_StainlessSteel_4310"

            Case 13
                sql = "select * from Spring_StainlessSteel_4401"

            Case 14
                sql = "select * from Spring_StainlessSteel_4568"


        End Select

        cmd.Connection = Dbconnection
        cmd.CommandText = sql
        da.SelectCommand = cmd
        da.Fill(ds)

        For i = 0 To UBound(ArrayWireDia)
            ArrayWireDia(i) = 0
        Next
        i = 0
        ArrayWireDiaSize = 0
        For k = 0 To ds.Tables(0).Rows.Count - 1
            ArrayWireDia(k) = ds.Tables(0).Rows(k).Item(0)
            ArrayWireDiaSize = ArrayWireDiaSize + 1
        Next k

        ArrayWireDiaSize = ArrayWireDiaSize - 1

        For i = 0 To ArrayWireDiaSize
            ArrayWireDia(i) = ArrayWireDia(i) / 1000
        Next i
        da.Dispose()
        cmd.Dispose()
        ds.Dispose()

    End Sub
End Module
End Namespace
