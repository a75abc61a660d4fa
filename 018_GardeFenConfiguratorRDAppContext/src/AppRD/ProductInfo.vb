' Product names, descriptions and company strings used for display, plus a shared setting that
' records which application type is running.
Namespace AppRD
  Public Class ProductInfo
    'nome prodotto
    Public Const GARDEFEN_EDITOR_NAME As String = "GardeFen Configurator Editor"
    Public Const GARDEFEN_PLAYER_NAME As String = "GardeFen Configurator Player"
    Public Const GARDEFEN_WEBPLAYER_NAME As String = "GardeFen Web Player"
    'description
    Public Const GARDEFEN_EDITOR_DESCRIPTION As String = "Editor for GardeFen Configurator Processes"
    Public Const GARDEFEN_PLAYER_DESCRIPTION As String = "Player for GardeFen Configurator Processes"
    Public Const GARDEFEN_WEBPLAYER_DESCRIPTION As String = "Web Player for GardeFen Configurator Processes"
    'app name
    Public Const GARDEFEN_APPLICATION_PLAYER_NAME As String = "GardeFen Configurator Application Player"
    'nome azienda
    Public Const COMPANY As String = "GardeFen Srl"
    'nome std
    Public Const GARDEFEN_STANDARD_NAME As String = "GardeFen"
    'copyright
    Public Const COPYRIGHT As String = "Copyright GardeFen Srl"

    Public Const GARDEFEN_HELP_URL As String = "http://docs.example/help/fusion/"

    'VARIABILI COMUNI 2 VBNET E C++ MA DEFINITE OTTO PROGETTO

    Private Shared m_CurrentApplication As Enumerate.E_APP_TYPE = Enumerate.E_APP_TYPE.RDPLAYER
    ''' <summary>
    ''' This is process-wide shared state with no locking. It reads RDPLAYER until some caller
    ''' assigns another value, so any code that reads it before that assignment sees the player
    ''' type.
    ''' </summary>
    Public Shared Property CurrentApplication() As Enumerate.E_APP_TYPE
      Get
        Return m_CurrentApplication
      End Get
      Set(ByVal Value As Enumerate.E_APP_TYPE)
        m_CurrentApplication = Value
      End Set
    End Property
  End Class
End Namespace
