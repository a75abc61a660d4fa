' Declares the SYSTEMTIME and FILETIME layouts and the kernel32 calls that fill a SYSTEMTIME with
' the current time: local time from GetLocalTime, UTC from GetSystemTime.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Module API_Time

    Friend Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    Friend Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    ' Time Declares 
    Friend Declare Sub GetLocalTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
    Friend Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)

End Module
