''' <summary>
''' Holds one process definition as plain settings: its name, description, template, start, error
''' and exit page file names, a system-process flag and an options string. The constructor fills
''' every field, and each setting is then read through a read-only property and changed only through
''' its matching Set method, so the class has no public property setters.
''' </summary>
Public Class FMProcess
	Inherits FMElement

	' Process name
	Private m_Name As String

	' Process description
	Private m_Description As String

	' Process template file name
	Private m_Template As String

	' Process Start page file name
	Private m_StartPage As String

	' Process Error page file name
	Private m_ErrorPage As String

	' Process Exit page file name
	Private m_ExitPage As String

	' Flag to indicate if is SystemProcess
	Private m_SystemProcess As Boolean

	' Contains the Configurator module options
	Private m_ProcessOptions As String

	' Creates an instance of the class with the given process settings
	'-------------------------------------------------------------------------------------------------------
	Public Sub New(ByVal name As String, ByVal description As String, ByVal template As String,
				   ByVal startPage As String, ByVal errorPage As String, ByVal exitPage As String,
				   ByVal systemProcess As Boolean, ByVal processOptions As String)
		' Each argument is stored exactly as passed, with no checks or defaults, so a Nothing or
		' empty string stays Nothing or empty in the matching property.
		m_Name = name
		m_Description = description
		m_Template = template
		m_StartPage = startPage
		m_ErrorPage = errorPage
		m_ExitPage = exitPage
		m_SystemProcess = systemProcess
		m_ProcessOptions = processOptions
	End Sub

	''' <summary>
	''' Read-only so that a rename is an explicit SetName call; the same getter and Set method
	''' pairing holds for every setting below.
	''' </summary>
	Public ReadOnly Property Name() As String
		Get
			Return m_Name
		End Get
	End Property

	Public Sub SetName(name As String)
		m_Name = name
	End Sub

	Public ReadOnly Property Description() As String
		Get
			Return m_Description
		End Get
	End Property

	Public Sub SetDescription(description As String)
		m_Description = description
	End Sub

	Public ReadOnly Property Template() As String
		Get
			Return m_Template
		End Get
	End Property

	Public Sub SetTemplate(ByVal Template As String)
		m_Template = Template
	End Sub

	Public ReadOnly Property StartPage() As String
		Get
			Return m_StartPage
		End Get
	End Property

	Public Sub SetStartPage(ByVal StartPage As String)
		m_StartPage = StartPage
	End Sub

	Public ReadOnly Property ErrorPage() As String
		Get
			Return m_ErrorPage
		End Get
	End Property

	Public Sub SetErrorPage(ByVal ErrorPage As String)
		m_ErrorPage = ErrorPage
	End Sub

	Public ReadOnly Property ExitPage() As String
		Get
			Return m_ExitPage
		End Get
	End Property

	Public Sub SetExitPage(ByVal ExitPage As String)
		m_ExitPage = ExitPage
	End Sub

	''' <summary>
	''' Backed by m_SystemProcess; only the constructor and SetIsSystemProcess change it.
	''' </summary>
	Public ReadOnly Property IsSystemProcess() As Boolean
		Get
			Return m_SystemProcess
		End Get
	End Property

	Public Sub SetIsSystemProcess(systemProcess As Boolean)
		m_SystemProcess = systemProcess
	End Sub

	''' <summary>
	''' Kept as one undivided string; this class does not parse or validate it.
	''' </summary>
	Public ReadOnly Property ProcessOptions() As String
		Get
			Return m_ProcessOptions
		End Get
	End Property

	Public Sub SetProcessOptions(ByVal ProcessOptions As String)
		m_ProcessOptions = ProcessOptions
	End Sub

End Class
