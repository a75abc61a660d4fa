''' <summary>
''' Sizes up a compressed column and either checks a given material or searches for the lowest yield
''' strength that will carry the load. ColumnCalculations derives effective length, least radius of
''' gyration, slenderness and axial stress, then hands off to one of two private routines. Both
''' compare Rankine, Euler and Johnson critical stresses against the required safety factor. Results
''' go into members of out. Failure codes are built in the module-level FailureString as numbers
''' joined by "##".
''' </summary>
Module modColumnsCalculations
    Dim FailureString As String
    Const SeparatorString As String = "##"

    'MART Tag 181
    Friend Sub ColumnCalculations(ByVal DesignCriteriaSeleted As Short, ByVal MaximumAxialForce As Double, ByVal CoefficientOfEndCondition As Double, ByVal SafetyFactor As Double, ByVal MaterialSelected As String, ByVal YieldStrength As Double, ByVal ModulusOfElasticity As Double, ByVal PoissonRatio As Double, ByVal SpecificMass As Double, ByVal ColumnLength As Double, ByVal SectionArea As Double, ByVal LeastMomentOfInertia As Double)
        Dim ReducedLength, SlendernessRatio, PressureStress, LeastRadiusOfGyration As Double

        ' Example: length 3, end coefficient 2, inertia 8 and area 2 give effective length 6,
        ' radius sqrt(8/2) = 2 and slenderness 3. Zero area or inertia gives Infinity or NaN
        ' rather than an exception.
        ReducedLength = ColumnLength * CoefficientOfEndCondition
        LeastRadiusOfGyration = System.Math.Pow(LeastMomentOfInertia / SectionArea, 0.5)
        SlendernessRatio = ReducedLength / LeastRadiusOfGyration
        PressureStress = MaximumAxialForce / SectionArea

        ' These three are written before branching, so both modes report them.
        out.ReducedLength = ReducedLength
        out.SlendernessRatio = SlendernessRatio
        out.LeastRadiusOfGyration = LeastRadiusOfGyration

        ' FailureString is shared module state, and MaterialDesign_Criteria appends to it, so it
        ' must be emptied here or earlier codes would carry over.
        FailureString = ""
        ' Only 1 selects the check; any other value runs the material search.
        If DesignCriteriaSeleted = 1 Then ' Check criteria
            CheckCalculation_Criteria(MaximumAxialForce, SafetyFactor, YieldStrength, ModulusOfElasticity, ColumnLength, SectionArea, SlendernessRatio, PressureStress)
        Else
            MaterialDesign_Criteria(PressureStress, SafetyFactor, ModulusOfElasticity, SlendernessRatio)
        End If
    End Sub

    Private Sub CheckCalculation_Criteria(ByVal MaximumAxialForce As Double, ByVal SafetyFactor As Double, ByVal YieldStrength As Double, ByVal ModulusOfElasticity As Double, ByVal ColumnLength As Double, ByVal SectionArea As Double, ByVal SlendernessRatio As Double, ByVal PressureStress As Double)
        Dim CalculatedSafetyFactor, RankinCriticalStress, EulerCriticalStress, JohnsonCriticalStress As Double
        Dim StrengthCheck As Boolean = False

        Dim JohnsonLimitCheck As Boolean = False
        Dim SlendernessLimitCheck As Boolean = False

        ' Example with yield 250, modulus 200000 and slenderness 100: Rankine ≈ 110.3, Euler ≈
        ' 197.4, Johnson ≈ 170.8.
        RankinCriticalStress = YieldStrength / (1 + (YieldStrength * System.Math.Pow(SlendernessRatio, 2)) / (System.Math.Pow(System.Math.PI, 2) * ModulusOfElasticity))
        EulerCriticalStress = (System.Math.Pow(System.Math.PI, 2) * ModulusOfElasticity) / System.Math.Pow(SlendernessRatio, 2)
        ' Johnson's parabola Sy·(1 − Sy·λ²/(4π²E)) falls to zero at slenderness² = 4π²E/Sy and goes
        ' negative beyond it, so a negative Johnson stress marks a column too slender for the
        ' Johnson formula. Failure code 3 is tied to that case.
        JohnsonCriticalStress = YieldStrength * (1 - (YieldStrength * System.Math.Pow(SlendernessRatio, 2) / (4 * System.Math.PI ^ 2 * ModulusOfElasticity)))

        ' Fails when the factored stress exceeds yield, whatever the buckling results.
        If PressureStress * SafetyFactor > YieldStrength Then
            JohnsonLimitCheck = True
        End If
        ' Continuing the example with stress 50 and GetMinimumValue picking the lowest, Rankine
        ' 110.3 governs and the factor is about 2.21, below a required 2.5, so codes "1##4##5##6"
        ' follow.
        CalculatedSafetyFactor = (GetMinimumValue(GetMinimumValue(RankinCriticalStress, EulerCriticalStress), JohnsonCriticalStress)) / PressureStress

        If CalculatedSafetyFactor < SafetyFactor Then
            SlendernessLimitCheck = True
        End If

        If JohnsonLimitCheck Or SlendernessLimitCheck Then
            StrengthCheck = False
        Else
            StrengthCheck = True
        End If

        If Not StrengthCheck Then
            ' A negative factor comes from a negative Johnson stress or a negative axial force,
            ' since Rankine and Euler stay positive for positive inputs.
            If CalculatedSafetyFactor < 0 Then
                If JohnsonCriticalStress < 0 Then
                    FailureString = "2##3##5##6"
                Else
                    FailureString = "2##5##6"
                End If
            ElseIf CalculatedSafetyFactor < SafetyFactor Then
                FailureString = "1##4##5##6"
            ElseIf JohnsonCriticalStress < 0 Then
                FailureString = "3##4##5"
            End If
        End If

        out.PressureStress = PressureStress
        out.RankinCriticalStress = RankinCriticalStress
        out.EulerCriticalStress = EulerCriticalStress
        out.JohnsonCriticalStress = JohnsonCriticalStress
        out.CalculatedSafetyFactor = CalculatedSafetyFactor
        out.FailureString = FailureString
        out.StrengthCheck = StrengthCheck
    End Sub

    Private Sub MaterialDesign_Criteria(ByVal PressureStress As Double, ByVal SafetyFactor As Double, ByVal ModulusOfElasticity As Double, ByVal SlendernessRatio As Double)

        Dim CalculatedSafetyFactor, RankinCriticalStress, EulerCriticalStress, JohnsonCriticalStress, CalculatedMinimumMaterialYieldStrength, tempStress As Double
        Dim StrengthCheck As Boolean = False

        Dim JohnsonLimitCheck As Boolean = False
        Dim SlendernessLimitCheck As Boolean = False

        'consider a minimum Ys using a minimum Cross Sectional Area
        CalculatedMinimumMaterialYieldStrength = PressureStress * SafetyFactor

        ' Euler does not depend on yield, so the factor can never exceed Euler/stress. When that
        ' bound is too low, yield keeps rising until Johnson turns negative and the exit below
        ' ends the loop.
        Do
            RankinCriticalStress = CalculatedMinimumMaterialYieldStrength / (1 + (CalculatedMinimumMaterialYieldStrength * System.Math.Pow(SlendernessRatio, 2)) / (System.Math.Pow(System.Math.PI, 2) * ModulusOfElasticity))
            EulerCriticalStress = (System.Math.Pow(System.Math.PI, 2) * ModulusOfElasticity) / System.Math.Pow(SlendernessRatio, 2)
            JohnsonCriticalStress = CalculatedMinimumMaterialYieldStrength * (1 - (CalculatedMinimumMaterialYieldStrength * System.Math.Pow(SlendernessRatio, 2) / (4 * System.Math.PI ^ 2 * ModulusOfElasticity)))

            tempStress = GetMinimumValue(RankinCriticalStress, EulerCriticalStress)
            tempStress = GetMinimumValue(tempStress, JohnsonCriticalStress)
            CalculatedSafetyFactor = tempStress / PressureStress

            If tempStress < 0 Then Exit Do
            CalculatedMinimumMaterialYieldStrength = CalculatedMinimumMaterialYieldStrength + 0.01
        Loop Until CalculatedSafetyFactor > SafetyFactor + 0.02

        ' A loop that stopped on a negative minimum stress is marked with codes 3 and 4.
        If PressureStress * SafetyFactor > CalculatedMinimumMaterialYieldStrength Or tempStress < 0 Then
            JohnsonLimitCheck = True
            FailureString = "3##4##"
        End If
        ' This assignment replaces any "3##4##" set just above rather than adding to it.
        If CalculatedSafetyFactor < SafetyFactor Then
            SlendernessLimitCheck = True
            FailureString = "1##4##"
        End If
        ' Trace after a negative Johnson exit with positive stress: "3##4##" is replaced by
        ' "1##4##", then becomes "1##4##2##", and the append below gives "1##4##2##3##5##6".
        If CalculatedSafetyFactor < 0 Then
            SlendernessLimitCheck = True
            FailureString = FailureString & "2##"
        End If

        If JohnsonLimitCheck Or SlendernessLimitCheck Then
            StrengthCheck = False
        Else
            StrengthCheck = True
        End If

        If Not StrengthCheck Then
            If JohnsonCriticalStress < 0 Then FailureString = FailureString & "3##5##6"
        End If

        ' Unlike the check mode, this mode also reports the yield strength the search ended on.
        out.PressureStress = PressureStress
        out.RankinCriticalStress = RankinCriticalStress
        out.EulerCriticalStress = EulerCriticalStress
        out.JohnsonCriticalStress = JohnsonCriticalStress
        out.CalculatedSafetyFactor = CalculatedSafetyFactor
        out.CalculatedMinimumMaterialYieldStrength = CalculatedMinimumMaterialYieldStrength
        out.StrengthCheck = StrengthCheck
        out.FailureString = FailureString
    End Sub
End Module
