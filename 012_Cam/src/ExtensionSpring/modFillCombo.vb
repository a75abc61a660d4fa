' Loads the extension spring's wire-diameter list and material constants from SQLite into
' module-level arrays and fields that other code reads. fillWireDia is the entry point. For a
' nonzero material it reads G and D from the material's row, then uses stdChoosen to pick one of
' three fill routines. For choices 2 and 4 it passes the material's startWD and endWD range
' through the private StartDiameter and EndDiameter fields. Each fill routine copies the first
' column of the returned rows into ArrayWireDia, divides each value by 1000, and leaves
' ArrayWireDiaSize at the last filled index. DBConnection is never configured here, so its
' connection string must be set elsewhere before any fill.
Imports System.Data.SQLite
Namespace ExtensionSpring
Module modFillCombo
    ''' <summary>
    ''' Shared by every query in this module; no routine here creates or closes its own connection.
    ''' </summary>
    Public DBConnection As New SQLiteConnection

    'IOCHANGES
    Public ArrayWirediaIndex As Integer
    ''' <summary>
    ''' Holds up to 151 diameters, indices 0 to 150; after a fill that clears it, slots past
    ''' ArrayWireDiaSize are zero.
    ''' </summary>
    Public ArrayWireDia(150) As Double
    ''' <summary>
    ''' After a fill this is the index of the last valid entry, not the count: 4 rows give 3, and an
    ''' empty ANSI or DIN table gives -1.
    ''' </summary>
    Public ArrayWireDiaSize As Short
    Public ArraySafty(5) As Object ' donot change the definition
    Public ArrayHookType(5) As Object ' donot change the definition
    Public WireDiaComboFlag As Short
    Public MaterialChangedFlag As Short
    ''' <summary>
    ''' Set only in fillWireDia for stdChoosen 2 and 4, and read by Fill_Dia as an inclusive range.
    ''' </summary>
    Private StartDiameter As Double
    Private EndDiameter As Double
    Public ModulusOfRigidity As Double
    Public ReduceInitialTension As Double
    Public MatDensity As Double


    ''' <summary>
    ''' Six safety-factor choices, kept as strings in ascending order.
    ''' </summary>
    Public Sub FillArraySafty()
        ArraySafty(0) = "1"
        ArraySafty(1) = "1.5"
        ArraySafty(2) = "2"
        ArraySafty(3) = "2.5"
        ArraySafty(4) = "3"
        ArraySafty(5) = "4"
    End Sub
    Public Sub fillWireDia(ByRef SpringMaterial As Short)


        Dim dadtest As New SQLiteDataAdapter
        Dim dtstest As New DataSet

        Dim cmdtest As New SQLiteCommand
        Dim sqltest As String

        ' Material 0 skips the lookup, so ModulusOfRigidity, MatDensity and ReduceInitialTension
        ' keep whatever values they held before.
        If SpringMaterial <> 0 Then
            sqltest = "Select * from spring_material where matID = " & _
            regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpringMaterial)) & ""
            cmdtest.Connection = DBConnection
            cmdtest.CommandText = sqltest
            dadtest.SelectCommand = cmdtest
            dadtest.Fill(dtstest)

            ' Only the first matching row is used; a matID with no row makes Rows(0) throw.
            ModulusOfRigidity = dtstest.Tables(0).Rows(0).Item("G")
            MatDensity = dtstest.Tables(0).Rows(0).Item("D")
        End If
        ' Values of stdChoosen other than 1 to 4 fill nothing and leave the previous list in
        ' place.
        Select Case stdChoosen

            Case 1
                Call Fill_ANSI_Dia(SpringMaterial)

            Case 2

                ' dtstest only holds a table when the lookup ran, hence the same guard as above.
                If SpringMaterial <> 0 Then
                    StartDiameter = dtstest.Tables(0).Rows(0).Item("startWD")
                    EndDiameter = dtstest.Tables(0).Rows(0).Item("endWD")
                End If
                Call Fill_Dia(SpringMaterial)

            Case 3

                Call Fill_Din_Dia(SpringMaterial)

            Case 4

                If SpringMaterial <> 0 Then
                    StartDiameter = dtstest.Tables(0).Rows(0).Item("startWD")
                    EndDiameter = dtstest.Tables(0).Rows(0).Item("endWD")
                    ' Only standard 4 reads RF; with standard 2 ReduceInitialTension keeps its
                    ' earlier value.
                    ReduceInitialTension = dtstest.Tables(0).Rows(0).Item("RF")
                End If
                Call Fill_Dia(SpringMaterial)

        End Select

    End Sub
    Private Sub Fill_Dia(ByRef SpringMaterial As Short)

        Dim dad1 As New SQLiteDataAdapter
        Dim dts1 As New DataSet
        Dim cmd1 As New SQLiteCommand
        Dim sql1 As String
        Dim k As Integer
        Dim m As Short

        ' Both bounds are inclusive, so diameters equal to startWD or endWD are kept.
        If SpringMaterial <> 0 Then
            sql1 = "select * from spring_wireDia where wire_dia >= " & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(StartDiameter)) & " and wire_dia <= " & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(EndDiameter)) & ""
        Else
            sql1 = "select * from SpringWireDia_User"
        End If
        cmd1.Connection = DBConnection
        cmd1.CommandText = sql1
        dad1.SelectCommand = cmd1
        dad1.Fill(dts1)

        Dim lbounds As Short
        ' An empty result leaves ArrayWireDia and ArrayWireDiaSize exactly as the previous fill
        ' left them, unlike the ANSI and DIN routines.
        If Not dts1.Tables(0).Rows.Count = 0 Then
            lbounds = UBound(ArrayWireDia)
            m = 0

            ' Zeroes every slot first, so no value from a longer earlier list survives past the
            ' new end.
            While m <= lbounds
                ArrayWireDia(m) = 0
                m = m + 1
            End While

            m = 0
            ArrayWireDiaSize = 0
            For k = 0 To dts1.Tables(0).Rows.Count - 1
                ' Only column 0 of each row is read, so the diameter must be the table's first
                ' column.
                ArrayWireDia(k) = dts1.Tables(0).Rows(k).Item(0)
                ArrayWireDiaSize = ArrayWireDiaSize + 1
            Next

            ' Turns the count into the last index: three rows give ArrayWireDiaSize 2.
            ArrayWireDiaSize = ArrayWireDiaSize - 1
            lbounds = ArrayWireDiaSize
            m = 0

            While m <= lbounds
                ' Scales each stored value by 1/1000; a stored 800 becomes 0.8.
                ArrayWireDia(m) = ArrayWireDia(m) / 1000
                m = m + 1
            End While
        End If
    End Sub

    Private Sub Fill_ANSI_Dia(ByRef SpringMaterial As Short)
        Dim dad1 As New SQLiteDataAdapter
        Dim dts1 As New DataSet
        Dim sql1 As String = ""
        Dim cmd1 As New SQLiteCommand

        Dim k As Integer
        Dim m As Short


        ' Several material codes share one table; for example, codes 7 through 10 all read
        ' SpringStainlessSteel_4.
        Select Case SpringMaterial
            Case 0
                sql1 = "select * from SpringWireDia_User"
            Case 1, 2
                sql1 = "select * from spring_SteelWire"
            Case 3
                sql1 = "select * from SpringStainlessSteel_1"
            Case 4, 5
                sql1 = "select * from SpringStainlessSteel_2"
            Case 6
                sql1 = "select * from SpringStainlessSteel_3"
            Case 7, 8, 9, 10
                sql1 = "select * from SpringStainlessSteel_4"
            Case 11, 12
                sql1 = "select * from SpringStainlessSteel_5"
            Case 13, 14
                sql1 = "select * from SpringStainlessSteel_6"
            Case 15
                sql1 = "select * from SpringStainlessSteel_7"
        End Select
        cmd1.Connection = DBConnection
        cmd1.CommandText = sql1
        dad1.SelectCommand = cmd1
        dad1.Fill(dts1)

        Dim lbounds As Short
        lbounds = UBound(ArrayWireDia)
        m = 0

        ' Unlike Fill_Dia there is no row-count check. An empty table still clears the list and
        ' sets ArrayWireDiaSize to -1, so the scaling loop then runs zero times.
        While m <= lbounds
            ArrayWireDia(m) = 0
            m = m + 1
        End While
        m = 0
        ArrayWireDiaSize = 0
        For k = 0 To dts1.Tables(0).Rows.Count - 1
            ArrayWireDia(k) = dts1.Tables(0).Rows(k).Item(0)
            ArrayWireDiaSize = ArrayWireDiaSize + 1
        Next

        ArrayWireDiaSize = ArrayWireDiaSize - 1
        lbounds = ArrayWireDiaSize
        m = 0

        While m <= lbounds
            ArrayWireDia(m) = ArrayWireDia(m) / 1000
            m = m + 1
        End While
    End Sub
    Private Sub Fill_Din_Dia(ByRef SpringMaterial As Short)

        Dim dad1 As New SQLiteDataAdapter
        Dim dts1 As New DataSet
        Dim sql1 As String = ""
        Dim cmd1 As New SQLiteCommand
        Dim k As Integer
        Dim m As Short


        ' Same layout as Fill_ANSI_Dia. Codes 1 to 14 each map to their own DIN table, except 2
        ' and 3, which share one.
        Select Case SpringMaterial
            Case 0
                sql1 = "select * from SpringWireDia_User"
            Case 1
                sql1 = "select * from spring_Steel_SL"
            Case 2, 3
                sql1 = "select * from spring_Steel_SMDM"
            Case 4
                sql1 = "select * from spring_Steel_SH"
            Case 5
                sql1 = "select * from spring_Steel_DH"
            Case 6
                sql1 = "select * from Spring_OilHardened_FDC"
            Case 7
                sql1 = "select * from Spring_OilHardened_FDCrV"
            Case 8
                sql1 = "select * from Spring_OilHardened_FDSiCr"
            Case 9
                sql1 = "select * from spring_Steel_TDCVDC"
            Case 10
                sql1 = "select * from spring_Steel_TDCrVVDCrV"
            Case 11
                sql1 = "select * from spring_Steel_TDSiCrVDSiCr"
            Case 12
                sql1 = "select * from Spring_StainlessSteel_4310"
            Case 13
                sql1 = "select * from Spring_StainlessSteel_4401"
            Case 14
                sql1 = "select * from Spring_StainlessSteel_4568"
        End Select

        cmd1.Connection = DBConnection
        cmd1.CommandText = sql1
        dad1.SelectCommand = cmd1
        dad1.Fill(dts1)

        Dim lbounds As Short
        lbounds = UBound(ArrayWireDia)
        m = 0

        While m <= lbounds
            ArrayWireDia(m) = 0
            m = m + 1
        End While

        m = 0
        ArrayWireDiaSize = 0
        For k = 0 To dts1.Tables(0).Rows.Count - 1
            ArrayWireDia(k) = dts1.Tables(0).Rows(k).Item(0)
            ArrayWireDiaSize = ArrayWireDiaSize + 1
        Next

        ArrayWireDiaSize = ArrayWireDiaSize - 1
        lbounds = ArrayWireDiaSize
        m = 0

        ' Applies the same 1/1000 scaling as the other two routines, only to indices 0 through
        ' ArrayWireDiaSize.
        While m <= lbounds
            ArrayWireDia(m) = ArrayWireDia(m) / 1000
            m = m + 1
        End While
    End Sub
End Module
End Namespace
