' Saves and restores a synchronous belt design as one delimited string in the "SEER_Parameters"
' custom property of a Solid Edge document. Let_SEProperties builds the string with Concat_Data
' and adds it to the active document's properties. Get_SEProperties reads it back from the single
' selected part occurrence and passes it to Seperate_Data, which fills the shared SyncBelt values
' and the Edit* name fields. Both routines rely on one fixed field order, so any field added,
' removed or moved in one must be mirrored in the other. Load failures set loadStatus to 2 instead
' of raising.
Imports SolidEdge.Framework.Interop
Namespace SyncBelt
Partial Friend Class frmSyncBelt
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Attaches to the running Solid Edge instance and loads the stored design. The selection must
	''' hold exactly one item of type igPart, otherwise loadStatus becomes 2. Any exception, such as
	''' no running instance or a part without the property, is caught and also gives loadStatus 2.
	''' </summary>
	Public Sub Get_SEProperties()
		Dim SEValue As Object = New Object
		Dim varName As Object = New Object
		Dim SEApp As SolidEdge.Framework.Interop.Application
		Dim SEDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim SESelectSet As SolidEdge.Framework.Interop.SelectSet
		Try
			SEApp = GetObject(, "SolidEdge.Application")
			SEDocument = SEApp.ActiveDocument ' No Document -- No Select Set.
			SESelectSet = SEApp.ActiveDocument.SelectSet
			If SESelectSet.Count <> 1 Or SESelectSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
				loadStatus = 2
				Exit Sub
			End If
			
			' The property is read from the document behind the selected occurrence, not from the
			' active document that Let_SEProperties writes to.
			SEValue = SESelectSet.Item(1).OccurrenceDocument.Properties()("Custom")("SEER_Parameters").Value
			Seperate_Data(CStr(SEValue))
			
			SESelectSet = Nothing

			SEValue = Nothing
			Exit Sub
		Catch ex As Exception
			loadStatus = 2
		Finally
			' Releases the COM references on every exit path, including the early Exit Sub calls.
			SESelectSet = Nothing
			SEValue = Nothing
		End Try
	End Sub
	
	''' <summary>
	''' Writes the design into the active document's property collection at index 4. There is no Try
	''' here, so a missing Solid Edge instance or a failed Add reaches the caller as an exception.
	''' </summary>
	Public Sub Let_SEProperties()
		Dim SEApp As SolidEdge.Framework.Interop.Application
		SEApp = GetObject(, "SolidEdge.Application")
		System.Windows.Forms.Application.DoEvents()
		SEApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data())
    End Sub
	
	''' <summary>
	''' Builds the record. Field 0 is "SEERSB" followed by StdChoosen, for example "SEERSB2" when
	''' StdChoosen is 2. Fields 1 to 25 are numeric values passed through the settings object's
	''' conversion. Fields 26 to 37 are the twelve edit names, field 38 is AnotherEditFileName1, and
	''' field 39 is AnotherEditFileName2 only for three pulleys. AssemblyRelation comes last, so a
	''' two-pulley record has 40 fields and a three-pulley record has 41.
	''' </summary>
	Private Function Concat_Data() As String
		Dim strResult As String
		Dim strSeperator As String
		Dim TempString As String
        Dim objSEERRS As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        TempString = "SEERSB" & CStr(modIOVariables.StdChoosen)
        strSeperator = "#ER#"  'Seperator is made up of 4 chars so as to avoide conflicts with data.
        strResult = TempString
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Section))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.NumberOfPullys))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.AdjustCenterDistance))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Power))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Torque))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Speed))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Efficiency))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.BeltPitchLength))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.ServiceFactor))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.BeltDesignation))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(0).NumberOfTeeth))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(1).NumberOfTeeth))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(2).NumberOfTeeth))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(0).MountingHoleDia))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(1).MountingHoleDia))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Pulley(2).MountingHoleDia))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.CenterDistance_1_2))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.CenterDistance_1_3))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.CenterDistance_2_3))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.TransmissionRatio_1_2))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.TransmissionRatio_1_3))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Guide.DesignCriteria))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Guide.DesignMethod))
		strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(SyncBelt.Guide.LoadCalculation))
        strResult = strResult & strSeperator & objSEERRS.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentPulleyNumber))
		' Names are appended without conversion. A name that contains "#ER#" would split into
		' extra fields and shift every later index when the record is read back.
		strResult = strResult & strSeperator & EditGroovePatternName1
		strResult = strResult & strSeperator & EditGrooveFeatureName1
		strResult = strResult & strSeperator & EditSimplyExtProtName1
		strResult = strResult & strSeperator & EditSimplyCutoutName1
		strResult = strResult & strSeperator & EditGroovePatternName2
		strResult = strResult & strSeperator & EditGrooveFeatureName2
		strResult = strResult & strSeperator & EditSimplyExtProtName2
		strResult = strResult & strSeperator & EditSimplyCutoutName2
		strResult = strResult & strSeperator & EditGroovePatternName3
		strResult = strResult & strSeperator & EditGrooveFeatureName3
		strResult = strResult & strSeperator & EditSimplyExtProtName3
		strResult = strResult & strSeperator & EditSimplyCutoutName3
		strResult = strResult & strSeperator & AnotherEditFileName1
		' This optional field is what moves AssemblyRelation from index 39 to index 40 in
		' Seperate_Data.
		If SyncBelt.NumberOfPullys = 3 Then
			strResult = strResult & strSeperator & AnotherEditFileName2
		End If
		strResult = strResult & strSeperator & CStr(SyncBelt.Guide.AssemblyRelation)
		
		Concat_Data = strResult
	End Function
	
	''' <summary>
	''' Parses a record made by Concat_Data. Each numeric field goes through the reverse conversion
	''' and is assigned straight into the shared SyncBelt state.
	''' </summary>
	Private Sub Seperate_Data(ByRef originalData As String)
        Dim objSEERRS As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        Try
		Dim topStandard As String
		Dim strSeperator As String
		Dim tempArray() As String
		'Catch the following error
		'   Err.Number = 9   'Subscript out of range.
        topStandard = "SEERSB"
        strSeperator = "#ER#"  'Seperator is made up of 4 chars so as to avoide conflicts with data.
		
		' A value with no separator gives a one-element array and leaves without changing
		' loadStatus or any field.
		tempArray = Split(originalData, strSeperator)
		
		If UBound(tempArray) = 0 Then
			Exit Sub
		End If
		
        topStandard = topStandard & CStr(StdChoosen)
		
		'Make sure that the data is actually for this standard
		If StrComp(tempArray(0), topStandard) = 0 Then
			' Fields are assigned one by one. If the record is shorter than expected, the
			' out-of-range index jumps to the outer Catch and sets loadStatus 2, but the fields
			' already assigned keep their new values.
			SyncBelt.Section = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(1))
			SyncBelt.NumberOfPullys = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(2))
			SyncBelt.AdjustCenterDistance = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(3))
			SyncBelt.Power = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(4))
			SyncBelt.Torque = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(5))
			SyncBelt.Speed = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(6))
			SyncBelt.Efficiency = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(7))
            SyncBelt.BeltPitchLength = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(8))
            SyncBelt.ServiceFactor = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(9))
            SyncBelt.BeltDesignation = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(10))
			SyncBelt.Pulley(0).NumberOfTeeth = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(11))
			SyncBelt.Pulley(1).NumberOfTeeth = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(12))
			SyncBelt.Pulley(2).NumberOfTeeth = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(13))
			SyncBelt.Pulley(0).MountingHoleDia = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(14))
			SyncBelt.Pulley(1).MountingHoleDia = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(15))
			SyncBelt.Pulley(2).MountingHoleDia = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(16))
			SyncBelt.CenterDistance_1_2 = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(17))
			SyncBelt.CenterDistance_1_3 = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(18))
			SyncBelt.CenterDistance_2_3 = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(19))
			SyncBelt.TransmissionRatio_1_2 = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(20))
			SyncBelt.TransmissionRatio_1_3 = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(21))
			SyncBelt.Guide.DesignCriteria = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(22))
			SyncBelt.Guide.DesignMethod = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(23))
			SyncBelt.Guide.LoadCalculation = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(24))
			
            CurrentPulleyNumber = objSEERRS.Convert_DecimalNumToLocalisedDecimalNum(tempArray(25))
			' The edit pulley number starts equal to the restored current pulley number.
			EditPulleyNumber = CurrentPulleyNumber
			EditGroovePatternName1 = tempArray(26)
			EditGrooveFeatureName1 = tempArray(27)
			EditSimplyExtProtName1 = tempArray(28)
			EditSimplyCutoutName1 = tempArray(29)
			EditGroovePatternName2 = tempArray(30)
			EditGrooveFeatureName2 = tempArray(31)
			EditSimplyExtProtName2 = tempArray(32)
			EditSimplyCutoutName2 = tempArray(33)
			EditGroovePatternName3 = tempArray(34)
			EditGrooveFeatureName3 = tempArray(35)
			EditSimplyExtProtName3 = tempArray(36)
			EditSimplyCutoutName3 = tempArray(37)
            AnotherEditFileName1 = tempArray(38)
            ' This test uses NumberOfPullys as just restored from field 2, so that assignment must
            ' stay above this point.
            If SyncBelt.NumberOfPullys = 3 Then AnotherEditFileName2 = tempArray(39)
			
			' The inner Try lets a record that ends before AssemblyRelation, or holds a
			' non-integer there, still load, with the relation set to No. For a pulley count other
			' than 2 or 3, AssemblyRelation keeps its previous value.
			Try 
				If SyncBelt.NumberOfPullys = 2 Then
					SyncBelt.Guide.AssemblyRelation = CInt(tempArray(39))
				ElseIf SyncBelt.NumberOfPullys = 3 Then 
					SyncBelt.Guide.AssemblyRelation = CInt(tempArray(40))
				End If
				
			Catch ex As Exception
				SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.No
				
			End Try
			
			' The success path leaves loadStatus untouched, so any earlier value set by the caller
			' remains.
			Exit Sub
		End If
		
		'Wrong format / Improper data
		loadStatus = 2
		Catch ex As Exception
		'Wrong format / Improper data
		loadStatus = 2
		End Try
	End Sub
End Class
End Namespace
