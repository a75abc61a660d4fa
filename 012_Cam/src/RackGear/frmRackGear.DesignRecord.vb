' Saves and restores a rack-and-pinion design as one delimited string kept in a Solid Edge custom
' property. Concat_Data joins a tag built from "SEERRG" and StdChoosen with 49 values, putting
' "#ER#" between each. Seperate_Data splits such a string, checks the tag and writes each piece
' back into the same field by its position. Get_SEProperties reads the "SEER_Parameters" property
' of the one selected part occurrence and passes it to Seperate_Data. Any failure sets loadStatus
' to 2, and the field order in both routines must match index by index.
Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

#Region " Other Codes "

    ''' <summary>
    ''' Works against an already running Solid Edge session rather than starting one. The selection
    ''' must hold exactly one item of type igPart. Every failure path, caught exceptions included,
    ''' sets loadStatus to 2 instead of raising.
    ''' </summary>
    Private Sub Get_SEProperties()
        'This routine imports the variables stored within the SolidEdge file
        'It then calls the Seperate_Data Sub-routine which distributes the 
        'information correctly between the variables

        Dim StoredVariables As Object
        Dim objParameters As Object


        StoredVariables = New Object
        objParameters = New Object

        Dim oSelectSet As SolidEdge.Framework.Interop.SelectSet
        Try
            Dim oApplication As SolidEdge.Framework.Interop.Application
            ' GetObject with the path left out attaches to a running instance. If none is running
            ' it throws, and the Catch below records loadStatus 2.
            oApplication = GetObject(, "SolidEdge.Application")
            Dim oActiveDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
            oActiveDocument = oApplication.ActiveDocument
            'Get SelectedSet
            oSelectSet = oApplication.ActiveDocument.SelectSet
            ' VB's Or evaluates both operands. With nothing selected, Item(1) is still evaluated
            ' and throws, which reaches the Catch and gives the same loadStatus 2 as a wrong
            ' selection.
            If oSelectSet.Count <> 1 _
                Or oSelectSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
                loadStatus = 2
                Exit Sub
            End If


            ' Reads from the custom property set of the document the selected occurrence refers
            ' to. If that document has no "SEER_Parameters" property, the lookup throws and is
            ' handled by the Catch.
            StoredVariables = oSelectSet.Item(1).OccurrenceDocument.Properties()("Custom")("SEER_Parameters").Value

            ' Seperate_Data reports its own failures through loadStatus, so nothing here checks a
            ' result.
            Seperate_Data(CStr(StoredVariables))


            oSelectSet = Nothing
            StoredVariables = Nothing

            ' Leaving the Try here still runs the Finally block, which clears the references
            ' again.
            Exit Sub

        Catch ex As Exception
            loadStatus = 2
        Finally
            oSelectSet = Nothing
            StoredVariables = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the string that Seperate_Data reads back. Piece 0 is the tag and pieces 1 to 49 are
    ''' the values, in the order Seperate_Data assigns them. For example, a StdChoosen of 1 and a
    ''' gear ratio of 2.5 would start "SEERRG1#ER#2.5#ER#". Adding, removing or reordering a field
    ''' here needs the same change in Seperate_Data, or every later index shifts.
    ''' </summary>
    Private Function Concat_Data() As String
        'This routine concatenates together all the data into 1 string
        'It appends specific tags to the string to aid in the 
        'seperation of the data in the string at a later date

        Dim TagID As String
        Dim Seperator As String
        Dim RegionalSettings As SEERCommon.SEERReginalSetttingsClass
        ' Putting StdChoosen in the tag means a string saved under a different StdChoosen fails
        ' the tag check on load.
        TagID = "SEERRG" & StdChoosen
        Seperator = "#ER#"
        ' Each numeric value goes through Convert_LocalisedDecimalNumToDecimalNum, and
        ' Seperate_Data applies Convert_DecimalNumToLocalisedDecimalNum to the same positions. The
        ' two conversions have to stay paired per field.
        RegionalSettings = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

        ' AnotherEditFileName and the Edit feature names are appended as plain text without
        ' conversion. Any of them that contained "#ER#" would split into extra pieces on load.
        Return TagID & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.DesiredGearRatioInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.PressureAngleInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.ModuleInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.DesiredCenterDistanceInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.ApplicationFactorInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.GearAccuracyInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.EfficiencyInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.NoOfTeethRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.NoOfTeethPinionInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.RootFilletRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.RootFilletPinionInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.MountingHoleDiaRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.MountingHoleDiaPinionInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.FaceWidthRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.FaceWidthPinionInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.UnitCorrectionRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.UnitCorrectionPinionInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.AngularTravelRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.LinearRackTravelRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.CycleTimeRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.LinearSpeedRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.TangentialForceRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.SpeedRackInp)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat1ID)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.ContactStress1)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.BendingStress1)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat2ID)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.ContactStress2)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.BendingStress2)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.TypeOfRack)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.RackSpanCalculation)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.OutputGeometricalParameters)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.FaceWidth)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.UnitCorrection)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(RackGear.Guide.AssemblyRelation)) & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentGearNumber)) & Seperator _
            & AnotherEditFileName & Seperator _
            & RegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(AnotherEditGearNumber)) & Seperator _
            & EditToothFeatureNamePinion & Seperator _
            & EditToothPatternNamePinion & Seperator _
            & EditToothFeatureNameRack & Seperator _
            & EditToothPatternNameRack & Seperator _
            & EditToothCutNameRack & Seperator _
            & EditSectorCutOffRack & Seperator _
            & EditBossForRack & Seperator _
            & EditSimplyProtFeatureNamePinion & Seperator _
            & EditSimplyCutFeatureNamePinion & Seperator _
            & EditSimplyProtFeatureNameRack & Seperator _
            & EditSimplyCutFeatureNameRack

    End Function

    ''' <summary>
    ''' The caller must pass a string produced by Concat_Data. Fields are assigned one at a time, so
    ''' if the split gives fewer than 50 pieces, the first missing index raises an error. Execution
    ''' then jumps to SeperateError, leaving the earlier fields already overwritten.
    ''' </summary>
    Private Sub Seperate_Data(ByRef OriginalData As String)
        'This routine distributes the variables stored within the 
        'SolidEdge File correctly to the variables held within vb

        Dim ExtractedData As String()
        Dim TagID As String
        Dim Seperator As String
        Dim RegionalSettings As SEERCommon.SEERReginalSetttingsClass

        ' Index errors and conversion errors both end at SeperateError, which sets loadStatus 2.
        On Error GoTo SeperateError

        TagID = "SEERRG"
        Seperator = "#ER#"
        ' Split cuts at every "#ER#", so piece n here is the nth value appended after the tag in
        ' Concat_Data.
        ExtractedData = Split(OriginalData, Seperator)
        ' An upper bound of 0 means no separator was found. The routine then returns without
        ' changing any field or setting loadStatus.
        If UBound(ExtractedData) = 0 Then Exit Sub

        RegionalSettings = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

        ' Only the tag for the current StdChoosen is accepted. For example, "SEERRG1" is accepted
        ' only while StdChoosen is 1.
        TagID = TagID & StdChoosen
        ' StrComp uses binary comparison by default, so the tag must match exactly, including
        ' case.
        If StrComp(ExtractedData(0), TagID) = 0 Then
            RackGear.DesiredGearRatioInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(1))
            RackGear.PressureAngleInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(2))
            RackGear.ModuleInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(3))
            RackGear.DesiredCenterDistanceInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(4))
            RackGear.ApplicationFactorInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(5))
            RackGear.GearAccuracyInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(6))
            RackGear.EfficiencyInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(7))
            RackGear.NoOfTeethRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(8))
            RackGear.NoOfTeethPinionInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(9))
            RackGear.RootFilletRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(10))
            RackGear.RootFilletPinionInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(11))
            RackGear.MountingHoleDiaRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(12))
            RackGear.MountingHoleDiaPinionInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(13))
            RackGear.FaceWidthRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(14))
            RackGear.FaceWidthPinionInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(15))
            RackGear.UnitCorrectionRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(16))
            RackGear.UnitCorrectionPinionInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(17))
            RackGear.AngularTravelRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(18))
            RackGear.LinearRackTravelRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(19))
            RackGear.CycleTimeRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(20))
            RackGear.LinearSpeedRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(21))
            RackGear.TangentialForceRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(22))
            RackGear.SpeedRackInp = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(23))
            ' The material ids sit between the speed and the stresses, at positions 24 and 27, the
            ' same places Concat_Data gives them.
            mat1ID = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(24))
            RackGear.ContactStress1 = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(25))
            RackGear.BendingStress1 = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(26))
            mat2ID = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(27))
            RackGear.ContactStress2 = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(28))
            RackGear.BendingStress2 = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(29))
            RackGear.Guide.TypeOfRack = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(30))
            RackGear.Guide.RackSpanCalculation = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(31))
            RackGear.Guide.OutputGeometricalParameters = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(32))
            RackGear.Guide.FaceWidth = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(33))
            RackGear.Guide.UnitCorrection = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(34))
            RackGear.Guide.AssemblyRelation = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(35))
            ' Index 36 is numeric and converted. Index 37 is the file name and is taken verbatim,
            ' matching how Concat_Data wrote it.
            CurrentGearNumber = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(36))
            AnotherEditFileName = ExtractedData(37)
            AnotherEditGearNumber = RegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(ExtractedData(38))
            ' Indices 39 to 49 are feature names, copied as raw text in the same order they were
            ' appended.
            EditToothFeatureNamePinion = ExtractedData(39)
            EditToothPatternNamePinion = ExtractedData(40)
            EditToothFeatureNameRack = ExtractedData(41)
            EditToothPatternNameRack = ExtractedData(42)
            EditToothCutNameRack = ExtractedData(43)
            EditSectorCutOffRack = ExtractedData(44)
            EditBossForRack = ExtractedData(45)
            EditSimplyProtFeatureNamePinion = ExtractedData(46)
            EditSimplyCutFeatureNamePinion = ExtractedData(47)
            EditSimplyProtFeatureNameRack = ExtractedData(48)
            EditSimplyCutFeatureNameRack = ExtractedData(49)

        Else
            ' A tag mismatch means the property was saved for another StdChoosen or in another
            ' format. No field is changed, and the load is marked as failed.
            loadStatus = 2
        End If

        RegionalSettings = Nothing
        ' Exits before the error label so that a successful load does not fall through and set
        ' loadStatus 2.
        Exit Sub

SeperateError:
        ' Execution reaches here only through On Error GoTo. Fields assigned before the error keep
        ' their new values.
        loadStatus = 2

    End Sub

#End Region

End Class
End Namespace
