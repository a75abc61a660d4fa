Imports GardeFen.VisualBasic.Utility

''' <summary>
''' A material whose code, description and cost are fixed at construction. Its attributes are
''' constant strings that can be added but never changed or removed.
''' </summary>
Public Class FMMaterial
	Inherits FMElement

	' The Material code (it is private m_Code because we have a property with the same name and we do not want conflicts with GetCode)
	Private ReadOnly m_Code As String
	
	' The Material description
	Private ReadOnly m_Description As String
	
	' The Material cost
	Private ReadOnly m_Cost As Double
	
	' Contains displayed properties (NOTE the structure is important to avoid recursion during persistency)
	Private ReadOnly m_Attribs As Hashtable

	' Renvoie le code matière
	' --
	Public ReadOnly Property Code As String
		Get
			Return m_Code
		End Get
	End Property

	' Renvoie la description matière
	' -----------------------------------
	Public ReadOnly Property Description As String
		Get
			Return m_Description
		End Get
	End Property
	
	' Renvoie le coût matière
	' -----------------------------------
	Public ReadOnly Property Cost As Double
		Get
			Return m_Cost
		End Get
	End Property
		
	' Retourne l'attribut (valeur constante) avec le nom donné
	' --------------------------------------------------------
	Default Public ReadOnly Property Attribute(ByVal attributeName As String) As String
		Get
			' An unknown name gives Nothing. The lookup ignores case.
			Return DirectCast(m_Attribs(attributeName), String)
		End Get
	End Property

	' Retourne tous les noms des attributs connus par l'objet
	' --------------------------------------------------------
	Public Function AllAttributeNames() As String()
		Try
			' An empty table gives a zero-length array. The order follows Hashtable enumeration,
			' not insertion order.
			Dim attribs As String() = New String(m_Attribs.Keys.Count - 1) {}
			Dim i As Integer = 0
			For Each s As String In m_Attribs.Keys
				attribs(i) = s
				i += 1
			Next
100:		Return attribs
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		Return Nothing
	End Function

	' Retourne TRUE si l'objet connait l'attribut donné
	' -------------------------------------------------
	Public Function HasAttribute(ByVal attributeName As String) As Boolean
		Try
100:		Return m_Attribs.Contains(attributeName)
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
	End Function

	' Ajoute un attribut (valeur constante) à une matiere
	' ----------------------------------------------------
	Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
		Try
			' Names ignore case, so adding "Color" after "color" throws ArgumentException, which
			' is passed to ErrHandlerRaise.
			m_Attribs.Add(attributeName, attributeValue)
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
	End Sub
	
	' Creates an instance of the class with the given code, description and cost
	' ------------------------------------------------------------------------------
	Public Sub New(ByVal code As String, ByVal description As String, ByVal cost As Double)
		m_Code = code
		m_Description = description
		m_Cost = cost
		m_Attribs = New Hashtable(StringComparer.OrdinalIgnoreCase)
	End Sub
End Class
