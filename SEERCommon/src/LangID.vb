''' <summary>
''' The language of the host session, set by the start-up add-in when it connects.
''' </summary>
Public NotInheritable Class LangID

    ''' <summary>Language id of the host's user interface (e.g. 1031 German).</summary>
    Public Shared DefaultLangID As Integer

    ''' <summary>Language id used when no table of DefaultLangID is there.</summary>
    Public Shared DefaultNeutralLangID As Integer

    Private Sub New()
    End Sub

End Class
