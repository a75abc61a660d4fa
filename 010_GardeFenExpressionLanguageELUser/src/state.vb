' Holds a command manager together with the command names and operator texts used with it. The
' GET_ constants name commands that open pickers for folders, files, dates and similar values. The
' CMD_OPER_ constants hold the literal text of operators and functions, a comment placeholder, and
' the two-character codes that end in "$".
Imports GardeFen.Widgets.CSControls.CommandManagement
Public Class state
  ''' <summary>
  ''' The manager is created once per state instance with False as its argument. ReadOnly keeps
  ''' CmdManager returning that same object.
  ''' </summary>
  Private ReadOnly m_cmdManager As New CommandManager(False)
  Public ReadOnly Property CmdManager() As CommandManager
    Get
      Return m_cmdManager
    End Get
  End Property

  ''' <summary>
  ''' Each GET_ value is simply the command's name written in upper case.
  ''' </summary>
  Public Const CMD_GET_FOLDER As String = "GET_FOLDER"
  Public Const CMD_GET_FILE As String = "GET_FILE"
  Public Const CMD_GET_DATE As String = "GET_DATE"
  Public Const CMD_GET_BOOLEAN As String = "GET_BOOLEAN"
  Public Const CMD_GET_COLORS As String = "GET_COLORS"
  Public Const CMD_GET_CADVARS As String = "GET_CADVARS"
  Public Const CMD_GET_DBCONN As String = "GET_DBCONN"
  Public Const CMD_GET_CONSTANTS As String = "GET_CONSTANTS"

  ''' <summary>
  ''' Each operator value is the exact text of the operator. For example, CMD_OPER_NOTEQUAL is
  ''' "&lt;&gt;" and CMD_OPER_BRACKETS is the pair "()".
  ''' </summary>
  Public Const CMD_OPER_PLUS As String = "+"
  Public Const CMD_OPER_MINUS As String = "-"
  Public Const CMD_OPER_MULT As String = "*"
  Public Const CMD_OPER_DIV As String = "/"
  Public Const CMD_OPER_EQUAL As String = "="
  Public Const CMD_OPER_NOTEQUAL As String = "<>"
  Public Const CMD_OPER_LESS As String = "<"
  Public Const CMD_OPER_GREATER As String = ">"
  Public Const CMD_OPER_LESSEQUAL As String = "<="
  Public Const CMD_OPER_GREATEREQUAL As String = ">="
  Public Const CMD_OPER_BRACKETS As String = "()"
  Public Const CMD_OPER_LEFTBRACKET As String = "("
  Public Const CMD_OPER_RIGHTBRACKET As String = ")"
  Public Const CMD_OPER_AND As String = "And"
  Public Const CMD_OPER_OR As String = "Or"
  Public Const CMD_OPER_XOR As String = "Xor"
  Public Const CMD_OPER_NOT As String = "Not"
  Public Const CMD_OPER_ELEV2 As String = "x^2"
  Public Const CMD_OPER_ELEV3 As String = "x^3"
  Public Const CMD_OPER_ELEVY As String = "x^y"
  Public Const CMD_OPER_SQRT As String = "Sqrt"
  Public Const CMD_OPER_EXP As String = "Exp"
  Public Const CMD_OPER_LOG As String = "Log"
  Public Const CMD_OPER_SIN As String = "Sin"
  Public Const CMD_OPER_COS As String = "Cos"
  Public Const CMD_OPER_TAN As String = "Tan"
  ''' <summary>
  ''' The text begins with an apostrophe, the comment marker used in the files' own comments.
  ''' </summary>
  Public Const CMD_OPER_COMMENT As String = "' Insert Comments Here"

  ''' <summary>
  ''' These five codes share the "$" suffix and differ only in their first letter.
  ''' </summary>
  Public Const CMD_OPER_CONST As String = "C$"
  Public Const CMD_OPER_FUNC As String = "F$"
  Public Const CMD_OPER_VAR As String = "V$"
  Public Const CMD_OPER_TAG As String = "T$"
  Public Const CMD_OPER_ERR As String = "E$"
End Class
