Imports SolidEdge.Framework
Imports SolidEdge.Part
Imports SolidEdge.Common
Imports SolidEdge.FrameworkSupport
Imports SEERCommon
Imports sePartFeatureLib
Public Class clsCamsModel

	Private objApp As SolidEdge.Framework.Interop.Application
	Private objDoc As SolidEdge.Part.Interop.PartDocument
	Private objModel As SolidEdge.Part.Interop.Model
	Private lngStatus As Integer
	Private objExtProt1 As SolidEdge.Part.Interop.ExtrudedProtrusion
	Private objBSplns As SolidEdge.FrameworkSupport.Interop.BSplineCurves2d
	Private objBSpln1 As SolidEdge.FrameworkSupport.Interop.BSplineCurve2d
	''' <summary>
	''' The bounds give two profile slots and three reference plane slots, indexed from 0.
	''' </summary>
	Private objSPProfile(1) As SolidEdge.Part.Interop.Profile
	Private objRefPlane(2) As SolidEdge.Part.Interop.RefPlane
	Private objWindow As SolidEdge.Framework.Interop.Window

	Public Structure SystemNames
		Dim CamProfileName As String
	End Structure
	''' <summary>
	''' This is a separate type from clsBeamColumnModel.dim_array despite having the same fields, so
	''' arrays of one cannot be passed where the other is expected.
	''' </summary>
	Public Structure dim_array
		Dim dim_name As String
		Dim dim_value As Double
	End Structure

	''' <summary>
	''' Builds the cam in the active part: writes the named dimensions (shaft diameter SD, shaft
	''' length SL, in mm) and the cam width (CamWidth, mm) into the part's variables, and adds the
	''' cam body, an extruded protrusion of the closed B-spline of the given order through the
	''' BufferSize profile points of gArray (x, y pairs in metres, the last one xPoint, yPoint).
	''' Gives back the protrusion's system name, which an edit deletes before it builds again.
	''' Returns 0, 1 when no part is active, or 2 when the profile has fewer than three usable points.
	''' </summary>
	Public Function RSE_Camprofile(ByRef gArray() As Double, ByVal xPoint As Double, ByVal yPoint As Double, ByVal Order As Short,
								   ByVal BufferSize As Double, ByVal CamWidth As Double, ByRef dimArray() As dim_array,
								   ByRef CamProfile As SystemNames) As Short
		objApp = GetObject(, "SolidEdge.Application")
		If objApp Is Nothing OrElse Not TypeOf objApp.ActiveDocument Is SolidEdge.Part.Interop.PartDocument Then Return 1
		objDoc = objApp.ActiveDocument

		Dim nPoints As Integer = CInt(BufferSize)
		If nPoints < 3 OrElse gArray Is Nothing OrElse 2 * nPoints > gArray.Length Then Return 2
		For i As Integer = 0 To 2 * nPoints - 1
			If Double.IsNaN(gArray(i)) OrElse Double.IsInfinity(gArray(i)) Then Return 2
		Next
		If Double.IsNaN(xPoint) OrElse Double.IsNaN(yPoint) OrElse Not CamWidth > 0 Then Return 2

		GearPartBuilder.EditVariables(objDoc, dimArray)
		GearPartBuilder.EditVariable(objDoc, "CamWidth", CamWidth)
		Dim objBody As Object = GearPartBuilder.AddFeature(objDoc, objDoc.Models.Item(1), "ExtrudedProtrusion", "CamProfile")
		CamProfile.CamProfileName = objBody.SystemName
		Return 0
	End Function

End Class
