' Describes one branch of a case construct, either a CASE_ITEM carrying a match expression or a
' CASE_ELSE, together with a free-form options string. The constructor sets all three values; type
' and value have read-write properties, while options change only through SetOptions.
Imports System.ComponentModel

Public Class FMCaseGroup
    Inherits FMElement

    Private m_CaseType As E_CASETYPE
    Private m_CaseValue As SFMExp
    Private m_Options As String

    ''' <summary>
    ''' The Description attributes hold the keyword text for each branch kind, which
    ''' System.ComponentModel can read back.
    ''' </summary>
    Public Enum E_CASETYPE
        <Description("CASE_ITEM")> CASETYPE_CASEITEM
        <Description("CASE_ELSE")> CASETYPE_CASEELSE
    End Enum

    Public Property CaseType As E_CASETYPE
        Get
            Return m_CaseType
        End Get
        Set(value As E_CASETYPE)
            m_CaseType = value
        End Set
    End Property

    Public Property CaseValue As SFMExp
        Get
            Return m_CaseValue
        End Get
        Set(value As SFMExp)
            m_CaseValue = value
        End Set
    End Property

    Public ReadOnly Property Options As String
        Get
            Return m_Options
        End Get
    End Property

    Public Sub SetOptions(value As String)
        m_Options = value
    End Sub

    Public Sub New(eCaseType As E_CASETYPE, casevalue As SFMExp, options As String)
        m_CaseType = eCaseType
        m_CaseValue = casevalue
        m_Options = options
    End Sub

End Class
