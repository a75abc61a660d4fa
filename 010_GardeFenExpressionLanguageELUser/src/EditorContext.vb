' Holds the settings an expression editor works with: a semantic environment, an expression mode,
' an editing switch, a line-length limit, and a label and description. It maps numeric lexer token
' types to display colors and tells which token types count for intellisense. Menu actions for
' search, definition and evaluation go out through public delegate fields that the host assigns.
' Both constructors go through Init, so every instance starts with the same defaults.
Imports antlr
Imports antlr.Token
Imports GardeFen.ExpressionLanguage.ELLogic.AntlrParser
Imports uEditor = GardeFen.ExpressionLanguage.ELUserInterface
Imports uDocEditor = GardeFen.ExpressionLanguage.ELUserInterface.Documentation.DocumentEditor
Imports RDFoundationModel = GardeFen.Configurator.RDFoundationModel
Imports RDAppContext = GardeFen.Configurator.RDAppContext


Public Class EditorContext

	''' <summary>
	''' Set only in Init and exposed read-only through Env, so it stays fixed for the life of the
	''' instance.
	''' </summary>
	Private m_Env As RDFoundationModel.FMSemanticEnv
	Private m_ExpMode As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE
	Private m_ExpEditingEnabled As Boolean
	''' <summary>
	''' Init sets this to Integer.MaxValue; it changes only through the MaxCharPerLine property.
	''' </summary>
	Private m_MaxCharPerLine As Integer

	Private m_Label As String
	Private m_Description As String

	Public Delegate Sub SearchMenuClickDelegate(ByVal sText As String)
	''' <summary>
	''' The constructors leave these delegate fields Nothing, so a caller must check for Nothing
	''' before invoking them.
	''' </summary>
	Public SearchMenuClick As SearchMenuClickDelegate

	Public Delegate Sub DefinitionMenuClickDelegate(ByVal sText As String)
	Public DefinitionMenuClick As DefinitionMenuClickDelegate


	''' <summary>
	''' The ByRef flag lets the handler send a state back to whoever invoked the evaluation.
	''' </summary>
	Public Delegate Sub EvalMenuClickDelegate(ByVal sScript As String, ByRef IsRunEnvActive As Boolean)
	Public EvalMenuClick As EvalMenuClickDelegate


	' Couleurs d'affichage
	Private Shared ReadOnly COLOR_VAR As Drawing.Color = Drawing.SystemColors.WindowText
	Private Shared ReadOnly COLOR_INSTRUCTION As Drawing.Color = Drawing.Color.Blue
	Private Shared ReadOnly COLOR_GENERIC As Drawing.Color = Drawing.SystemColors.WindowText
	Private Shared ReadOnly COLOR_STRING As Drawing.Color = Drawing.Color.Gray
	Private Shared ReadOnly COLOR_COMMENT As Drawing.Color = Drawing.Color.Green
	Private Shared ReadOnly COLOR_NOTOKEN As Drawing.Color = Drawing.SystemColors.WindowText

	Public Sub New(ByVal oEnv As RDFoundationModel.FMSemanticEnv, ByVal bExpEditingEnabled As Boolean, ByVal eMode As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE, ByVal sLabel As String, ByVal sDescription As String)
		Init(oEnv, bExpEditingEnabled, eMode, sLabel, sDescription)
	End Sub

	''' <summary>
	''' Passes empty strings for Label and Description.
	''' </summary>
	Public Sub New(ByVal oEnv As RDFoundationModel.FMSemanticEnv, ByVal bExpEditingEnabled As Boolean, ByVal eMode As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE)
		Init(oEnv, bExpEditingEnabled, eMode, "", "")
	End Sub

	''' <summary>
	''' Nothing gives COLOR_NOTOKEN. Otherwise Select Case takes the first matching branch: type 16
	''' falls in 14 To 18 and is generic, 44 is instruction blue, and an unlisted type such as 40
	''' falls to Case Else. The var, generic and no-token colors are all WindowText, so only blue,
	''' gray and green stand out.
	''' </summary>
	Public Function GetColorForToken(ByVal t As Token) As Drawing.Color
		If t Is Nothing Then Return COLOR_NOTOKEN

		Dim ttp As Integer = t.Type

		Select Case ttp
			Case 7, 14 To 18, 23, 26, 28, 30 To 37
				Return COLOR_GENERIC

			Case 41
				Return COLOR_COMMENT

			Case 38
				Return COLOR_STRING

			Case 29
				Return COLOR_VAR

			Case 4 To 6, 8 To 13, 19 To 22, 24, 25, 27, 44, 45
				Return COLOR_INSTRUCTION

			Case Else
				Return COLOR_GENERIC
		End Select
	End Function

	''' <summary>
	''' The Static array is built once per instance. A Nothing token raises an exception, which goes
	''' to ErrHandlerRaise; if that returns, the result is the default False.
	''' </summary>
	Public Function IsIntellisenseContextToken(ByVal t As Token) As Boolean
		Try
100:			Static s_Arr() As Integer = New Integer() {29, 33, 14, 15, 17, 18, 31, 36, 32}

300:			Return Array.IndexOf(s_Arr, t.Type) <> -1
		Catch ex As System.Exception
			GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
		End Try

	End Function

	''' <summary>
	''' Type 33 also appears in the context set, while 8 and 30 appear only in this set.
	''' </summary>
	Public Function IsIntellisenseToken(ByVal t As Token) As Boolean
		Try
100:			Static s_Arr2() As Integer = New Integer() {33, 8, 30}

300:			Return Array.IndexOf(s_Arr2, t.Type) <> -1
		Catch ex As System.Exception
			GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
		End Try

	End Function

	Public ReadOnly Property Label() As String
		Get
			Return m_Label
		End Get
	End Property
	Public ReadOnly Property Description() As String
		Get
			Return m_Description
		End Get
	End Property

	Public ReadOnly Property Env() As RDFoundationModel.FMSemanticEnv
		Get
			Return m_Env
		End Get
	End Property

	Public Property ExpMode() As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE
		Get
			Return m_ExpMode
		End Get
		Set(ByVal value As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE)
			m_ExpMode = value
		End Set
	End Property

	Public Property ExpEditingEnabled() As Boolean
		Get
			Return m_ExpEditingEnabled
		End Get
		Set(ByVal value As Boolean)
			m_ExpEditingEnabled = value
		End Set
	End Property

	Public Property MaxCharPerLine() As Integer
		Get
			Return m_MaxCharPerLine
		End Get
		Set(ByVal value As Integer)
			m_MaxCharPerLine = value
		End Set
	End Property

	Private Sub Init(ByVal oEnv As RDFoundationModel.FMSemanticEnv, ByVal bExpEditingEnabled As Boolean, ByVal eMode As RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE, Optional ByVal sLabel As String = "", Optional ByVal sDescription As String = "")
		m_Env = oEnv
		m_ExpEditingEnabled = bExpEditingEnabled
		m_ExpMode = eMode
		m_Label = sLabel
		m_Description = sDescription

		m_MaxCharPerLine = Integer.MaxValue
	End Sub

End Class
