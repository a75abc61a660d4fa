' Turns the bevel gear design held by the form into one text record and reads such a record back
' into the same state. concat_Data writes a header made from "SEERBG" and stdChoosen, then 48
' values joined by "#ER#": numbers are converted from the local decimal format to a neutral one,
' and feature and file names are written as they are. seperate_Data splits on the same delimiter
' and accepts the record only if the header matches the current stdChoosen. It then assigns each
' field back by position, so the field order in both methods must stay the same. Failures are
' reported by setting loadStatus to 2, not by throwing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SEERCommon
Imports PriteRa
Namespace BevelGear
Partial Friend Class frmBevelGear
	Inherits System.Windows.Forms.Form
	
	
    ''' <summary>
    ''' Returns 49 fields, indices 0 to 48, where field 0 is the header; seperate_Data reads each
    ''' value back by that index.
    ''' </summary>
    Private Function concat_Data() As String
        Dim Header As String
        Dim strReturn As String

        ' With stdChoosen equal to 2, for example, the header is "SEERBG2". A record saved under
        ' another stdChoosen value is later rejected by seperate_Data.
        Header = "SEERBG" & stdChoosen

        ' The same delimiter text is declared again in seperate_Data, and the two must stay equal.
        ' The name fields are not escaped, so a name that contains "#ER#" adds a field and shifts
        ' every later index.
        Const Delimiter As String = "#ER#"

        ' Each number goes through this settings object, so the record does not depend on the
        ' machine's decimal separator.
        Dim regSet As New SEERReginalSetttingsClass("DTSEERV19")

        ' Direction is written twice, at field 5 as a converted number and at field 42 as plain
        ' CStr text; on load, field 42 is read last and sets the final value. Fields 41 to 48 come
        ' after AnotherEditFileName, matching the inner Try in seperate_Data.
        strReturn = Header + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.DesiredGearRatio)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.PressureAngle)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.ShaftAngle)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Module_Renamed)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Direction)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.ToothThicknessModificationCoefficient)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.PrecisionSpecification)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.TotalUnitCorrection)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.ApplicationFactor)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Durability)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.RoughnessFactorI)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.NumberOfTeethP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.NumberOfTeethG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.MountingHoleDiameterP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.MountingHoleDiameterG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.FaceWidthP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.FaceWidthG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.PowerP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.PowerG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.SpeedP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.SpeedG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.TorqueP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.TorqueG)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.EffeciencyP)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Guide.StrengthCalculation)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Guide.StrengthCalculation2)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Guide.DistributionCorrection)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.Guide.LaodCalculation)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat1ID)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.ContactStress1)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.BendingStress1)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat2ID)) + Delimiter _
                    + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.ContactStress2)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.BendingStress2)) + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentGearNumber)) + Delimiter _
                    + EditToothFeatureNameP + Delimiter + EditToothPatternNameP + Delimiter + EditToothFeatureNameG + Delimiter + EditToothPatternNameG + Delimiter + AnotherEditFileName _
                    + Delimiter + regSet.Convert_LocalisedDecimalNumToDecimalNum(CStr(BevelGear.SpiralAngle)) _
                    + Delimiter + CStr(BevelGear.Direction) _
                    + Delimiter + EditSimplyProtFeatureNameP _
                    + Delimiter + EditSimplyCutFeatureNameP _
                    + Delimiter + EditSimplyProtFeatureNameG _
                    + Delimiter + EditSimplyCutFeatureNameG _
                    + Delimiter + SaveFirstFileName _
                    + Delimiter + SaveSecondFileName

        Return strReturn
    End Function

    ''' <summary>
    ''' Fills the BevelGear values, the material IDs, CurrentGearNumber and the edit and save names
    ''' from a record built by concat_Data. originalData is only read.
    ''' </summary>
    Private Sub seperate_Data(ByRef originalData As String)
        Dim Field() As String ' used to hold the values seperated by the delimiter
        Dim Header As String

        Try
            Const Delimiter As String = "#ER#"

            Dim regSet As New SEERReginalSetttingsClass("DTSEERV19")

            Header = "SEERBG"
            ' Split returns one element when the delimiter is absent, including for an empty
            ' string.
            Field = Split(originalData, Delimiter)

            ' A record with no delimiter returns without changing loadStatus, unlike a header
            ' mismatch.
            If UBound(Field) = 0 Then
                Exit Sub
            End If

            ' Adding stdChoosen here means the saved standard must equal the one chosen now.
            Header = Header & stdChoosen

            ' StrComp returns 0 only for an exact match, so a different letter case or stdChoosen
            ' value sends control to the Else branch.
            If StrComp(Field(0), Header) = 0 Then

                ' Each numeric field is converted back to the local decimal format before it is
                ' assigned, which reverses the conversion done when the record was saved.
                BevelGear.DesiredGearRatio = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(1))
                BevelGear.PressureAngle = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(2))
                BevelGear.ShaftAngle = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(3))
                BevelGear.Module_Renamed = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(4))
                ' This value is overwritten by field 42 when the record has that field. If the
                ' later block fails, it is overwritten by gearLeft instead.
                BevelGear.Direction = CType(regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(5)), SEERBevelGear.gearDirection)
                BevelGear.ToothThicknessModificationCoefficient = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(6))
                BevelGear.PrecisionSpecification = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(7))
                BevelGear.TotalUnitCorrection = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(8))
                BevelGear.ApplicationFactor = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(9))
                BevelGear.Durability = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(10))
                BevelGear.RoughnessFactorI = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(11))
                BevelGear.NumberOfTeethP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(12))
                BevelGear.NumberOfTeethG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(13))
                BevelGear.MountingHoleDiameterP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(14))
                BevelGear.MountingHoleDiameterG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(15))
                BevelGear.FaceWidthP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(16))
                BevelGear.FaceWidthG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(17))
                BevelGear.PowerP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(18))
                BevelGear.PowerG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(19))
                BevelGear.SpeedP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(20))
                BevelGear.SpeedG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(21))
                BevelGear.TorqueP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(22))
                BevelGear.TorqueG = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(23))
                BevelGear.EffeciencyP = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(24))
                BevelGear.Guide.StrengthCalculation = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(25))
                BevelGear.Guide.StrengthCalculation2 = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(26))
                BevelGear.Guide.DistributionCorrection = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(27))
                BevelGear.Guide.LaodCalculation = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(28))
                ' Both material IDs sit between the guide settings and the stress values, at
                ' fields 29 and 32.
                mat1ID = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(29))
                BevelGear.ContactStress1 = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(30))
                BevelGear.BendingStress1 = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(31))
                mat2ID = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(32))
                BevelGear.ContactStress2 = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(33))
                BevelGear.BendingStress2 = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(34))
                CurrentGearNumber = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(35))
                ' From here to field 40 the names are taken as plain text. If the record is
                ' shorter than 41 fields, the index error reaches the outer Catch and sets
                ' loadStatus to 2.
                EditToothFeatureNameP = Field(36)
                EditToothPatternNameP = Field(37)
                EditToothFeatureNameG = Field(38)
                EditToothPatternNameG = Field(39)
                AnotherEditFileName = Field(40)
                ' Fields 41 to 48 are read in their own Try block, so shorter records still load.
                ' A missing index throws, and the Catch sets the defaults.
                Try
                    BevelGear.SpiralAngle = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(41))
                    ' This assigns the result without a CType cast, unlike field 5, and relies on
                    ' Option Strict Off to convert it.
                    BevelGear.Direction = regSet.Convert_DecimalNumToLocalisedDecimalNum(Field(42))
                    EditSimplyProtFeatureNameP = Field(43)
                    EditSimplyCutFeatureNameP = Field(44)
                    EditSimplyProtFeatureNameG = Field(45)
                    EditSimplyCutFeatureNameG = Field(46)
                    SaveFirstFileName = Field(47)
                    SaveSecondFileName = Field(48)

                Catch ex As Exception
                    ' If any field from 41 on is missing, this resets all six values in the group,
                    ' even ones already read. SaveFirstFileName and SaveSecondFileName are not
                    ' reset and keep their earlier values.
                    BevelGear.SpiralAngle = 0
                    BevelGear.Direction = SEERBevelGear.gearDirection.gearLeft
                    EditSimplyProtFeatureNameP = ""
                    EditSimplyCutFeatureNameP = ""
                    EditSimplyProtFeatureNameG = ""
                    EditSimplyCutFeatureNameG = ""
                    'Do nothing (Edit V19 earlier)
                End Try

            Else
                ' Marks a header mismatch. BevelGear and the other fields are left as they were.
                loadStatus = 2
                Exit Sub
            End If
        Catch ex As Exception
            ' Any conversion or index error in the outer block ends here. Values assigned before
            ' the error stay in place, so the state can be partly loaded.
            loadStatus = 2
        End Try
    End Sub

End Class
End Namespace
