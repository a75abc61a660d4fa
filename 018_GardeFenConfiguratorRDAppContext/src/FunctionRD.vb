Imports GardeFen.Configurator.RDAppContext.GlobalsRD.DM

''' <summary>
''' global function DT
''' </summary>
Public Class FunctionRD

    ''' <summary>
    ''' Type name of the fieldset whose attribute names are the FuncTypeFields constants: Input,
    ''' Result and Options.
    ''' </summary>
    Public Const FUNC_TYPE_NAME As String = "FuncParamType"

    ''' <summary>
    ''' Fieldset FuncParamType
    ''' </summary>Attributi previsti in input ed in output ad una funzione
    Public Class FuncTypeFields
        Public Const INPUT As String = "Input"
        Public Const RESULT As String = "Result"
        Public Const OPTIONS As String = "Options"
    End Class

End Class

Public Class BOMTypesRD

    Public Const TYPE_NAME As String = "BOMTypes"

End Class
