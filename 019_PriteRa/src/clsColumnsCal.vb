''' <summary>
''' Wraps a column calculation. Start_ColumnCalculations forwards its 27 arguments, in order, to
''' modSectionCalculations.PerformCalculations and returns the Struct_ColumnsOutputs that comes
''' back. Any exception from that call is discarded, so the caller gets a default record instead of
''' an error.
''' </summary>
Public Class clsColumnsCal

#Region "Structure"
    ''' <summary>
    ''' FailureString and StrengthCheck are the only non-Double members. After a discarded
    ''' exception, FailureString is Nothing and StrengthCheck is False.
    ''' </summary>
    Public Structure Struct_ColumnsOutputs
        Dim SectionArea As Double
        Dim MomentOfInertia_XX As Double
        Dim MomentOfInertia_YY As Double
        Dim CentreOfGravity_XX As Double
        Dim CentreOfGravity_YY As Double
        Dim BendingSectionModulus_XX As Double
        Dim BendingSectionModulus_YY As Double
        Dim ReducedLength As Double
        Dim LeastMomentOfInertia As Double
        Dim LeastRadiusOfGyration As Double
        Dim SlendernessRatio As Double
        Dim StrengthCheck As Boolean
        Dim PressureStress As Double
        Dim RankinCriticalStress As Double
        Dim EulerCriticalStress As Double
        Dim JohnsonCriticalStress As Double
        Dim CalculatedSafetyFactor As Double
        Dim CalculatedMinimumMaterialYieldStrength As Double
        Dim FailureString As String
    End Structure
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' The sixteen geometry and section-property parameters after ColumnLength are optional and
    ''' default to 0.0. Any the caller omits reach PerformCalculations as zero.
    ''' </summary>
    Public Function Start_ColumnCalculations(
ByVal DesignCriteriaSelected As Short,
ByVal MaximumAxialForce As Double,
ByVal CoefficientOfEndCondition As Double,
ByVal SafetyFactor As Double,
ByVal MaterialSelected As String,
ByVal YieldStrength As Double,
ByVal ModulusOfElasticity As Double,
ByVal PoissonRatio As Double,
ByVal SpecificMass As Double,
ByVal SectionType As Integer,
ByVal ColumnLength As Double,
Optional ByVal OutsideDiameter As Double = 0.0,
Optional ByVal InsideDiameter As Double = 0.0,
Optional ByVal Height As Double = 0.0,
Optional ByVal Width As Double = 0.0,
Optional ByVal SlotHeight As Double = 0.0,
Optional ByVal SlotWidth As Double = 0.0,
Optional ByVal TopWidth As Double = 0.0,
Optional ByVal FlangeThickness As Double = 0.0,
Optional ByVal WebThickness As Double = 0.0,
Optional ByVal SectionArea As Double = 0.0,
Optional ByVal MomentOfInertia_XX As Double = 0.0,
Optional ByVal MomentOfInertia_YY As Double = 0.0,
Optional ByVal CentreOfGravity_XX As Double = 0.0,
Optional ByVal CentreOfGravity_YY As Double = 0.0,
Optional ByVal BendingSectionModulus_XX As Double = 0.0,
Optional ByVal BendingSectionModulus_YY As Double = 0.0) As clsColumnsCal.Struct_ColumnsOutputs

        ' Created before the Try, so a default record is still available to return if the call
        ' below throws.
        Dim RetStruct As New clsColumnsCal.Struct_ColumnsOutputs
        Try
            ' If this call throws, RetStruct is never reassigned and the empty Catch drops the
            ' exception. The caller then receives an all-zero record with FailureString Nothing
            ' and cannot tell it apart from a run that returned zeros.
            RetStruct = modSectionCalculations.PerformCalculations(DesignCriteriaSelected, MaximumAxialForce, CoefficientOfEndCondition, SafetyFactor, MaterialSelected, YieldStrength, ModulusOfElasticity, PoissonRatio, SpecificMass, SectionType, ColumnLength, OutsideDiameter, InsideDiameter, Height, Width, SlotHeight, SlotWidth, TopWidth, FlangeThickness, WebThickness, SectionArea, MomentOfInertia_XX, MomentOfInertia_YY, CentreOfGravity_XX, CentreOfGravity_YY, BendingSectionModulus_XX, BendingSectionModulus_YY)
        Catch ex As Exception
        End Try
        Start_ColumnCalculations = RetStruct
    End Function
#End Region

End Class
