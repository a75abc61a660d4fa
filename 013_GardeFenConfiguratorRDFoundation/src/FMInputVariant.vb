' Describes one input variant by name, type and optional display label. The constructor sets the
' name and type through the properties, and the label starts as Nothing until it is assigned.
' CheckEquals decides whether two variants describe the same input.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD

Public Class FMInputVariant
    Inherits FMElement

    Private m_Name As String
    Private m_Label As String

    Private m_Type As E_VariantType

    ''' <summary>
    ''' Two variants match when both name and type are equal; Label is ignored. The name test uses
    ''' String.Equals, which is ordinal and case-sensitive, so "Width" and "width" do not match.
    ''' </summary>
    Public Function CheckEquals(iv As FMInputVariant) As Boolean
        Return Name.Equals(iv.Name) And Type.Equals(iv.Type)
    End Function

    Public Sub New(sName As String, variantType As E_VariantType)
        Name = sName
        Type = variantType
    End Sub

    Public Property Type As E_VariantType
        Get
            Return m_Type
        End Get
        Set(value As E_VariantType)
            m_Type = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Public Property Label As String
        Get
            Return m_Label
        End Get
        Set(value As String)
            m_Label = value
        End Set
    End Property
End Class
