''' <summary>
''' bom link list type
''' </summary>
Public Class BOMAddRD

    ''' <summary>
    ''' Same TYPE_NAME and TYPE_NAME_LIST as BOMLinkRD; only SCHEMA_TABLE_NAME tells the two apart.
    ''' </summary>
    Public Const TYPE_NAME As String = "Attributes_on_BOM"
    Public Const SCHEMA_TABLE_NAME As String = "BOMAdd"

    Public Shared TYPE_NAME_LIST As String = "Attributes_on_BOM[]"

    ''' <summary>
    ''' Returns True when fieldName matches, ignoring case, the name of a Public Shared field of
    ''' AttributesRequired. It matches the member name, not the constant's value: "Qty" gives False,
    ''' "quantity" gives True, and "AddToParent" gives False.
    ''' </summary>
    Public Shared Function IsRequired(fieldName As String) As Boolean
        Try
            Dim requiredType As Type = GetType(BOMAddRD.AttributesRequired)

            ' A null fieldName makes GetField throw; the Catch turns that, and any other
            ' reflection failure, into False.
            Dim fieldInfo = requiredType.GetField(fieldName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)

            If fieldInfo Is Nothing Then
                Return False
            End If


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Class AttributesRequired
        Public Const CONFIGUREDBOM As String = "ConfiguredBOM"

        Public Const PARENTCODE As String = "ParentCode"

        ''' <summary>
        ''' childcode (material code)
        ''' </summary>
        Public Const CHILDCODE As String = "ChildCode"

        ''' <summary>
        ''' materialcode (extra)
        ''' </summary>
        Public Const MATERIALCODE As String = "MaterialCode"

        ''' <summary>
        ''' materialnewcode (extra)
        ''' </summary>
        Public Const MATERIALNEWCODE As String = "MaterialNewCode"

        ''' <summary>
        ''' add to parent
        ''' </summary>
        Public Const MATERIALPARENTCODE As String = "AddToParent"


        ''' <summary>
        ''' Operation
        ''' </summary>
        Public Const BOMOPERATION As String = "BOMOperation"

        ''' <summary>
        ''' BOM options
        ''' </summary>
        Public Const BOMOPTIONS As String = "BOMOptions"

        ''' <summary>
        ''' livello
        ''' </summary>
        Public Const LEVEL As String = "Level"

        ''' <summary>
        ''' folder
        ''' </summary>
        Public Const FOLDER As String = "Folder"

        ''' <summary>
        ''' description
        ''' </summary>
        Public Const DESCRIPTION As String = "Description"

        ''' <summary>
        ''' quantiy
        ''' </summary>
        Public Const QUANTITY As String = "Qty"

        ''' <summary>
        ''' quantiy um
        ''' </summary>
        Public Const QUANTITYUM As String = "QtyUM"

        ''' <summary>
        ''' cost
        ''' </summary>
        Public Const COST As String = "Cost"

        ''' <summary>
        ''' valid start date
        ''' </summary>
        Public Const VALIDITYSTART As String = "ValidityStart"

        ''' <summary>
        ''' valid end date
        ''' </summary>
        Public Const VALIDITYEND As String = "ValidityEnd"

    End Class

End Class
