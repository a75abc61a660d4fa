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

End Class
