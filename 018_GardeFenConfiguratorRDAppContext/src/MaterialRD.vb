' Names the material attribute type, its schema table and its list form, and the attributes a
' material needs: code, description and cost.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.DM

Public Class MaterialRD

    Public Const TYPE_NAME As String = "Attributes_on_Material"
    Public Const SCHEMA_TABLE_NAME As String = "Material"

    ''' <summary>
    ''' The list type name is the single type name plus "[]". As a Shared field rather than a Const,
    ''' it can be reassigned at run time.
    ''' </summary>
    Public Shared TYPE_NAME_LIST As String = "Attributes_on_Material[]"

    ''' <summary>
    ''' attributi material
    ''' </summary>
    Public Class AttributesRequired

        ''' <summary>
        ''' nome
        ''' </summary>
        Public Const CODE As String = "Code"

        ''' <summary>
        ''' description
        ''' </summary>
        Public Const DESCRIPTION As String = "Description"

        ''' <summary>
        ''' cost
        ''' </summary>
        Public Const COST As String = "Cost"

    End Class

End Class
