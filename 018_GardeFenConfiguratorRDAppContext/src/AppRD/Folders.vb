' Works out the install folders the application runs from by reading registry keys first and then
' falling back to the process folder or an environment variable. BASEPATH and FUSIONPATH each try
' their sources in a fixed order and keep the first answer in a Static local, so the lookup runs
' once per process and later registry changes are not seen. The template and help paths are built
' on BASEPATH, so they share its cached value.
Imports System.IO
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Namespace AppRD
  Public Class Folders
    'costanti
    'Default folder if the registry key is not found
    Public Shared DEFAULT_FOLDER As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "GardeFen")

    Public Const RD_APP_DEF_Products_Key As String = "SOFTWARE\\GardeFen\\Products"

    Public Const RD_APP_DEF_Key As String = "SOFTWARE\\GardeFen\\Products\\"

    Public Const RD_APP_FUSION_Key1 As String = "SOFTWARE\\GardeFen\\Fusion\\V2011\\CLIENT\\"
    Public Const RD_APP_FUSION_Key2 As String = "SOFTWARE\\Wow6432Node\\GardeFen\\Fusion\\V2011\\CLIENT\\"
    ' cerca nel registry la cartella di esecuzione di GardeFen
    '
    Public Shared ReadOnly Property BASEPATH() As String
      Get
        ' A Static local keeps the resolved folder between calls. Nothing means it has not been
        ' resolved yet.
        Static oldBase As String
        If (oldBase IsNot Nothing) Then Return oldBase
        Dim regInstallPathKey As String = "SOFTWARE\\GardeFen\\Products\\RD2014"
        Dim regInstallPathValue As String = ""
        'include e program for RD installation
        regInstallPathValue = Registry.ReadSetting(regInstallPathKey, "InstallPath", "")
        If regInstallPathValue <> "" Then
          oldBase = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldBase
        End If
        regInstallPathValue = Registry.ReadSettingHKLM(regInstallPathKey, "InstallPath", "")
        If regInstallPathValue <> "" Then
          oldBase = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldBase
        End If
        ' Without a registry value, the base directory of the current application domain is used.
        ' If that folder is named WebPlayer, its parent folder is taken instead.
        regInstallPathValue = AppDomain.CurrentDomain.BaseDirectory
        If VBNetUtility.LastFolderName(regInstallPathValue) = "WebPlayer" Then
          regInstallPathValue = VBNetUtility.ParentPath(regInstallPathValue)
          oldBase = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldBase
        End If
        oldBase = VBNetUtility.ValidateDir(regInstallPathValue)
        Return oldBase
      End Get
    End Property
    ''' <summary>
    ''' Calling this resolves BASEPATH first if that has not happened yet, so the registry may be
    ''' read here.
    ''' </summary>
    Public Shared Function PROCESS_TEMPLATE_PATH() As String
      Return Path.Combine(BASEPATH, "Templates")
    End Function
    Public Shared Function HELPPATH() As String
      Return Path.Combine(BASEPATH, "Support\Help")
    End Function

    Public Shared IMAGES_SHORTPATHNAME As String = "images"
    Public Shared RESERVED_IMAGES_SHORTPATHNAME As String = "reservedimages"

    ' cerca nel registry la cartella di esecuzione delle DLL GardeFen
    '
    Public Shared ReadOnly Property FUSIONPATH() As String
      Get
        ' This uses the same Static caching as BASEPATH: Nothing means not yet resolved.
        Static oldpath As String
        If (oldpath IsNot Nothing) Then Return oldpath
        ' read INSTALL_PATH key in the registry
        Dim regInstallPathKey As String = ""
        Dim regInstallPathValue As String = ""
        ' Key1 is the native registry path and Key2 the Wow6432Node path, which is where 32-bit
        ' programs see the same keys on 64-bit Windows.
        regInstallPathKey = RD_APP_FUSION_Key1
        regInstallPathValue = Registry.ReadSetting(regInstallPathKey, "InstallPath", "")
        If regInstallPathValue <> "" Then
          oldpath = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldpath
        End If

        regInstallPathKey = RD_APP_FUSION_Key2
        regInstallPathValue = Registry.ReadSetting(regInstallPathKey, "InstallPath", "")
        If regInstallPathValue <> "" Then
          oldpath = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldpath
        End If

        ' The RD_FUSION_PATH environment variable is the last source. An unset variable returns
        ' Nothing, and in VB Nothing compares equal to "", so that case falls through.
        regInstallPathValue = System.Environment.GetEnvironmentVariable("RD_FUSION_PATH")
        If regInstallPathValue <> "" Then
          oldpath = VBNetUtility.ValidateDir(regInstallPathValue)
          Return oldpath
        End If

        ' The empty result is not stored in oldpath, so every later call repeats the full lookup
        ' until some source returns a value.
        Return ""
      End Get
    End Property
  End Class
End Namespace
