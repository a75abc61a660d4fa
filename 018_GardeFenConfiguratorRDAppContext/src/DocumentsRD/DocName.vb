Namespace DocumentsRD
''' <summary>
''' Public const for main document name
''' </summary>
Public Class DocName

    ''' <summary>
    ''' GardeFen main document name
    ''' </summary>
    Public Const EDMRD_DOC_NAME As String = "EDM_RD"

    ''' <summary>
    ''' Edm layer document name
    ''' </summary>
    Public Const EDMCADLAYER_DOC_NAME As String = "EDM_CADLAYER"

    ''' <summary>
    ''' material document
    ''' </summary>
    Public Const MATERIAL_DOC_NAME As String = "MATERIAL_DOC"

    ''' <summary>
    ''' action definition manager document
    ''' </summary>
    Public Const ACTION_DEF_MANAGER_DOC_NAME As String = "ACTION_DEF_MANAGER_DOC"

    ''' <summary>
    ''' local memory player
    ''' </summary>
    Public Const LOCALMEMORY_PLAYER_DOC_NAME As String = "LOCAL_MEMORY_PLAYER"

    ''' <summary>
    ''' local memory designer
    ''' </summary>
    Public Const LOCALMEMORY_DESIGNER_DOC_NAME As String = "LOCAL_MEMORY_DESIGNER"

    ''' <summary>
    ''' local memory presets
    ''' </summary>
    Public Const LOCALMEMORY_PRESETS_DOC_NAME As String = "LOCAL_MEMORY_PRESETS"

    ''' <summary>
    ''' Const values are copied into calling assemblies at build time, so changing any document name
    ''' needs every user rebuilt. Ranking follows the LOCAL_MEMORY_ prefix shared by the player,
    ''' designer and presets documents.
    ''' </summary>
    Public Const LOCALMEMORY_RANKING_DOC_NAME As String = "LOCAL_MEMORY_RANKING"

    ''' <summary>
    ''' CAD file
    ''' </summary>
    Public Const FILE_CAD_EDM As String = "FILE_CAD_EDM"

    ''' <summary>
    ''' Excel worksheet
    ''' </summary>
    Public Const FILE_WORKSHEET_EXCEL As String = "FILE_WORKSHEET_EXCEL"

    ''' <summary>
    ''' Word processor
    ''' </summary>
    Public Const FILE_WORDPROCESSOR_WORD As String = "FILE_WORDPROCESSOR_WORD"

    ''' <summary>
    ''' Generic file
    ''' </summary>
    Public Const FILE_GENERIC As String = "FILE_GENERIC"

    ''' <summary>
    ''' Generic db (oledb) 
    ''' </summary>
    Public Const DB_TYPE_OLEDB As String = "DB_TYPE_OLEDB"

End Class 'DocName
End Namespace
