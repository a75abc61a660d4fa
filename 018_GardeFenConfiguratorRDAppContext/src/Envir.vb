Imports GardeFen.VisualBasic.Utility

'
' classe contenente file config
' che
' e' costante per tutte le appl

Public Class Envir
  'in questo namespace ci sono scritte enviroment variables che vanno modificate dentro il rdconfig

  Public Shared RD_SAVEAS2004 As String = "RD_SAVEAS2004"
  ''' <summary>
  ''' Each value equals its field name. These are names of environment variables to look up, not
  ''' their contents.
  ''' </summary>
  Public Shared RD_SAVEAS2006 As String = "RD_SAVEAS2006"
  Public Shared RD_SAVEAS2008 As String = "RD_SAVEAS2008"
  Public Shared RD_SAVEAS2011 As String = "RD_SAVEAS2011"
  Public Shared RD_SAVEAS2014 As String = "RD_SAVEAS2014"
  ''' <summary>
  ''' scrive in che path mettere il log del controllo del license
  ''' se le licenze sono a nodo
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared RD_LICENSE_LOG As String = "RD_LICENSE_LOG"
  ''' <summary>
  ''' Fields are Shared and not ReadOnly, so any code can reassign a name at run time and change
  ''' which variable is read.
  ''' </summary>
  Public Shared RD_LICENSE_FILE As String = "RD_LICENSE_FILE"
  Public Shared RD_SEARCHPATH As String = "RD_SEARCHPATH"
  Public Shared RD_DEV_MODE As String = "RD_DEV_MODE"
  Public Shared RD_STA_MODE As String = "RD_STA_MODE"
  Public Shared RD_EXTENSIONSPATH As String = "RD_EXTENSIONSPATH"
  Public Shared RD_HIDDENLIBS As String = "RD_HIDDENLIBS"
  Public Shared RD_STAMODELIBS As String = "RD_STAMODELIBS"
  Public Shared RD_CULTURE_OVERRIDE As String = "RD_CULTURE_OVERRIDE"
  Public Shared RD_ACTIONS_KEY As String = "RD_ACTIONS_KEY"
  Public Shared RD_DEBUG As String = "RD_DEBUG"

End Class
