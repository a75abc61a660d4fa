Imports System.Data.SQLite
Imports System.Data
Namespace Column
Module modIOVariables
    Public loadStatus As Short        '0-Form is loading for first time, 1-Form is loading after cancel, 2-Form is loading after deleting the table
    ''' <summary>
    ''' False makes CreatePart build a new part from a template. True makes it re-dimension the part
    ''' of the selected assembly occurrence.
    ''' </summary>
    Public EditFlag As Boolean
    Public Const SEER_Password = "<SEER-PASSWORD>"
    Private DataAdapter1 As New SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New SQLiteCommand
    Public MaterialIndex As Integer = 1
    ''' <summary>
    ''' These helpers and the registry read in CreatePart are all built with SEER_Password.
    ''' </summary>
    Public dbObj As New SEERCommon.SEERDataBaseClass(SEER_Password)
    Public regObj As New SEERCommon.SEERRegistryClass(SEER_Password)
    Public regionalObj As New SEERCommon.SEERReginalSetttingsClass(SEER_Password)
    Public Dbconnection As SQLiteConnection
    Public Const SEER_Help_CHM = "SEER_Help.chm"


End Module
End Namespace
