' Attaches to a running Solid Edge session, writes the caller's named values into the active
' part's variables, then hides the first three reference planes and fits the first window's view.
' The first unit-of-measure setting is swapped out while the variables are edited and put back
' afterwards. If an edit fails, the helper restores it before the error propagates. Returns 1 when
' no running instance is found, otherwise 0.
Imports SolidEdge.Framework
Imports SolidEdge.Part
Imports SolidEdge.Common
Imports SolidEdge.FrameworkSupport
Imports SEERCommon
Imports sePartFeatureLib
Public Class clsBeamColumnModel


	Public Structure dim_array
		Dim dim_name As String
		Dim dim_value As Double
	End Structure

	Public Function RSE_CreateModel(ByVal cprtName As String,
										ByVal cvalue_arr() As dim_array) As Short


		Dim objSEERReg As New SEERReginalSetttingsClass("DTSEERV19")


		Dim objApp As SolidEdge.Framework.Interop.Application

		Dim objDoc As SolidEdge.Part.Interop.PartDocument
		Dim vars As SolidEdge.Framework.Interop.Variables
		Dim objRefPlanes(2) As SolidEdge.Part.Interop.RefPlane
		On Error Resume Next
		objApp = GetObject(, "SolidEdge.Application")
		' Error 429 is raised by GetObject when no Solid Edge instance is running.
		If Err.Number = 429 Then
			objApp = Nothing
			RSE_CreateModel = 1
			Exit Function
		End If
		On Error GoTo 0

		objDoc = objApp.ActiveDocument

		' Saved so that both the normal path and the failure path in EditVariableRestoringUnits
		' can restore it.
		Dim cunits_change As Short = objDoc.UnitsOfMeasure.Item(1).Units
		objDoc.UnitsOfMeasure.Item(1).Units = 17

		vars = objDoc.Variables
		Dim lngCounter As Short
		For lngCounter = 0 To UBound(cvalue_arr)
			' Entries without a name are skipped, and each value passes through CStr before the
			' localised-decimal conversion.
			If cvalue_arr(lngCounter).dim_name <> "" Then _
				EditVariableRestoringUnits(vars, objDoc, cunits_change, cvalue_arr(lngCounter).dim_name, objSEERReg.Convert_LocalisedDecimalNumToDecimalNum(CStr(cvalue_arr(lngCounter).dim_value)))

		Next

		objApp.Visible = True

		objRefPlanes(0) = objDoc.RefPlanes.Item(1)
		objRefPlanes(1) = objDoc.RefPlanes.Item(2)
		objRefPlanes(2) = objDoc.RefPlanes.Item(3)


		objRefPlanes(0).Visible = False
		objRefPlanes(1).Visible = False
		objRefPlanes(2).Visible = False


		CType(objDoc.Windows.Item(1), SolidEdge.Framework.Interop.Window).View.Fit()
		objDoc.UnitsOfMeasure.Item(1).Units = cunits_change


		objApp = Nothing
		objDoc = Nothing
		vars = Nothing
		objRefPlanes(2) = Nothing

		Return 0
	End Function

	Private Sub EditVariableRestoringUnits(ByVal vars As SolidEdge.Framework.Interop.Variables,
										ByVal objDoc As SolidEdge.Part.Interop.PartDocument,
										ByVal cunits As Short, ByVal cname As String, ByVal cformula As String)
		Try
			' Throw rethrows the original exception once the unit setting has been restored.
			vars.Edit(cname, cformula)
		Catch
			objDoc.UnitsOfMeasure.Item(1).Units = cunits
			Throw
		End Try
	End Sub
End Class
