''' <summary>
''' bom link list type
''' </summary>
Public Class BOMLinkRD

    Public Const TYPE_NAME As String = "Attributes_on_BOM"
    Public Const SCHEMA_TABLE_NAME As String = "BOMLink"

    ''' <summary>
    ''' ParentVersion and ChildVersion sit outside AttributesRequired, so IsRequired returns False
    ''' for them.
    ''' </summary>
    Public Const PARENTVERSION As String = "ParentVersion"
    Public Const CHILDVERSION As String = "ChildVersion"

    Public Shared TYPE_NAME_LIST As String = "Attributes_on_BOM[]"

    ''' <summary>
    ''' Same lookup as BOMAddRD.IsRequired, but over this class's shorter AttributesRequired. So
    ''' "materialcode", "bomoperation" or "configuredbom" give False here.
    ''' </summary>
    Public Shared Function IsRequired(fieldName As String) As Boolean
        Try
            Dim requiredType As Type = GetType(BOMLinkRD.AttributesRequired)

            Dim fieldInfo = requiredType.GetField(fieldName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)

            If fieldInfo Is Nothing Then
                Return False
            End If


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' IsRequired matches these field names, not their values. Renaming a constant here changes its
    ''' result even when the string stays the same.
    ''' </summary>
    Public Class AttributesRequired
        Public Const PARENTCODE As String = "ParentCode"

        ''' <summary>
        ''' childcode (material code)
        ''' </summary>
        Public Const CHILDCODE As String = "ChildCode"

        ''' <summary>
        ''' description
        ''' </summary>
        Public Const DESCRIPTION As String = "Description"

        ''' <summary>
        ''' livello
        ''' </summary>
        Public Const LEVEL As String = "Level"

        ''' <summary>
        ''' folder
        ''' </summary>
        Public Const FOLDER As String = "Folder"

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
