Namespace Global.GardeFen.Configurator.RDAppContext.GlobalsRD

    ''' <summary>
    ''' The text constants the editor helpers (ELEditor.vb) import from GlobalsRD.Constants.
    ''' </summary>
    Friend Class Constants
        Public Const EMPTY_STRING As String = ""
        Public Const AUX_DOUBLE_QUOTE As String = """"
        Public Const AUX_CURLY_BRACKETS_OPEN As String = "{"
        Public Const AUX_CURLY_BRACKETS_CLOSE As String = "}"
    End Class

End Namespace
