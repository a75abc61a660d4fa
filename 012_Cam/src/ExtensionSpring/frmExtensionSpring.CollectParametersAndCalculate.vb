' Handles edits made in the general-parameter grid and runs the extension spring calculation.
' CollectSELGeneralParameters reads the edited cell from SELGeneralParameters and uses the row's
' item value to pick which ExtensionSpring field to update. Length text is parsed through the
' active Solid Edge document's units and written back to the grid in its formatted form, while
' some rows rebuild the dependent grids instead. Calculate copies ExtensionSpring values and the
' form's checkbox and option states into the input structure of clsTensSpringC and calls
' Advanced_Calculate. It then sets the strength-check display and the Create button, and stores
' the results back on ExtensionSpring before rebuilding the result and strength grids.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports System.Drawing
Imports SEERModel

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"


    'Strength check status

    'Failure reason number

#End Region

#Region "SEL Form Methods"

    '**********************************************************************
    '*
    '*     SUB:    CollectSELGeneralParameters
    '*
    '*   LOGIC:    Reads the edited general parameter and stores it
    '*
    '**********************************************************************
    Private Sub CollectSELGeneralParameters(ByVal hItem As Object, ByVal hColumn As Object)

        ' Any failing step, such as GetObject finding no running Solid Edge instance or text that
        ' ParseUnit cannot read, is skipped, and execution continues with the next statement.
        On Error Resume Next

        ' ColumnValue receives the row's item number, which selects the parameter case below, and
        ' it is passed back unchanged on SetItem so the row keeps its identity.
        Dim ColumnValue As Object
        Dim ColumnString1 As Object
        Dim ColumnString2 As Object
        Dim DataType As Object
        ' Index receives the selected entry for list-type cells and is read by the list rows (3,
        ' 6, 7, 8 and 9).
        Dim Index As Object

        Dim SolidEdgeApplication As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        'get SE application object
        SolidEdgeApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        'get the active SE document
        SolidEdgeDocument = CType(SolidEdgeApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        SELGeneralParameters.SingleRowSelection = True

        ' GetItem fills DataType, ColumnString1 (the cell text), ColumnValue and Index through
        ' their positions in the argument list, so the order of these arguments must not change.
        SELGeneralParameters.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, DataType, Nothing, ColumnString1, Nothing, ColumnValue, Nothing, Nothing, Nothing, Nothing, Nothing, Index)

        ' The item value is converted to text and then to an integer, so a row whose value is 4
        ' updates MinimumDeflection.
        Select Case Convert.ToInt32(Convert.ToString(ColumnValue))

            Case 1
                ' ParseUnit turns the typed text into the document's internal length value.
                ' FormatUnit turns that value back into text with LengthPrecision decimals, and
                ' SetItem replaces the cell text so the grid shows the normalized entry.
                ExtensionSpring.MinInsideDiameter = SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnString1))
                ColumnString2 = SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MinInsideDiameter, ExtensionSpring.UOM.LengthPrecision)
                SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, ColumnString2, 0, 0, "", 0, 0, 0, 0, ColumnValue)

            Case 2
                ExtensionSpring.MaxOutsideDiameter = SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnString1))
                ColumnString2 = SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MaxOutsideDiameter, ExtensionSpring.UOM.LengthPrecision)
                SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, ColumnString2, 0, 0, "", 0, 0, 0, 0, ColumnValue)

            Case 3
                ' The assembly-dimension choice changes which rows exist, so the row values are
                ' set first and then both the input and result dimension grids are rebuilt in that
                ' order.
                ExtensionSpring.SelectAssemblyDimensionsInputs = Val(Index)
                LetAddRowValues()
                buildSELInputDimensions()
                buildSELResultDimensions()

            Case 4
                ExtensionSpring.MinimumDeflection = SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnString1))
                ColumnString2 = SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MinimumDeflection, ExtensionSpring.UOM.LengthPrecision)
                SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, ColumnString2, 0, 0, "", 0, 0, 0, 0, ColumnValue)

            Case 5
                ExtensionSpring.MaximumDeflection = SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnString1))
                ColumnString2 = SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MaximumDeflection, ExtensionSpring.UOM.LengthPrecision)
                SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, ColumnString2, 0, 0, "", 0, 0, 0, 0, ColumnValue)

            Case 6
                ' The safety factor is taken from the element of ColumnString1 at Index and passed
                ' to Get_ValidLocalValue along with the current value.
                ExtensionSpring.SaftyFactor = regionalObj.Get_ValidLocalValue(CStr(ExtensionSpring.SaftyFactor), CStr(ColumnString1(Index)), "")

            Case 7
                ' Coil direction, coiling process and hook type store the list index itself,
                ' converted with Val, rather than the displayed text.
                ExtensionSpring.CoilDirection = Val(Index)

            Case 8
                ExtensionSpring.CoilingProcess = Val(Index)

            Case 9
                ExtensionSpring.HookType = Val(Index)

            Case 10
                ' The hook height factor text is first converted to a Double and then back to a
                ' string before being validated against the current value.
                ExtensionSpring.HookHeightFactor = regionalObj.Get_ValidLocalValue(CStr(ExtensionSpring.HookHeightFactor), CStr(Convert.ToDouble(Convert.ToString(ColumnString1))), "")

            Case 11
                ' Hook height follows the same parse, reformat and write-back sequence as the
                ' other length rows.
                ExtensionSpring.HookHeight = SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnString1))
                ColumnString2 = SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.HookHeight, ExtensionSpring.UOM.LengthPrecision)
                SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, ColumnString2, 0, 0, "", 0, 0, 0, 0, ColumnValue)

        End Select

        ' Releases the Solid Edge references and clears the late-bound cell values before the
        ' method returns.
        SolidEdgeApplication = Nothing
        SolidEdgeDocument = Nothing
        ColumnString2 = Nothing
        ColumnString1 = Nothing
        Index = Nothing
        DataType = Nothing
        ColumnValue = Nothing

    End Sub

    '**********************************************************************
    '*
    '*     Calculates the extension spring
    '*
    '*   LOGIC:    Runs the tension spring calculation and stores the results
    '*
    '**********************************************************************
    Private Sub Calculate()

        ' objcls performs the spring computation and receives all inputs through one structure,
        ' returning all results through another.
        Dim objcls As New PriteRa.clsTensSpringC

        'creating new instance of strcut
        Dim objInput As New PriteRa.clsTensSpringC.Struct_TensSpgInputs
        'creating new instance of strcut
        Dim objOutput As New PriteRa.clsTensSpringC.Struct_TensSpgOutputs

        objInput.stdChoosen = stdChoosen

        ' The selection is zero-based on the form, so 0 is sent as 1. G_DAD is assigned again
        ' further down from the deflection checkbox.
        objInput.G_IAD = ExtensionSpring.SelectAssemblyDimensionsInputs + 1

        objInput.G_DAD = ExtensionSpring.SelectAssemblyDimensionsInputs + 1


        ' Design methods 1 and 2 take G_DSD from the diameter constraint controls. Methods 3 and 4
        ' take it from the deflection constraint controls. In both cases an unchecked box gives 1,
        ' and the first or second option button gives 2 or 3. If a box is checked with neither
        ' option selected, G_DSD is not assigned here.
        If ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method1 Or _
            ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method2 Then

            If chkDiamterCostraints.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                objInput.G_DSD = 1
            ElseIf chkDiamterCostraints.CheckState = System.Windows.Forms.CheckState.Checked And optionSpringDiameter_0.Checked = True Then
                objInput.G_DSD = 2
            ElseIf chkDiamterCostraints.CheckState = System.Windows.Forms.CheckState.Checked And optionSpringDiameter_1.Checked = True Then
                objInput.G_DSD = 3
            End If

        ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3 Or _
        ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4 Then

            If chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                objInput.G_DSD = 1
            ElseIf chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Checked And optionDeflection_0.Checked = True Then
                objInput.G_DSD = 2
            ElseIf chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Checked And optionDeflection_1.Checked = True Then
                objInput.G_DSD = 3
            End If

        End If

        ' The final G_DAD is 0 when deflection constraints are unchecked and 1 otherwise,
        ' replacing the value set from SelectAssemblyDimensionsInputs.
        If chkDeflectionConstraints.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            objInput.G_DAD = 0
        Else
            objInput.G_DAD = 1
        End If


        ' Each zero-based guide selection is shifted to a one-based code before it is passed on.
        ' For example, a design criteria value of 2 is sent as 3.
        objInput.G_SSC = ExtensionSpring.Guide.ExtensionDesignCriteria + 1
        objInput.G_DT = ExtensionSpring.Guide.ExtensionDesignMethod + 1
        objInput.G_SI = ExtensionSpring.Guide.ExtensionSpringDimensions + 1
        objInput.G_ST = ExtensionSpring.Guide.ExtensionSpringCondition + 1
        objInput.G_SL = ExtensionSpring.Guide.ExtensionOutParameters + 1
        objInput.G_DI = ExtensionSpring.Guide.ExtensionDiameterInputs + 1

        ' The wire diameter search range runs from the first element of ArrayWireDia to the
        ' element at ArrayWireDiaSize, each multiplied by 1000. For example, 0.0005 is sent as
        ' 0.5.
        objInput.startDia = ArrayWireDia(0) * 1000 ' inputing in mm
        objInput.endDia = ArrayWireDia(ArrayWireDiaSize) * 1000  ' inputing in mm

        ' Forces, modulus, safety factor, material, spring index, coil count and the list indexes
        ' are passed unscaled. Only the length values are multiplied by 1000.
        objInput.txtminimumforce = ExtensionSpring.MinimumForce
        objInput.txtmaximumforce = ExtensionSpring.MaximumForce
        objInput.txtmodulus = ExtensionSpring.ModulusOfElasticity
        objInput.cbosafety = ExtensionSpring.SaftyFactor
        objInput.txtmaterial = ExtensionSpring.Material
        objInput.cbomaterial = ExtensionSpring.Material
        objInput.txtprelength = ExtensionSpring.LengthAtPreload * 1000
        objInput.txtWorkStrk = ExtensionSpring.WorkingDeflection * 1000
        objInput.txtfulllength = ExtensionSpring.LengthAtAppliedLoad * 1000
        objInput.Guide_txtmininsidedia = ExtensionSpring.MinInsideDiameter * 1000
        objInput.Guide_txtmaxouterdia = ExtensionSpring.MaxOutsideDiameter * 1000
        objInput.txtod = ExtensionSpring.OutsideDiameter * 1000
        objInput.txtmd = ExtensionSpring.MeanDiameter * 1000
        objInput.txtid = ExtensionSpring.InsideDiameter * 1000
        objInput.cbowiredia = ExtensionSpring.WireDia * 1000
        objInput.txtfreelength = ExtensionSpring.Freelength * 1000
        objInput.txtHookH = ExtensionSpring.HookHeight * 1000
        objInput.txtspringindex = ExtensionSpring.SpringIndex
        objInput.txtTotCoils = ExtensionSpring.TotalCoils
        objInput.cbocoilprocess_1 = ExtensionSpring.CoilingProcess
        objInput.Reduction_InitialTension = ReduceInitialTension
        objInput.cboHookTypeListIndex = ExtensionSpring.HookType
        objInput.txtMaterialStrength = ExtensionSpring.MaterialTorsionalStress
        objInput.txtminDeflection = ExtensionSpring.MinimumDeflection * 1000
        objInput.txtmaxDeflection = ExtensionSpring.MaximumDeflection * 1000

        ' The form's error message texts and its title are handed to the calculation so that it
        ' can report problems with them.
        objInput.General_Err = errGeneric
        objInput.WireDia_Err = errCalculation_1
        objInput.Standard_Err = errCalculation_2
        objInput.Load_Err = errCalculation_3
        objInput.PermissibleStress_Err = errCalculation_4
        objInput.ProductTitle = Me.Text

        'calculating and getting the return value
        objOutput = objcls.Advanced_Calculate(objInput)


        ' When the check passes, the first strength text is shown on green, the failure-details
        ' button is disabled and the stored reasons are cleared. When it fails, the second text is
        ' shown on red and the details button is enabled. The stored reasons are replaced only if
        ' FailureString is non-empty; otherwise the earlier value is kept.
        If objOutput.lblSprChkRes = True Then
            txtStrengthCheck.Text = ArrayStrengthCheck(0)
            txtStrengthCheck.BackColor = Color.Green
            btnDisplayFailuerForm.Enabled = False
            FailureReasonNumbers = ""
        ElseIf objOutput.lblSprChkRes = False Then
            txtStrengthCheck.Text = ArrayStrengthCheck(1)
            txtStrengthCheck.BackColor = Color.Red

            If objOutput.FailureString <> "" Then
                FailureReasonNumbers = objOutput.FailureString
            End If
            btnDisplayFailuerForm.Enabled = True
        End If

        'if the geometry fails then disable the create spring
        If objOutput.IsGeometryFail = True Then
            ' Create stays disabled for as long as the last calculation reports a geometry
            ' failure.
            btnCreate.Enabled = False
        ElseIf objOutput.IsGeometryFail = False Then
            btnCreate.Enabled = True
        End If

        ' Results come back in the calculation's units. Lengths are divided by 1000, so a txtod of
        ' 12.5 is stored as 0.0125, and stresses are multiplied by 10^6, so 500 becomes 5.0E8.
        ' Factors, counts, forces and the spring constant are copied as they are.
        ExtensionSpring.HookTypeResult = objOutput.cboHookType
        ExtensionSpring.WireDiaResult = objOutput.cbowiredia / 1000
        ExtensionSpring.FreelengthResult = objOutput.txtfreelength / 1000
        ExtensionSpring.OutsideDiameterResult = objOutput.txtod / 1000
        ExtensionSpring.MeanDiameterResult = objOutput.txtmd / 1000
        ExtensionSpring.InsideDiameterResult = objOutput.txtid / 1000
        ExtensionSpring.SpringIndexResult = objOutput.txtspringindex
        ExtensionSpring.TotalCoilsResult = objOutput.txtTotCoils
        ExtensionSpring.HookHeightResult = objOutput.txtHookH / 1000
        ExtensionSpring.HookHeightFactorResult = objOutput.txtHookHF
        ExtensionSpring.LengthAtAppliedLoadResult = objOutput.txtfulllength / 1000
        ExtensionSpring.TheoreticThreadPitch = objOutput.txtTheThrPitch / 1000
        ExtensionSpring.WahlCorrectionFactor = objOutput.lblWCorFact
        ExtensionSpring.SpringConstant = objOutput.lblSprConst
        ExtensionSpring.LengthOfCoiledPart = objOutput.lblLenCoiledPart / 1000
        ExtensionSpring.PreloadedDeflection = objOutput.lblPreSprDefl / 1000
        ExtensionSpring.TotalDeflection = objOutput.lblTotSprDefl / 1000
        ExtensionSpring.PreloadStress = objOutput.lblPreLoadStress * (10 ^ 6)
        ExtensionSpring.FullLoadStress = objOutput.lblFullLoadStr * (10 ^ 6)
        ExtensionSpring.AllowableTorsionalStress = objOutput.txtAllTS * (10 ^ 6)
        ExtensionSpring.InitialTension = objOutput.txtIniTension * (10 ^ 6)
        ExtensionSpring.FreeStateStress = objOutput.txtFrStateStr * (10 ^ 6)
        ExtensionSpring.LengthAtPreloadResult = objOutput.txtprelength / 1000
        ExtensionSpring.WorkingDeflectionResult = objOutput.txtWorkStrk / 1000
        ExtensionSpring.MinimumForceResult = objOutput.txtminimumforce
        ExtensionSpring.MaximumForceResult = objOutput.txtmaximumforce

        ' The grids are rebuilt only after every result field above has been assigned, with the
        ' dimensions grid first and the strengths grid second.
        buildSELResultDimensions()

        buildSELStrengths()

    End Sub

#End Region

End Class
End Namespace
