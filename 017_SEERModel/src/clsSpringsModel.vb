' Applies the caller's dimension values to the variables of the active Solid Edge part document,
' switching the first unit-of-measure entry to code 17 and restoring it afterward; it returns 1
' when no running Solid Edge instance is found and 0 otherwise.
Option Strict Off
Option Explicit On
Public Class clsSpringsModel
	Public Structure dim_array
		Dim dim_name As String
		Dim dim_value As Double
	End Structure
	
	Public Function RSE_CreateModel(ByVal cprtName As String, ByVal cvalue_arr() As dim_array) As Short
		Dim unitsSet As Short
		
		Dim i As Short
		Dim k As Short
		Dim j As Short
		Dim oldUnitsUsed As Short
		Dim dataIO1 As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
		
		Dim objApp As SolidEdge.Framework.Interop.Application
		On Error Resume Next
		objApp = GetObject(, "SolidEdge.Application")
		' Error 429 from GetObject means there is no running instance to attach to; On Error GoTo
		' 0 afterward lets any later failure raise to the caller.
		If Err.Number = 429 Then
			objApp = Nothing
			RSE_CreateModel = 1
			Exit Function
		End If
		On Error GoTo 0
		
		Dim objDoc As SolidEdge.Part.Interop.PartDocument
		objDoc = objApp.ActiveDocument
		oldUnitsUsed = objDoc.UnitsOfMeasure.Item(1).Units
		objDoc.UnitsOfMeasure.Item(1).Units = 17
		Dim objVariables As SolidEdge.Framework.Interop.Variables
		
		objVariables = objDoc.Variables
		
		For i = 0 To UBound(cvalue_arr, 1)
			If cvalue_arr(i).dim_name <> "" Then
				objVariables.Edit(cvalue_arr(i).dim_name, dataIO1.Convert_LocalisedDecimalNumToDecimalNum(CStr(cvalue_arr(i).dim_value)))
			End If
		Next 
		
		objApp.Visible = True
		
		RSE_CreateModel = 0
		
		'----------------------------------------------------------------------
		
		objDoc.UnitsOfMeasure.Item(1).Units = oldUnitsUsed
		
		objApp = Nothing
		objDoc = Nothing
		objVariables = Nothing
		
	End Function
End Class
