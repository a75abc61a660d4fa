' Drives a running Solid Edge part document to rebuild a shaft model: it switches the first
' unit-of-measure entry to code 17, sets suppression on revolved protrusions, extruded cutouts,
' revolved cutouts and patterns, writes the caller's dimension values into document variables,
' hides reference planes, fits the view and restores the saved units. Each suppression loop uses
' check_featname to test a feature name against the caller's list. The class fields hold the
' interop objects only while RSE_ShaftsModel runs and are cleared at its end.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms


Public Class clsShaftsModel
	Private objApp As SolidEdge.Framework.Interop.Application
	Private objDoc As SolidEdge.Part.Interop.PartDocument
	Private objModel As SolidEdge.Part.Interop.Model
	Private objVariables As SolidEdge.Framework.Interop.Variables
	Private objRevProts As SolidEdge.Part.Interop.RevolvedProtrusions
	Private objExtCuts As SolidEdge.Part.Interop.ExtrudedCutouts
	Private objRevCutouts As SolidEdge.Part.Interop.RevolvedCutouts
	Private objPattterns As SolidEdge.Part.Interop.Patterns
	Private objRefPlane(100) As SolidEdge.Part.Interop.RefPlane
	Private objWindow As SolidEdge.Framework.Interop.Window
	Private buffer As String
	Private errStrings(10) As String
	Private productTitle As String
	
	''' <summary>
	''' Name/value pair for one document variable; entries with an empty name are skipped when
	''' values are applied.
	''' </summary>
	Public Structure dim_array
		Dim dim_name As String
		Dim dim_value As Double
	End Structure
	
	Public Sub SetResourceStrings()
		productTitle = "Solid Edge Engineering Reference"
		errStrings(0) = "Assembly"
		errStrings(1) = "Part"
		errStrings(2) = "Solid Edge must be running"
		errStrings(3) = "Assembly is not saved, Please save the assembly"
		errStrings(4) = "Unknown Document Type, This application works only on a Part or Assembly Environment"
	End Sub
	
	Public Sub ReadResourceFile()
		SetResourceStrings()
	End Sub
	
	''' <summary>
	''' With On Error Resume Next in force, a failing call is skipped and the next line runs, so the
	''' function reaches its end and returns 0 even when a step fails.
	''' </summary>
	Public Function RSE_ShaftsModel(ByVal cprtName As String, ByRef cvalue_arr() As dim_array, ByRef feature_unsup() As String, ByVal saveAsFileName As String, ByVal flag As Short) As Short
		'----------------------------------------------------------'
		'Name       : RSE_ShaftsModel											'
		'Purpose    : Create Shafts part from given dimensions		 	'
		'Arguments  : clsShaftsModel.dim_array() variable,			  	'
		'we are sending dim_name and dim_value						'
		'							                                        '
		'Returns    : Returns 0 on completion                          '
		'-----------------------------------------------------------'

		On Error Resume Next

		Dim unitsSet As Short
		Dim i As Short
		Dim k As Short
		Dim j As Short
		Dim oldUnitsOfMeasure As Short

		Dim dataIO1 As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
		ReadResourceFile()


		objApp = GetObject(, "SolidEdge.Application")
		objDoc = objApp.ActiveDocument

		' Saved so the last step can put the document's units back after the edits made under code
		' 17.
		oldUnitsOfMeasure = objDoc.UnitsOfMeasure.Item(1).Units
		objDoc.UnitsOfMeasure.Item(1).Units = 17

		objModel = objDoc.Models.Item(1)

		objRevProts = objModel.RevolvedProtrusions
		j = objRevProts.Count

		' Revolved protrusions are only ever unsuppressed here and unlisted ones keep their state,
		' unlike the three loops below, which suppress every feature not in feature_unsup.
		For i = 1 To j
			' now unsuppress the feature if necessary
			Dim fname As String
			fname = objRevProts.Item(i).Name

			If check_featname(fname, feature_unsup) = 1 Then
				objRevProts.Item(i).Suppress = 0
			End If
		Next

		objExtCuts = objModel.ExtrudedCutouts
		j = objExtCuts.Count

		For i = 1 To j
			' now unsuppress the feature if necessary
			Dim fname As String
			fname = objExtCuts.Item(i).Name

			If check_featname(fname, feature_unsup) = 1 Then
				objExtCuts.Item(i).Suppress = 0
			Else
				objExtCuts.Item(i).Suppress = True
			End If
		Next

		objRevCutouts = objModel.RevolvedCutouts
		j = objRevCutouts.Count

		For i = 1 To j
			' now unsuppress the feature if necessary
			Dim fname As String
			fname = objRevCutouts.Item(i).Name

			If check_featname(fname, feature_unsup) = 1 Then
				objRevCutouts.Item(i).Suppress = 0
			Else
				objRevCutouts.Item(i).Suppress = 1
			End If
		Next

		objPattterns = objModel.Patterns
		j = objPattterns.Count

		For i = 1 To j
			' now unsuppress the feature if necessary
			Dim fname As String
			fname = objPattterns.Item(i).Name

			If check_featname(fname, feature_unsup) = 1 Then
				objPattterns.Item(i).Suppress = 0
			Else
				objPattterns.Item(i).Suppress = 1
			End If
		Next

		objVariables = objDoc.Variables

		For i = 0 To UBound(cvalue_arr, 1)
			If cvalue_arr(i).dim_name <> "" Then
				' CStr formats the Double with the current culture, so the text goes through the
				' SEERCommon regional-settings helper before Edit receives it.
				objVariables.Edit(cvalue_arr(i).dim_name, dataIO1.Convert_LocalisedDecimalNumToDecimalNum(CStr(cvalue_arr(i).dim_value)))
			End If
		Next i


		Cursor.Current = Cursors.Default

		' Turn off the visibility of all the reference planes
		Dim RefPlnCnt As Short
		RefPlnCnt = 0
		i = 0

		RefPlnCnt = objDoc.RefPlanes.Count

		' objRefPlane holds indexes 0 to 100 and is filled from 1, matching the 1-based RefPlanes
		' collection.
		For i = 1 To RefPlnCnt
			objRefPlane(i) = objDoc.RefPlanes.Item(i)
			objRefPlane(i).Visible = 0
		Next i

		objWindow = objDoc.Windows.Item(1)
		objWindow.View.Fit()

		' Set the units back to the original
		objDoc.UnitsOfMeasure.Item(1).Units = oldUnitsOfMeasure

		objApp = Nothing
		objDoc = Nothing
		objModel = Nothing
		objVariables = Nothing
		objRevProts = Nothing
		objExtCuts = Nothing
		objRevCutouts = Nothing
		objPattterns = Nothing

		RSE_ShaftsModel = 0
	End Function

	''' <summary>
	''' Returns 1 when name equals an entry of feat_list, else 0; for example, with list
	''' {"Cut1","Rev2"} and name "Rev2", j=0 sets 0, then j=1 sets 1 and exits. An empty list
	''' (UBound -1) skips the loop and leaves the default 0.
	''' </summary>
	Private Function check_featname(ByRef name As String, ByRef feat_list() As String) As Short

		Dim j As Short

		For j = 0 To UBound(feat_list, 1)
			If feat_list(j) = name Then
				check_featname = 1
				Exit For
			Else
				check_featname = 0
			End If

		Next
	End Function
End Class
