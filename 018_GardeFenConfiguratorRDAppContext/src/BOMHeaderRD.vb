''' <summary>
''' Holds header attribute names only. Unlike BOMAddRD and BOMLinkRD there is no TYPE_NAME_LIST or
''' IsRequired here. ValidityStart and ValidityEnd are the same strings in all three classes.
''' </summary>
Public Class BOMHeaderRD

    Public Const TYPE_NAME As String = "Attributes_on_Header"

    Public Const SCHEMA_TABLE_NAME As String = "BOMHeader"


    ''' <summary>
    ''' attributi header bom
    ''' </summary>
    Public Class AttributesRequired

        ''' <summary>
        ''' bom type
        ''' </summary>
        Public Const BOMTYPE As String = "BOMType"

        ''' <summary>
        ''' author
        ''' </summary>
        Public Const AUTHOR As String = "Author"

        ''' <summary>
        ''' comments
        ''' </summary>
        Public Const COMMENTS As String = "Comments"

        ''' <summary>
        ''' version
        ''' </summary>
        Public Const VERSION As String = "Version"

        ''' <summary>
        ''' creation date
        ''' </summary>
        Public Const CRDATE As String = "CrDate"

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
