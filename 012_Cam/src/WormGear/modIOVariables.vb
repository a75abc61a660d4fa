' Holds module-wide state for the worm gear code: shared helper objects built with a fixed
' password, the SQLite connection, caption and error strings, material and guide values, and
' option arrays. The two Fill_ functions each read one column of WormGear_Inputs through
' DbConnection and copy the non-zero values, as strings, into the matching shared array. They
' return the index of the entry equal to a given value. DbConnection must therefore be assigned
' and open before either is called.
Option Strict Off
Option Explicit On
Imports System.Data.SQLite

Namespace WormGear
Friend Module modIOVariables

    ''' <summary>
    ''' These objects are created when the module is first touched, each receiving the SEER_Password
    ''' constant declared further down.
    ''' </summary>
    Public dbObj As New SEERCommon.SEERDataBaseClass(modIOVariables.SEER_Password)
    Public regObj As New SEERCommon.SEERRegistryClass(modIOVariables.SEER_Password)

    Public regionalObj As New SEERCommon.SEERReginalSetttingsClass(modIOVariables.SEER_Password)
    ''' <summary>
    ''' Not created here; both Fill_ functions use it as-is for their queries.
    ''' </summary>
    Public DbConnection As SQLiteConnection

    Public Font_Name As String
    Public Font_Size As Single

    Public ButtonOK, ButtonHelp, ButtonCancel, ButtonClose As String

    Public CaptionUpdate As String
    Public ToCaption As String
    Public SprocketCaption, PassCaption, FailedCaption As String
    Public AssemblyBeginErr As String

    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errGeneric As String
    Public PartFileErr As String
    Public StdChoosen As Short = 2
    Public CurrentGearNumber As Short
    Public EditFlag As Boolean = False
    Public Const SEER_Help_CHM As String = "SEER_Help.chm"
    Public Const SEER_Password As String = "<password>"
    Public AnotherEditFileName As String
    Public EditToothFeatureName_Worm, EditToothPatternName_Worm As String
    Public EditSimplyProtFeatureName_Worm, EditSimplyCutFeatureName_Worm As String
    Public EditToothFeatureName_WormGear, EditToothPatternName_WormGear As String
    Public EditSimplyProtFeatureName_WormGear, EditSimplyCutFeatureName_WormGear As String
    Public materialCaption, materialFrame1Caption As String
    Public materialFrame2Caption, materialMaterialW, materialMaterialWG, materialBendingStressW, materialBendingStressWG As String
    Public materialContactStressW, materialContactStressWG, materialTensileStrengthWG As String
    Public materialFormCaption As String
    Public materialCombinatioID As String
    Public materialFactor_Y, materialFactor_K3, materialFactor_Yw, materialE_red As Double
    Public materialContactStress, materialBendingStress As Double

    Public Guideframe1Caption, RadioFindModuleCaption, RadioFindCentDistCaption As String
    Public Guideframe2Caption, RadioDiametralQuotienCaption, RadioTransmissionRatioCaption As String
    Public Guideframe3Caption, RadioFindPowerCaption, RadioFindTorqueCaption, RadioFindSpeedCaption As String
    Public Guideframe4Caption, RadioWormCaption, RadioWormWheelCaption As String
    Public Guideframe5Caption, CheckWithFanCaption, CheckOilCoolingCaption As String
    Public Guideframe6Caption, RadioSplashLubricationCaption, RadioOilLubricationCaption As String
    Public guideFormCaption As String


    Public WormAddendum, WormGearAddendum As Double
    Public WormToothDepth, RunningClearance, LeadAngleOfWormGear As Double

    ''' <summary>
    ''' Every one of these starts at the enum's zero value until assigned.
    ''' </summary>
    Public WormDiametralQuotientRow, TransmissionRatioRow, CenterDistanceRow, AxialModuleRow, PowerInputRow As rowDecision
    Public SpeedInputRow, TorqueInputRow, EfficiencyWithWormDrivingRow, EfficiencyWithWormGearDrivingRow As rowDecision
    Public AppFactorFormCaption, AppFactorLabel, AppFactorLabelDrivingMachine, AppFactorLabelDrivenMachine, AppFactorOption1 As String
    Public AppFactorOption2, AppFactorOption3, AppFactorOption4 As String
    Public FactorFormCaption, FactorFormGroupBox1, FactorFormGroupBox2, FactorForm_Worm, FactorForm_WormGear As String
    Public FactorForm_lblSpdFact, FactorForm_lblSpdFactStrength, FactorForm_lblZoneFact, FactorForm_lblTempSafetyFact As String
    Public FactorForm_lblCoefOfFriction, FactorForm_lblBendStressFactor, FactorForm_lblGeometryFactor, FactorForm_lblMaterialFactor As String
    Public FactorForm_lblRoughnessFactor, FactorForm_lblLubricantFactor, FactorForm_lblVelocityFactor, FactorForm_lblContStressFactor As String
    Public FactorForm_lblOilFactor, FactorForm_lblContRatioFactor, FactorForm_lblFormFactor, FactorForm_lblHelixAngleFactor As String
    Public FactorForm_lblLifeFactor, QueryListControl3 As String

    ''' <summary>
    ''' String(8) gives nine slots, indices 0 to 8; the Object(1) arrays below start with two slots
    ''' each.
    ''' </summary>
    Public ArrayMaterial As String() = New String(8) {}
    Public ArrayRunningPeriodInput As Object() = New Object(1) {}
    Public ArrayToothFormOfWorm As Object() = New Object(1) {}
    ''' <summary>
    ''' Starts with two slots; Fill_WormDiametralQuotient replaces its contents and resizes it to
    ''' the values read.
    ''' </summary>
    Public ArrayWormDiametralQuotient As Object() = New Object(1) {}
    Public ArrayTransmissionRatio As Object() = New Object(1) {}
    Public ArrayLeadAngleDirection As Object() = New Object(1) {}
    Public ArrayStrengthCheck As String() = New String(1) {}

    ''' <summary>
    ''' Returns the array position of WormDiametralQuotient among the non-zero q values. Example:
    ''' with column values 0, 25 and 40 and an argument of 40, the 0 is skipped, the array becomes
    ''' {"25","40"} and 1 is returned.
    ''' </summary>
    Public Function Fill_WormDiametralQuotient(WormDiametralQuotient As Double) As Integer
        Dim DataMin As New SQLiteDataAdapter
        Dim DataSetMin As New DataSet
        Dim MyCommandMin As New SQLiteCommand
        Dim i As Integer = 0
        Dim Position As Integer
        Dim strSQL As String
        strSQL = "Select q from WormGear_Inputs"
        MyCommandMin.Connection = DbConnection
        MyCommandMin.CommandText = strSQL
        DataMin.SelectCommand = MyCommandMin
        DataMin.Fill(DataSetMin)
        For a As Integer = 0 To DataSetMin.Tables(0).Rows.Count - 1
            ' Rows holding 0 are left out, so positions count only non-zero values.
            If (DataSetMin.Tables(0).Rows(a).Item(0) <> 0) Then
                ' If several rows match, the last match wins; with no match Position stays 0,
                ' pointing at the first entry.
                If (DataSetMin.Tables(0).Rows(a).Item(0) = WormDiametralQuotient) Then Position = i
                ArrayWormDiametralQuotient(i) = CStr(DataSetMin.Tables(0).Rows(a).Item(0))
                i += 1
                ' Keeps one spare slot so the next write at index i is in range.
                ReDim Preserve ArrayWormDiametralQuotient(i)
            End If
        Next a
        ' Trims the spare slot; when no non-zero rows exist i is 0, and this leaves an empty
        ' array.
        ReDim Preserve ArrayWormDiametralQuotient(i - 1)
        Fill_WormDiametralQuotient = Position
    End Function

    ''' <summary>
    ''' Same steps as Fill_WormDiametralQuotient, reading column i into ArrayTransmissionRatio and
    ''' returning the matching position, or 0 when nothing matches.
    ''' </summary>
    Public Function Fill_TransmissionRatio(TransmissionRatio As Double) As Integer
        Dim DataMin As New SQLiteDataAdapter
        Dim DataSetMin As New DataSet
        Dim MyCommandMin As New SQLiteCommand
        Dim i As Integer = 0
        Dim Position As Integer
        Dim strSQL As String
        strSQL = "Select i from WormGear_Inputs"
        MyCommandMin.Connection = DbConnection
        MyCommandMin.CommandText = strSQL
        DataMin.SelectCommand = MyCommandMin
        DataMin.Fill(DataSetMin)
        For a As Integer = 0 To DataSetMin.Tables(0).Rows.Count - 1
            ' Zero ratios are skipped, so positions count only non-zero values.
            If (DataSetMin.Tables(0).Rows(a).Item(0) <> 0) Then
                If (DataSetMin.Tables(0).Rows(a).Item(0) = TransmissionRatio) Then Position = i
                ArrayTransmissionRatio(i) = CStr(DataSetMin.Tables(0).Rows(a).Item(0))
                i += 1
                ' Grown one ahead of the write index, then trimmed after the loop.
                ReDim Preserve ArrayTransmissionRatio(i)
            End If
        Next a
        ReDim Preserve ArrayTransmissionRatio(i - 1)
        Fill_TransmissionRatio = Position
    End Function

    ''' <summary>
    ''' Values are explicit; Add is 0, so any field of this type that is never assigned reads as
    ''' Add.
    ''' </summary>
    Public Enum rowDecision
        Add = 0
        DoNotAdd = 1
        AddButDisabled = 2
        AddButNoResult = 3
    End Enum


End Module

End Namespace
