' Rebuilds the form's shaft model from one saved text record whose fields are separated by "#ER#".
' The first field is a tag that must match "SEERSH" followed by StartUpStub.stdChoosen. The next
' three fields hold the section, support and load counts, and these decide how many fields follow.
' A single running index walks the fields in a fixed order: sections, supports, loads, material
' values, then selections. Each field passes through RegSetng's conversion before it is assigned.
' A tag mismatch or any exception sets loadStatus to 2.
Option Strict Off
Option Explicit On
Namespace Shaft
Partial Friend Class frmShaft
	Inherits System.Windows.Forms.Form
	
	Private Sub seperate_Data(ByVal originalData As Object)
		
		' Holds the string array returned by Split, late-bound through Object because Option
		' Strict is Off.
		Dim arraySize As Object
		Dim separator As String
		Dim sectionName As String
		Dim i As Short
		Dim index As Short
        Dim RegSetng As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        ' A record shorter than its counts require fails at the first missing field. Values
        ' already assigned stay set, and loadStatus is marked as not loaded.
        Try
			sectionName = "SEERSH"
			separator = "#ER#"
			arraySize = Split(originalData, separator)
			' Text with no separator gives a one-element array, so the method returns here without
			' touching loadStatus or the model.
			If UBound(arraySize) = 0 Then Exit Sub
			sectionName = sectionName & StartUpStub.stdChoosen
			' StrComp returns 0 only on an exact match, so any other tag leaves the model
			' unchanged.
			If StrComp(arraySize(0), sectionName) = 0 Then
				
				'read first the count and the SHAFT array
				mShaft.Count = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(1))
				mShaft.SupportCount = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(2))
				mShaft.LoadCount = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(3))
				
				' Fields 0 to 3 are the tag and the three counts, so section data starts at field
				' 4.
				index = 4
				' Sections are 1-based, and a count of 0 skips straight to the supports.
				For i = 1 To mShaft.Count
					mShaft(i).SectionType = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					mShaft(i).Diameter = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					mShaft(i).Length = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					' These four fields are common to every section, and index must point past
					' them before the type-specific fields are read.
					mShaft(i).FeatureSide = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					
					'pulls the data of the section type
                    Select Case mShaft(i).SectionType
                        ' A simple section has no extra fields, and neither does any type value
                        ' not listed below; both advance index by four in all.
                        Case ShaftsSections.SectionTypes.shaftSimple

                        Case ShaftsSections.SectionTypes.shaftRingGroove
                            ' A ring groove adds four fields, so the section takes eight. For
                            ' example, Count 2 with a ring groove then a simple section ends with
                            ' index at 4 + 8 + 4 = 16.
                            mShaft(i).LengthN = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).GrooveWidth = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).GrooveDiameter = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).ActiveLength = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                        Case ShaftsSections.SectionTypes.shaftKeyway
                            ' A keyway adds four fields, read in this order.
                            mShaft(i).KeywayWidth = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).KeywayDepth = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).KeywayLength = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).DistanceFromEdge = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                        Case ShaftsSections.SectionTypes.shaftLocknutGroove
                            ' A locknut groove adds six fields, the most of any type.
                            mShaft(i).GrooveWidth = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).GrooveDepth = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).ActiveGrooveLength = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).Radius = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).ActiveLength = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                            mShaft(i).ThreadLength = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                        Case ShaftsSections.SectionTypes.shaftcone
                            ' A cone adds only its second diameter, for five fields in all.
                            mShaft(i).SecondConeDiameter = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                            index = index + 1
                    End Select
					
				Next i
				
				'supports
				For i = 1 To mShaft.SupportCount
					' Each support takes three fields. Continuing the example with SupportCount 2,
					' the supports occupy fields 16 to 21.
					mShaft.Supports(i).ElementNumber = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					mShaft.Supports(i).SupportDistance = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
					mShaft.Supports(i).AxiallyRigid = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
					index = index + 1
				Next i
				
				'loads
				For i = 1 To mShaft.LoadCount
                    ' Each load takes eight fields. With LoadCount 1 it occupies fields 22 to 29,
                    ' so the material values start at 30.
                    mShaft.Loads(i).ElementNumber = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).loadDistance = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).RadialForce_XYPlane = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).RadialForce_XZPlane = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).BendingMoment_XYPlane = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).BendingMoment_XZPlane = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).AxialForce = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                    mShaft.Loads(i).Torque = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
                    index = index + 1
                Next i
				
				'load more global var
				MaterialIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				' ModOfElas, ModOfRigidity and Rho follow MaterialIndex in that order, so fields
				' 30 to 33 in the example.
				ModOfElas = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				ModOfRigidity = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				Rho = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				
				'selections
				mShaft.SelectedLoadIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				' The five selection fields come last, so fields 34 to 38 in the example. The full
				' record then needs 39 fields.
				index = index + 1
				mShaft.LoadElementIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				mShaft.SelectedSupportIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				mShaft.SupportElementIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				' Nothing after this field is read, so trailing fields in the record are ignored.
				Section_SelectedIndex = RegSetng.Convert_DecimalNumToLocalisedDecimalNum(arraySize(index))
				index = index + 1
				
			Else
				' A mismatched tag marks the load as failed without changing any values.
				loadStatus = 2
			End If
			
		Catch excep As Exception
			' Any conversion or indexing failure lands here.
			loadStatus = 2
		End Try
	End Sub
End Class
End Namespace
