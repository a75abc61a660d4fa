' Holds the data for a configured bill of materials. FMBOMHeader names a BOM and its root
' material, and FMBOMAdd describes one add, update, delete or replace operation on a material
' line. Nearly every value is an SFMExp expression set freely through properties. Extra named
' expressions live in a per-object Hashtable, reached through the default Attribute property or
' the Add, Has and Create helpers. Failures inside those helpers are passed to
' VBNetUtility.ErrHandlerRaise.
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility

Public Class FMBOMAdd

    Inherits FMElement


    Private m_ConfiguredBOM As SFMExp
    Private m_MaterialCode As SFMExp
    Private m_MaterialNewCode As SFMExp
    Private m_MaterialParentCode As SFMExp
    Private m_BOMOperation As E_BOM_OPERATION
    Private m_Description As SFMExp
    Private m_Qty As SFMExp
    Private m_QtyUM As SFMExp
    Private m_Cost As SFMExp
    Private ReadOnly m_ValueConditions As ArrayList
    Private ReadOnly m_Attribs As Hashtable
    Private m_Options As String = ""


    ''' <summary>
    ''' The values are 0, 1, 2 and 4, not consecutive, so compare against the named members rather
    ''' than assume a range; each Description attribute repeats the member name.
    ''' </summary>
    Public Enum E_BOM_OPERATION
        <System.ComponentModel.Description("MATERIAL_ADD")>
        MATERIAL_ADD = 0
        <System.ComponentModel.Description("MATERIAL_UPDATE")>
        MATERIAL_UPDATE = 1
        <System.ComponentModel.Description("MATERIAL_DELETE")>
        MATERIAL_DELETE = 2
        <System.ComponentModel.Description("MATERIAL_REPLACE")>
        MATERIAL_REPLACE = 4
    End Enum
    ''' <summary>
    ''' Every expression starts with empty text: ConfiguredBOM as an lvalue expression and the
    ''' material, description, quantity and cost fields as generic ones. MaterialNewCode is not set
    ''' here and keeps its default until assigned.
    ''' </summary>
    Public Sub New(operation As E_BOM_OPERATION, options As String)
        m_BOMOperation = operation
        m_Options = options

        m_ConfiguredBOM = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.LVALUE_EXP)
        m_MaterialCode = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)
        m_MaterialParentCode = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)
        m_Description = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)
        m_Qty = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)
        m_QtyUM = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)
        m_Cost = New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP)

        m_ValueConditions = New ArrayList(3)
        m_Attribs = New Hashtable(10)
    End Sub

    Public Property ConfiguredBOM As SFMExp
        Get
            Return m_ConfiguredBOM
        End Get
        Set(value As SFMExp)
            m_ConfiguredBOM = value
        End Set
    End Property

    Public Property MaterialCode As SFMExp
        Get
            Return m_MaterialCode
        End Get
        Set(value As SFMExp)
            m_MaterialCode = value
        End Set
    End Property

    Public Property MaterialNewCode As SFMExp
        Get
            Return m_MaterialNewCode
        End Get
        Set(value As SFMExp)
            m_MaterialNewCode = value
        End Set
    End Property
    Public Property MaterialParentCode As SFMExp
        Get
            Return m_MaterialParentCode
        End Get
        Set(value As SFMExp)
            m_MaterialParentCode = value
        End Set
    End Property


    Public Property BOMOperation As E_BOM_OPERATION
        Get
            Return m_BOMOperation
        End Get
        Set(value As E_BOM_OPERATION)
            m_BOMOperation = value
        End Set
    End Property

    Public Property Description As SFMExp
        Get
            Return m_Description
        End Get
        Set(value As SFMExp)
            m_Description = value
        End Set
    End Property

    Public Property Qty As SFMExp
        Get
            Return m_Qty
        End Get
        Set(value As SFMExp)
            m_Qty = value
        End Set
    End Property

    Public Property QtyUM As SFMExp
        Get
            Return m_QtyUM
        End Get
        Set(value As SFMExp)
            m_QtyUM = value
        End Set
    End Property
    Public Property Cost As SFMExp
        Get
            Return m_Cost
        End Get
        Set(value As SFMExp)
            m_Cost = value
        End Set
    End Property

    Public Property Options As String
        Get
            Return m_Options
        End Get
        Set(value As String)
            m_Options = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the live internal list, so callers see later additions and removals; adding goes
    ''' through AddValueCondition.
    ''' </summary>
    Public ReadOnly Property ValueConditions As IEnumerable
        Get
            Return m_ValueConditions
        End Get
    End Property

    Public Function CountValueConditions() As Integer
        Return m_ValueConditions.Count
    End Function

    Public Sub AddValueCondition(valueCond As FMValueCondition)
        m_ValueConditions.Add(valueCond)
    End Sub

    Public Sub RemoveValueCondition(valueCond As FMValueCondition)
        ' ArrayList.Remove drops only the first equal entry and does nothing if the condition is
        ' absent.
        m_ValueConditions.Remove(valueCond)
    End Sub

    Public Sub RemoveAllValueConditions()
        m_ValueConditions.Clear()
    End Sub

    ''' <summary>
    ''' Reading a missing name returns a fresh empty SFMExp without storing it, so HasAttribute
    ''' stays False. Writing adds or overwrites directly, bypassing the reserved-name and duplicate
    ''' handling in AddAttribute.
    ''' </summary>
    Default Public Property Attribute(attributeName As String) As SFMExp
        Get
            If m_Attribs.ContainsKey(attributeName) Then
                Return DirectCast(m_Attribs(attributeName), SFMExp)
            End If

            Return New SFMExp()
        End Get
        Set(value As SFMExp)
            m_Attribs(attributeName) = value
        End Set
    End Property

    ''' <summary>
    ''' An existing value is kept; only a missing name receives defaultExp, and reserved names are
    ''' still refused by AddAttribute.
    ''' </summary>
    Public Sub CreateAttributeIfNotExist(attributeName As String, defaultExp As SFMExp)
        Try
            If Not HasAttribute(attributeName) Then
150:
                AddAttribute(attributeName, defaultExp)
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Sub

    Public Function AllAttributeNames() As String()
        Try
            ' Sized from the key count, so an empty table gives New String(-1) {}, a zero-length
            ' array. Names come out in Hashtable enumeration order, not insertion order.
            Dim keyNames As String() = New String(m_Attribs.Keys.Count - 1) {}
            Dim k As Integer = 0

            For Each keyName As String In m_Attribs.Keys
                keyNames(k) = keyName
                k += 1
            Next

100:
            Return keyNames

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try

        Return Nothing
    End Function

    Public Function HasAttribute(attributeName As String) As Boolean
        Try
100:
            ' Same test as ContainsKey; a Nothing name makes Hashtable throw, and that exception
            ' goes to the handler.
            Return m_Attribs.Contains(attributeName)

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Function

    Public Sub AddAttribute(attributeName As String, attributeValue As SFMExp)
        Try

            ' These seven names are refused as custom attributes; the exception is caught just
            ' below and handled like any other failure.
            Select Case attributeName
                Case "ParentCode", "ChildCode", "AddToParent", "Description", "Qty", "QtyUM", "Cost"
                    Throw New Exception("Attempted to add preserved custom attribute with name " & attributeName)

            End Select

            ' Hashtable.Add throws on a name that is already present, so re-adding also ends in
            ' the handler; use the indexer to replace a value.
            m_Attribs.Add(attributeName, attributeValue)

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Sub




End Class

''' <summary>
''' The header for one configured BOM: its name, group, root material expressions and custom
''' attributes.
''' </summary>
Public Class FMBOMHeader

    Inherits FMElement


    Private m_Name As String
    Private m_GroupName As String
    Private m_RootMatName As SFMExp
    Private m_RootMatDesc As SFMExp
    Private m_ConfiguredBOM As SFMExp
    Private ReadOnly m_Attribs As Hashtable


    Public Sub New(name As String, configuredBOM As SFMExp, rootMatName As SFMExp, rootMatDesc As SFMExp)
        m_Name = name
        ' A Nothing name is stored as "", so Name is never Nothing straight after construction.
        If m_Name Is Nothing Then
            m_Name = ""
        End If

        ' Each header starts in "GlobalGroup" until SetGroupName changes it.
        m_GroupName = "GlobalGroup"
        m_ConfiguredBOM = configuredBOM
        m_RootMatName = rootMatName
        m_RootMatDesc = rootMatDesc
        m_Attribs = New Hashtable(10)
    End Sub

    Public ReadOnly Property GroupName As String
        Get
            Return m_GroupName
        End Get
    End Property

    Public Sub SetGroupName(groupName As String)
        m_GroupName = groupName
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public Sub SetName(name As String)
        m_Name = name
    End Sub

    Public Property ConfiguredBOM As SFMExp
        Get
            Return m_ConfiguredBOM
        End Get
        Set(value As SFMExp)
            m_ConfiguredBOM = value
        End Set
    End Property

    Public Property RootMatName As SFMExp
        Get
            Return m_RootMatName
        End Get
        Set(value As SFMExp)
            m_RootMatName = value
        End Set
    End Property

    Public Property RootMatDesc As SFMExp
        Get
            Return m_RootMatDesc
        End Get
        Set(value As SFMExp)
            m_RootMatDesc = value
        End Set
    End Property

    ''' <summary>
    ''' Same rules as the FMBOMAdd indexer: a missing name reads as a new empty SFMExp, and writes
    ''' overwrite without checks.
    ''' </summary>
    Default Public Property Attribute(attributeName As String) As SFMExp
        Get
            If m_Attribs.ContainsKey(attributeName) Then
                Return DirectCast(m_Attribs(attributeName), SFMExp)
            End If

            Return New SFMExp()
        End Get
        Set(value As SFMExp)
            m_Attribs(attributeName) = value
        End Set
    End Property

    Public Sub CreateAttributeIfNotExist(attributeName As String, defaultExp As SFMExp)
        Try
            If Not HasAttribute(attributeName) Then
150:
                AddAttribute(attributeName, defaultExp)
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Sub

    Public Function AllAttributeNames() As String()
        Try
            Dim keyNames As String() = New String(m_Attribs.Keys.Count - 1) {}
            Dim k As Integer = 0

            For Each keyName As String In m_Attribs.Keys
                keyNames(k) = keyName
                k += 1
            Next

100:
            Return keyNames

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try

        Return Nothing
    End Function

    Public Function HasAttribute(attributeName As String) As Boolean
        Try
100:
            Return m_Attribs.Contains(attributeName)

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Function

    Public Sub AddAttribute(attributeName As String, attributeValue As SFMExp)
        Try
            ' Unlike FMBOMAdd, no names are reserved here; only a duplicate or Nothing name makes
            ' Hashtable.Add throw into the handler.
            m_Attribs.Add(attributeName, attributeValue)

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try
    End Sub
End Class
