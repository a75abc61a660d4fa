Namespace DM
''' <summary>
''' Conditional vars
''' </summary>
Public Class CONDNODE

    Public Shared LOOPMODE As String = "LoopMode"


    'condition table file include
    Public Shared TABLESOURCE As String = "TableSource"
    Public Shared DYNCOLCOUNT As String = "DynColCount"
    Public Shared DYNOUTROWCOUNT As String = "DynOutRowCount"


    ' CONDITION INI FILE INCLUDE 
    Public Shared INCLUDEFILE As String = "Include"
    ''' <summary>
    ''' Each include key has a companion date key formed with a "Date" suffix.
    ''' </summary>
    Public Shared INCLUDEFILEDATE As String = "IncludeDate"

    ' WAY INI FILE INCLUDE 
    Public Shared WAYSFILE As String = "Ways"
    Public Shared WAYSFILEDATE As String = "WaysDate"

End Class
End Namespace
