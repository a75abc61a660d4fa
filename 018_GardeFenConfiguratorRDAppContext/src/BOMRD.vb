Imports GardeFen.Configurator.RDAppContext.GlobalsRD.DM

''' <summary>
''' front and back end BOM type name
''' </summary>
Public Class BOMRD

    Public Const TYPE_NAME As String = "BOM"

    Public Const INTERNAL_SUBBOM As String = "_____RD_____INTERNAL_____RD_____SubBOM"

    ''' <summary>
    ''' Lower-case field names of the BOM type, unlike the capitalised names used by the BOM
    ''' attribute classes.
    ''' </summary>
    Public Class Fields

        Public Const MATERIAL As String = "material"

        Public Const LINKS As String = "links"

        Public Const HEADER As String = "header"

    End Class
End Class
