' Handles edits to section-dimension cells in the column parameter list and runs the column
' strength calculation from the values kept in the shared mColumns object. Each Let routine
' attaches to the running Solid Edge instance and parses the typed text with the active document's
' units. It stores the value in mColumns.Sections, passing it through a Check routine for some
' shapes, and writes the formatted value back into the list cell. ColumnsCalculation calls
' StartCalculations, which scales the stored dimensions for PriteRa.clsColumnsCal and scales the
' results back; it then rebuilds the result lists and sets the pass/fail controls.
' OpenDisplayFailReasonsForm turns the failure-number string left by StartCalculations into reason
' texts and keeps a copy for reports.
Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region


#Region "Modify the parameters in list ctrl and Do Calculations"
    ''' <summary>
    ''' lParam picks the edited dimension: 41 is width, 42 height, 44 slot width and 45 slot height.
    ''' Each Check routine receives both the current stored value and the newly parsed one, and
    ''' whatever it returns is what gets stored and shown.
    ''' </summary>
    Private Sub LetRectangularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for rectangular sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        ' With Resume Next, a failure still lets the later lines run. That includes no running
        ' Solid Edge, bad text, or an lParam no case matches. strNewCell may then still be Nothing
        ' when SetItem is called.
        On Error Resume Next

        ' GetObject with an empty path attaches to an instance that is already running. It is used
        ' here only to reach the active document's UnitsOfMeasure.
        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 41
                ' ParseUnit(1, text) turns the typed text into an internal value for unit type 1.
                ' FormatUnit on the next line formats the stored value, so the cell shows what was
                ' actually kept after the check, not the raw input.
                mColumns.Sections.Width = CheckWidth_RS(mColumns.Sections.Width, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 42
                mColumns.Sections.Height = CheckHeight_RS(mColumns.Sections.Height, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            Case 44
                mColumns.Sections.SlotWidth = CheckCutoutWidth_RS(mColumns.Sections.SlotWidth, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotWidth)
            Case 45
                mColumns.Sections.SlotHeight = CheckCutoutHeight_RS(mColumns.Sections.SlotHeight, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotHeight)
        End Select

        ' Every Let routine in this file passes the same column constant 5 to SetItem.
        Dim LCol As Integer = 5

        ' Writes the reformatted text back into the edited item and column. The same lParam is
        ' passed along with it.
        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        ' Drops the COM references taken at the start of the call.
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Cases 51 (width) and 52 (height) store the parsed value directly. No Check routine runs, so
    ''' any value that ParseUnit accepts is kept as is.
    ''' </summary>
    Private Sub LetTriangularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for triangular sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 51
                mColumns.Sections.Width = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 52
                mColumns.Sections.Height = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Cases 61, 62 and 63 map to width, top width and height. As with the triangle, the parsed
    ''' values are stored without a Check routine.
    ''' </summary>
    Private Sub LetTrapezoidalParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for trapezoidal sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 61
                mColumns.Sections.Width = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 62
                mColumns.Sections.TopWidth = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)
            Case 63
                mColumns.Sections.Height = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Codes 71–75 cover width, height, top width, flange thickness and web thickness. Both flange
    ''' widths, Width and TopWidth, go through CheckFlangeWidth.
    ''' </summary>
    Private Sub LetIBeamParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for I-beam sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 71
                mColumns.Sections.Width = CheckFlangeWidth(mColumns.Sections.Width, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 72
                mColumns.Sections.Height = CheckHeight(mColumns.Sections.Height, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            Case 73
                mColumns.Sections.TopWidth = CheckFlangeWidth(mColumns.Sections.TopWidth, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)
            Case 74
                mColumns.Sections.FlangeThickness = CheckFlangeThickness(mColumns.Sections.FlangeThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.FlangeThickness)
            Case 75
                mColumns.Sections.WebThickness = CheckWebThickness(mColumns.Sections.WebThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.WebThickness)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' The 71–74 codes here mean width, height, flange thickness and web thickness. In the I-beam
    ''' routine, 73 means top width and 74 means flange thickness, so an lParam value only has
    ''' meaning together with the routine that handles it.
    ''' </summary>
    Private Sub LetLBeamParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for T/L-beam sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 71
                mColumns.Sections.Width = CheckFlangeWidth(mColumns.Sections.Width, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 72
                mColumns.Sections.Height = CheckHeight(mColumns.Sections.Height, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            Case 73
                mColumns.Sections.FlangeThickness = CheckFlangeThickness(mColumns.Sections.FlangeThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.FlangeThickness)
            Case 74
                mColumns.Sections.WebThickness = CheckWebThickness(mColumns.Sections.WebThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.WebThickness)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same code-to-field mapping and the same Check routines as the T/L-beam routine.
    ''' </summary>
    Private Sub LetCChannelParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for C-channel sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 71
                mColumns.Sections.Width = CheckFlangeWidth(mColumns.Sections.Width, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 72
                mColumns.Sections.Height = CheckHeight(mColumns.Sections.Height, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
            Case 73
                mColumns.Sections.FlangeThickness = CheckFlangeThickness(mColumns.Sections.FlangeThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.FlangeThickness)
            Case 74
                mColumns.Sections.WebThickness = CheckWebThickness(mColumns.Sections.WebThickness, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.WebThickness)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub
    ''' <summary>
    ''' Resets only the fields used by the current SectionType; fields of other shapes keep their
    ''' previous values. The numbers are in the same internal units that FormatUnit displays, e.g. a
    ''' rectangle defaults to 0.04 by 0.03 with both slot sizes zero.
    ''' </summary>
    Private Sub GetDefaultSet()

        'This procedure fills the default values for the data in the list control.

        Select Case mColumns.Sections.SectionType
            ' A circular section starts with an inside diameter of zero and an outside diameter of
            ' 0.04.
            Case ColumnSections.eSectionTpe.Circular
                mColumns.Sections.OutsideDiameter = 0.04
                mColumns.Sections.InsideDiameter = 0
            Case ColumnSections.eSectionTpe.Hexagonal
                mColumns.Sections.Height = 0.1
            Case ColumnSections.eSectionTpe.Square
                mColumns.Sections.Width = 0.04
                mColumns.Sections.SlotWidth = 0
            Case ColumnSections.eSectionTpe.Rectangular
                With mColumns.Sections
                    .Width = 0.04
                    .Height = 0.03
                    .SlotWidth = 0
                    .SlotHeight = 0
                End With
            Case ColumnSections.eSectionTpe.Triangular
                mColumns.Sections.Width = 0.06
                mColumns.Sections.Height = 0.06
            Case ColumnSections.eSectionTpe.Trapezoidal
                With mColumns.Sections
                    .Width = 0.1
                    .Height = 0.15
                    .TopWidth = 0.075
                End With
            ' The I-beam default sets TopWidth equal to Width, so both flanges start at 0.1.
            Case ColumnSections.eSectionTpe.I_Beam
                With mColumns.Sections
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                    .TopWidth = 0.1
                End With
            Case ColumnSections.eSectionTpe.L_Beam
                With mColumns.Sections
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                End With
            Case ColumnSections.eSectionTpe.C_Channel
                With mColumns.Sections
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                End With
        End Select
    End Sub
    ''' <summary>
    ''' The order matters: StartCalculations fills the result fields in mColumns that the three
    ''' build routines then read, and Refresh redraws the parameter list after it is rebuilt. Any
    ''' exception raised in this block is caught and ignored with no message.
    ''' </summary>
    Private Sub ColumnsCalculation()

        'This procedure calculates the Sectional properties of the column.

        Try

            ' Switches to the second tab before the results are computed and the lists are
            ' rebuilt.
            TabControl1.SelectedTab = TabPage2
            StartCalculations()
            buildSELColumnParameters()
            buildSELSectionalProperties()
            buildSELStrengthValidation()
            SELColumnParameters.Refresh()

            ' StrenghtCheck comes from the calculation, or is False if StartCalculations caught an
            ' error. On a pass the Create button is enabled and the failure-reasons button
            ' disabled; on a fail it is the other way round.
            If CBool(mColumns.StrenghtCheck) Then
                Me.txtStrengthValidation.BackColor = System.Drawing.Color.Green
                Me.txtStrengthValidation.Text = strPass
                Me.btnDisplayFailureReasons.Enabled = False
                Me.btnCreate.Enabled = True
            Else
                Me.txtStrengthValidation.BackColor = System.Drawing.Color.Red
                Me.txtStrengthValidation.Text = strFail
                Me.btnDisplayFailureReasons.Enabled = True
                Me.btnCreate.Enabled = False
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Calculations"

    ''' <summary>
    ''' Copies the shared mColumns values into locals, scaling lengths by 1000 and area by 10^6, and
    ''' runs the calculation. It then writes the outputs back with the inverse factors, so mColumns
    ''' stays in its own scale.
    ''' </summary>
    Private Sub StartCalculations()

        Dim ObjCal As New PriteRa.clsColumnsCal
        Dim ColumnsOutputs As PriteRa.clsColumnsCal.Struct_ColumnsOutputs
        Dim dMaximumAxialForce As Double
        Dim dCoefficientOfEndCondition As Double
        Dim dSafetyFactor As Double
        ' Holds the SectionType enum value as a Double, which is passed to the calculator as the
        ' shape.
        Dim iColumnShape As Double
        Dim dColumnLength As Double
        Dim dWidth As Double
        Dim dHeight As Double
        Dim dSlotWidth As Double
        Dim dSlotHeight As Double
        Dim dFlangeThickness As Double
        Dim dWebThickness As Double
        Dim dTopWidth As Double
        Dim dOutsideDiameter As Double
        Dim dInsideDiameter As Double
        Dim dSectionArea As Double
        Dim dMomentInertiaXX As Double
        Dim dMomentInertiaYY As Double
        Dim dCentreGravityXX As Double
        Dim dCentreGravityYY As Double
        Dim dSectionModulusXX As Double
        Dim dSectionModulusYY As Double
        Dim strMaterialTypeIndex As String
        Dim dYieldStrength As Double
        Dim dModulusofElasticity As Double
        Dim dPoissonratio As Double
        Dim dSpecificMass As Double

        Try

            dMaximumAxialForce = mColumns.MaximumAxialForce
            dCoefficientOfEndCondition = mColumns.CoefficientOfEndCondition
            dSafetyFactor = mColumns.SafetyFactor

            iColumnShape = mColumns.Sections.SectionType
            ' Every length is multiplied by 1000 before the call. For example, the default square
            ' width of 0.04 is passed as 40.
            dColumnLength = mColumns.Sections.ColumnLength * 1000
            dWidth = mColumns.Sections.Width * 1000
            dHeight = mColumns.Sections.Height * 1000
            dSlotWidth = mColumns.Sections.SlotWidth * 1000
            dSlotHeight = mColumns.Sections.SlotHeight * 1000
            dFlangeThickness = mColumns.Sections.FlangeThickness * 1000
            dWebThickness = mColumns.Sections.WebThickness * 1000
            dTopWidth = mColumns.Sections.TopWidth * 1000
            dOutsideDiameter = mColumns.Sections.OutsideDiameter * 1000
            dInsideDiameter = mColumns.Sections.InsideDiameter * 1000
            ' Area scales by 10^6, the square of the length factor. A stored 0.0016 is therefore
            ' passed as 1600.
            dSectionArea = mColumns.Sections.SectionArea * 10 ^ 6
            ' Moments of inertia and section moduli are passed without scaling, and they are
            ' stored back unscaled.
            dMomentInertiaXX = mColumns.Sections.MomentOfInertia_XX
            dMomentInertiaYY = mColumns.Sections.MomentOfInertia_YY
            dCentreGravityXX = mColumns.Sections.CentreOfGravity_XX * 1000
            dCentreGravityYY = mColumns.Sections.CentreOfGravity_YY * 1000
            dSectionModulusXX = mColumns.Sections.BendingSectionModulus_XX
            dSectionModulusYY = mColumns.Sections.BendingSectionModulus_YY

            ' Criterion 1 sends the selected material's index and properties. Criterion 2 sends
            ' only MaterialModulusOfElasticity and puts -1 in the other material slots. Any other
            ' value leaves these locals at their defaults.
            If mColumns.DesignCriteria = 1 Then
                strMaterialTypeIndex = CStr(MaterialIndex)
                dYieldStrength = mColumns.YieldStrength
                dModulusofElasticity = mColumns.ModulusOfElasticity
                dPoissonratio = mColumns.PoissonRatio
                dSpecificMass = mColumns.SpecificMass
            ElseIf mColumns.DesignCriteria = 2 Then
                ' The integer -1 is converted implicitly to the string "-1".
                strMaterialTypeIndex = -1
                dYieldStrength = -1
                dModulusofElasticity = mColumns.MaterialModulusOfElasticity
                dPoissonratio = -1
                dSpecificMass = -1
            End If

            ' Arguments go by position, and the order differs from the declarations above: height
            ' before width, slot height before slot width. Any reordering must follow the
            ' parameter list of Start_ColumnCalculations.
            ColumnsOutputs = ObjCal.Start_ColumnCalculations(mColumns.DesignCriteria, dMaximumAxialForce, dCoefficientOfEndCondition, dSafetyFactor, strMaterialTypeIndex, dYieldStrength, dModulusofElasticity, dPoissonratio, dSpecificMass, iColumnShape, dColumnLength, dOutsideDiameter, dInsideDiameter, dHeight, dWidth, dSlotHeight, dSlotWidth, dTopWidth, dFlangeThickness, dWebThickness, dSectionArea, dMomentInertiaXX, dMomentInertiaYY, dCentreGravityXX, dCentreGravityYY, dSectionModulusXX, dSectionModulusYY)

            ' Lengths are divided by 1000 and area by 10^6 here, undoing the input scaling. The
            ' sectional properties written back are those the calculator returns.
            With mColumns.Sections
                'Sectional Properties
                .SectionArea = ColumnsOutputs.SectionArea / 10 ^ 6
                .MomentOfInertia_XX = ColumnsOutputs.MomentOfInertia_XX
                .MomentOfInertia_YY = ColumnsOutputs.MomentOfInertia_YY
                .CentreOfGravity_XX = ColumnsOutputs.CentreOfGravity_XX / 1000
                .CentreOfGravity_YY = ColumnsOutputs.CentreOfGravity_YY / 1000
                .BendingSectionModulus_XX = ColumnsOutputs.BendingSectionModulus_XX
                .BendingSectionModulus_YY = ColumnsOutputs.BendingSectionModulus_YY
            End With

            With mColumns
                'Strength Validations
                .ReducedLength = ColumnsOutputs.ReducedLength / 1000
                ' The same area is also stored on mColumns itself, next to the strength-check
                ' results.
                .SectionArea = ColumnsOutputs.SectionArea / 10 ^ 6
                .LeastMomentOfInertia = ColumnsOutputs.LeastMomentOfInertia
                .LeastRadiusOfGyration = ColumnsOutputs.LeastRadiusOfGyration / 1000
                .SlendernessRatio = ColumnsOutputs.SlendernessRatio
                .StrenghtCheck = ColumnsOutputs.StrengthCheck
                ' This raw "##"-separated number string is kept in a form field and parsed later
                ' by OpenDisplayFailReasonsForm.
                FailureReasonNumbers = ColumnsOutputs.FailureString
                ' Stresses returned by the calculator are multiplied by 10^6 before being stored.
                ' Safety factor and slenderness are stored unscaled.
                .PressureStress = ColumnsOutputs.PressureStress * 10 ^ 6
                .RankinCriticalStress = ColumnsOutputs.RankinCriticalStress * 10 ^ 6
                .EulerCriticalStress = ColumnsOutputs.EulerCriticalStress * 10 ^ 6
                .JohnsonCriticalStress = ColumnsOutputs.JohnsonCriticalStress * 10 ^ 6
                .CalculatedSafetyFacor = ColumnsOutputs.CalculatedSafetyFactor
                .CalculatedMinimumMaterialYieldStrength = ColumnsOutputs.CalculatedMinimumMaterialYieldStrength * 10 ^ 6
            End With

        Catch ex As Exception
            ' On any exception the check is forced to fail, so ColumnsCalculation shows the fail
            ' state and disables Create.
            mColumns.StrenghtCheck = False
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' With ShowForm set to False, the reason texts are still built and copied for reports, but no
    ''' form is shown.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        Dim FailToken() As String
        Dim FailureReasonNumberToDisplay() As String
        Dim ToSplit As String
        Dim FailReasonStringsToDisplay() As String
        Dim ObjSEERDisplayForms As New SEERCommon.SEERDisplayForms("DTSEERV19")

        Try
            ' Reason numbers are separated by "##". For example, "##3##7" loses its leading "##"
            ' to become "3##7" and then splits into the tokens "3" and "7".
            ToSplit = "##"

            'Check there is actually data to be split
            If FailureReasonNumbers.Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), ToSplit) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            Else
                ' A string of two characters or fewer, such as "" or "##", that is not numeric
                ' becomes 0. It then yields the single token "0" and so reason entry 0.
                If Not IsNumeric(FailureReasonNumbers) Then
                    FailureReasonNumbers = 0
                End If
            End If

            'Split into tokens
            FailToken = Split(FailureReasonNumbers, ToSplit)

            'Loop through the token array placing each element in the correct position
            'so that Fail_Reason_Strings() array can read through sequentially
            SortFailureStringsnumber(FailToken, FailureReasonNumberToDisplay)

            ' SortFailureStringsnumber fills FailureReasonNumberToDisplay from the tokens. The
            ' display array is sized to match, and each number goes through CInt to index
            ' ArrayFailReasons. A token that is not a number or is out of range throws, and the
            ' catch reports it.
            ReDim FailReasonStringsToDisplay(UBound(FailureReasonNumberToDisplay))

            Dim NumToken As Integer
            For NumToken = 0 To UBound(FailureReasonNumberToDisplay)
                FailReasonStringsToDisplay(NumToken) = ArrayFailReasons(CInt(FailureReasonNumberToDisplay(NumToken)))
            Next

            'OK show the form on screen
            If ShowForm Then ObjSEERDisplayForms.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption,
                                                                    DisplayFailureFormListBoxHeading, FailReasonStringsToDisplay,
                                                                    strOK)
            ' Releases the display helper after the optional display.
            ObjSEERDisplayForms = Nothing

            'setup a copy of the string to be sent to reports
            ReDim FailReasonStringsForReport(UBound(FailReasonStringsToDisplay))
            ' FailReasonStringsForReport is resized and filled with the same texts in the same
            ' order, so reports list the reasons exactly as displayed.
            Array.Copy(FailReasonStringsToDisplay, FailReasonStringsForReport, FailReasonStringsToDisplay.Length)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
