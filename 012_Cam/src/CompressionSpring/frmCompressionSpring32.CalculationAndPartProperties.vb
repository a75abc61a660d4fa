' Feeds the spring inputs held in CompressionSpring into the clsCompSpringC calculator, writes its
' results back and updates the check box, buttons and result grids. It also decides which input
' rows the guide choices add to the form. The spring parameters are saved to and loaded from the
' active Solid Edge document as a single custom property. Calculate reads the shared
' CompressionSpring object and its Guide, so both must be filled before it is called.
' LetAddRowValues sets the form-level row flags that other code reads when it builds the input
' rows.
Imports PriteRa.clsCompSpringC
Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "GENERAL CONTROLS"

#End Region

#Region "CALCULATION"

    ''' <summary>
    ''' Runs one full calculation. Lengths and diameters are scaled by 1000 on the way in and
    ''' divided by 1000 on the way out, so 0.025 goes in as 25 and a returned 25 comes back as
    ''' 0.025. Stresses returned by the calculator are multiplied by 1000000. Any exception skips
    ''' every step after the failing line and shows only the generic error text.
    ''' </summary>
    Private Sub Calculate()
        'Declare variable
        Dim tobj As New PriteRa.clsCompSpringC
        ' A local structure that is filled field by field below, so the calculator sees one
        ' consistent snapshot of the inputs.
        Dim Inputargs As Struct_CompSpgInputs
        Dim Outputobj As Struct_CompSpgOutPuts
        Try
            ' Cleared on every run so a flag from an earlier calculation does not carry over.
            InfinityResultPresent = False

            'Fill Structure Variable 
            Inputargs.DESIGN_CRITERIA = CompressionSpring.Guide.CompressionDesignCriteria + 1
            ' Each guide enum is shifted by one, so the first choice (0) reaches the calculator as
            ' 1.
            Inputargs.DESIGN_METHOD = CompressionSpring.Guide.CompressionSpringConstraint + 1
            Inputargs.LOADING = CompressionSpring.Guide.CompressionLoading + 1

            ' The wire diameter range passed is the first entry and the entry at index
            ' ArrayWireDiaSize of ArrayWireDia, both scaled by 1000.
            Inputargs.stdChoosen = stdChoosen
            Inputargs.startDia = ArrayWireDia(0) * 1000
            Inputargs.endDia = ArrayWireDia(ArrayWireDiaSize) * 1000


            Inputargs.txtminimumforce = CompressionSpring.Preload
            Inputargs.txtmaximumforce = CompressionSpring.AppliedLoad
            Inputargs.txtmodulus = CompressionSpring.ModulusOfElasticity
            Inputargs.txtfulllength_1 = CompressionSpring.LengthAtAppliedLoad * 1000
            Inputargs.txtprelength_1 = CompressionSpring.LengthAtPreload * 1000
            Inputargs.txtcompression_1 = CompressionSpring.RequiredCompression * 1000
            Inputargs.txtmaterial = CompressionSpring.Material + 1
            Inputargs.txtmindia = CompressionSpring.MinInsideDiameter * 1000
            Inputargs.txtmaxdia = CompressionSpring.MaxOutsideDiameter * 1000
            Inputargs.txtmindfelction = CompressionSpring.MinimumDeflection * 1000
            Inputargs.txtmaxdeflection = CompressionSpring.MaximumDeflection * 1000
            Inputargs.txtmaterial = CompressionSpring.Material
            Inputargs.txtMaterialStrength = CompressionSpring.MaterialTensileStrength
            Inputargs.txtspringIndex = CompressionSpring.SpringIndex

            ' Only BuckleCheckNo turns the check off. Every other guide value sends 1.
            If CompressionSpring.Guide.CompressionBuckleCheck = SEERCompressionGuide.SpringBuckleCheck.BuckleCheckNo Then
                Inputargs.chkbuckle = 0
            Else : Inputargs.chkbuckle = 1
            End If
            Inputargs.cbosafety = CompressionSpring.SaftyFactor
            Inputargs.cbomaterial = CompressionSpring.Material
            Inputargs.cbocoilprocess_1 = CompressionSpring.CoilingProcess
            Inputargs.cboendtype_1 = CompressionSpring.SpringEnds
            Inputargs.cbodirection_1 = CompressionSpring.CoilDirection
            Inputargs.cboFatigue_1 = CompressionSpring.Fatigue
            Inputargs.cboAssemblyInput = CompressionSpring.SelectAssemblyDimensionsInputs
            ' The raw radio button states are passed alongside the one-based diameter input
            ' choice.
            Inputargs.optspringdia_1_1 = optionSpringDiameter_0.Checked
            Inputargs.optspringdia_1_2 = optionSpringDiameter_1.Checked
            Inputargs.optspringdia = CompressionSpring.Guide.CompressionDiameterInputs + 1
            Inputargs.optdeflection_1 = optionDeflection_0.Checked
            Inputargs.optdeflection_2 = optionDeflection_1.Checked

            ' The two spring index options are set as an exclusive pair. MeanDiameter selects the
            ' first, and any other dimension choice, including the locked one, selects the second.
            If CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.MeanDiameter Then
                Inputargs.optspringindex = True
                Inputargs.optspringindex_1 = False
            Else : Inputargs.optspringindex_1 = True
                Inputargs.optspringindex = False
            End If

            Inputargs.txtfreelength = CompressionSpring.UnloadedLength * 1000
            Inputargs.cbowiredia = CompressionSpring.WireDia * 1000
            Inputargs.txtcoils = CompressionSpring.ActiveCoils
            Inputargs.txtod = CompressionSpring.OutsideDiameter * 1000
            Inputargs.txtmd = CompressionSpring.MeanDiameter * 1000
            Inputargs.txtid = CompressionSpring.InsideDiameter * 1000

            'Fill thhe Error Message in Structure
            Inputargs.General_Err = errGeneric
            ' The error texts and the form caption travel inside the input structure, so the
            ' calculator receives them together with the values.
            Inputargs.ProductTitle = Me.Text
            Inputargs.WireDia_Err = errCalculation_1
            Inputargs.Standard_Err = errCalculation_2
            Inputargs.Load_Err = errCalculation_3
            Inputargs.PermissibleStress_Err = errCalculation_4

            'Call Oject's Calculation and Return Structure
            Outputobj = tobj.Advanced_Calculate(Inputargs)
            ' A passing strength check shows the first ArrayDesignCheck text on green and disables
            ' the failure details button. A failing one shows the second text on red and enables
            ' it.
            If (Outputobj.lblstrengthcheck) = True Then
                txtStrengthCheck.Text = ArrayDesignCheck(0)
                txtStrengthCheck.BackColor = System.Drawing.Color.Green
                btnDisplayFailuerForm.Enabled = False
            Else
                txtStrengthCheck.Text = ArrayDesignCheck(1)
                txtStrengthCheck.BackColor = System.Drawing.Color.Red
                ' An empty failure string leaves FailureReasonNumbers at whatever it held before.
                If (Outputobj.FailureString <> "") Then
                    FailureReasonNumbers = Outputobj.FailureString
                End If
                btnDisplayFailuerForm.Enabled = True
            End If

            'Enable disable CreateModel
            If (Outputobj.IsGeometryFailed = True) Then
                ' Model creation is allowed only when the calculator reports that the geometry did
                ' not fail.
                btnCreate.Enabled = False
            ElseIf (Outputobj.IsGeometryFailed = False) Then
                btnCreate.Enabled = True
            End If

            ' Copies the buckle ratio result into the spring's guide flag.
            If Outputobj.lblbuckleratio = False Then
                CompressionSpring.BuckleCheckGuide = SEERCompressionSpring.SpringBuckleCheckGuide.BuckleCheckGuideNo
            Else
                CompressionSpring.BuckleCheckGuide = SEERCompressionSpring.SpringBuckleCheckGuide.BuckleCheckGuideYes
            End If

            ' Derived lengths come back in the calculator's scaled units and are divided by 1000
            ' before they are stored.
            CompressionSpring.SolidLength = Outputobj.lblsolidlength / 1000
            CompressionSpring.PitchOfUnloadedSspring = Outputobj.lblpitch / 1000
            CompressionSpring.SpaceBetweenActiveCoils = Outputobj.lblcoilspace / 1000
            CompressionSpring.DeflectionAtPreload = Outputobj.lblpredeflection / 1000
            CompressionSpring.TotalDeflection = Outputobj.lbltotaldeflection / 1000
            CompressionSpring.SpringConstant = Outputobj.lblspringconstant
            CompressionSpring.WahlsStressFactor = Outputobj.lblwahlsfactor
            ' The stress and strength outputs are multiplied by 1000000 before they are stored.
            CompressionSpring.ShearStressAtPreload = Outputobj.lblprestress * 1000000
            CompressionSpring.ShearStressAtAppliedLoad = Outputobj.lblfullstress * 1000000
            CompressionSpring.TensileStrength = Outputobj.lbltensilestrength * 1000000
            CompressionSpring.PermissibleShearStress = Outputobj.lblshearstress * 1000000
            'Result
            CompressionSpring.UnloadedLengthResult = Outputobj.txtfreelength / 1000
            ' The result properties are written separately from the inputs, so the user's entered
            ' values stay unchanged.
            CompressionSpring.WireDiaResult = Outputobj.cbowiredia / 1000
            CompressionSpring.MeanDiameterResult = Outputobj.txtmd / 1000
            CompressionSpring.OutsideDiameterResult = Outputobj.txtod / 1000
            CompressionSpring.InsideDiameterResult = Outputobj.txtid / 1000
            CompressionSpring.SpringIndexResult = Outputobj.txtspringIndex
            CompressionSpring.ActiveCoilsResult = Outputobj.lblactivecoils
            CompressionSpring.RequiredCompressionResult = Outputobj.txtcompression_1 / 1000
            CompressionSpring.LengthAtPreloadResult = Outputobj.txtprelength_1 / 1000

            CompressionSpring.LengthAtAppliedLoadResult = Outputobj.txtfulllength_1 / 1000
            CompressionSpring.PreloadResult = Outputobj.txtminimumforce
            CompressionSpring.AppliedLoadResult = Outputobj.txtmaximumforce
            ' These grid builders run only after every result has been stored, and only if nothing
            ' above threw.
            buildSELResultDimensions()
            buildSELStrengths()

        Catch ex As Exception
            ' All failures share this one message, so the cause of the exception is not shown.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            'Set variables to nothing
            Inputargs = Nothing
            ' The locals are released here whether the calculation succeeded or not.
            Outputobj = Nothing
            tobj = Nothing
        End Try
    End Sub

#End Region

#Region "DIDESEQUENCES OPTIONS"
    ''' <summary>
    ''' Turns the current guide choices into AddRow or DoNotAddRow flags that decide which input
    ''' rows are shown. The blocks must stay in this order. The design criteria block can force the
    ''' spring constraint to LockedSpringConstraint, and later blocks read that constraint. A guide
    ''' value that matches no branch leaves the flags it would set at their earlier values.
    ''' </summary>
    Private Sub LetAddRowValues()
        If CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.StaticLoading Then
            ' Static loading drops the fatigue row and fatigue loading adds it.
            FatigueFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.FatigueLoading Then
            FatigueFlag = AddRowAsPerGuide.AddRow
        End If

        ' Dimension design asks for assembly, preload and load rows and hides the wire, free
        ' length and coil rows.
        If CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringDimensions Then
            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow
            PreloadFlag = AddRowAsPerGuide.AddRow
            AppliedLoadFlag = AddRowAsPerGuide.AddRow
            WireDiaFlag = AddRowAsPerGuide.DoNotAddRow
            UnloadedLengthFlag = AddRowAsPerGuide.DoNotAddRow
            ActiveCoilFlag = AddRowAsPerGuide.DoNotAddRow
            ' Each criteria branch resets this to 0. The constraint block may later set it to 1.
            ArrayAssemblyDimensionFlag = 0
        ElseIf CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringTesting Then
            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow
            PreloadFlag = AddRowAsPerGuide.AddRow
            AppliedLoadFlag = AddRowAsPerGuide.AddRow
            WireDiaFlag = AddRowAsPerGuide.AddRow
            UnloadedLengthFlag = AddRowAsPerGuide.AddRow
            ' Spring testing changes the shared guide itself, not just a flag, so the constraint
            ' block below always takes the locked branch for this criteria.
            CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint
            ActiveCoilFlag = AddRowAsPerGuide.AddRow
            ArrayAssemblyDimensionFlag = 0
        ElseIf CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.ForceAnalysis Then
            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow
            PreloadFlag = AddRowAsPerGuide.DoNotAddRow
            AppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow
            WireDiaFlag = AddRowAsPerGuide.AddRow
            UnloadedLengthFlag = AddRowAsPerGuide.AddRow
            ' Force analysis also locks the constraint, which keeps the diameter and deflection
            ' constraint frames disabled.
            CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint
            ActiveCoilFlag = AddRowAsPerGuide.AddRow
            ArrayAssemblyDimensionFlag = 0
        End If

        If CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.MeanDiameter Then
            ' Only FindMeanDiameter adds the spring index row.
            SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindMeanDiameter Then
            SpringIndexFlag = AddRowAsPerGuide.AddRow
        ElseIf CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.LockedSpringDimensions Then
            SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow
        End If

        ' Under dimension design the diameter row depends on the constraint. Only the Deflection
        ' constraint shows one. Under the other criteria it depends on the MeanDiameter dimension
        ' choice instead.
        If CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringDimensions Then
            If CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.Deflection Then
                ' Exactly one of the three diameter rows is added, matching the chosen diameter
                ' input. The locked choice adds none.
                If CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OutsideDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.AddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.MeanDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.AddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.InsideDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.AddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                End If
            Else
                OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            End If
        Else
            If CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.MeanDiameter Then
                If CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OutsideDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.AddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.MeanDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.AddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.InsideDiameter Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.AddRow
                ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs Then
                    OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                End If
            Else
                OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            End If
        End If

        ' Enables at most one constraint frame and picks the matching min or max rows. For
        ' example, the Deflection constraint with optionDeflection_0 checked adds the minimum
        ' deflection row and sets ArrayAssemblyDimensionFlag to 1.
        If CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LoadDeflection Then
            frmdiameterConstraints.Enabled = False
            frmDefelctionConstraints.Enabled = False
            MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            ArrayAssemblyDimensionFlag = 0
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.SpringDiameter Then
            frmdiameterConstraints.Enabled = True
            frmDefelctionConstraints.Enabled = False
            MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

            ' Only one diameter limit row is added. The first radio button picks the minimum
            ' inside diameter, and anything else picks the maximum outside diameter.
            If optionSpringDiameter_0.Checked = True Then
                MinInsideDiameterFlag = AddRowAsPerGuide.AddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            Else
                MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.AddRow
            End If
            ArrayAssemblyDimensionFlag = 0
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.Deflection Then
            frmdiameterConstraints.Enabled = False
            frmDefelctionConstraints.Enabled = True
            If optionDeflection_0.Checked = True Then
                MinimumDeflectionFlag = AddRowAsPerGuide.AddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            Else
                MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.AddRow
            End If
            MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            ' The assembly block below usually sets this flag again, and whenever it does, its
            ' value wins.
            RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
            ArrayAssemblyDimensionFlag = 1
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint Then
            frmdiameterConstraints.Enabled = False
            frmDefelctionConstraints.Enabled = False

            MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
        End If

        ' When assembly inputs are hidden, all three length and compression rows are hidden too.
        If AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow Then
            LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow
            LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow
            RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
        Else
            If CompressionSpring.SelectAssemblyDimensionsInputs = SEERCompressionSpring.SpringAssemblyDimension.LengthAppliedLoad Then
                LengthAtAppliedLoadFlag = AddRowAsPerGuide.AddRow
                LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow
                ' The required compression row is added only when the constraint is not
                ' Deflection. For example, a Deflection constraint with LengthAppliedLoad gives
                ' the applied load length row alone.
                If ArrayAssemblyDimensionFlag = 0 Then
                    RequiredCompressionFlag = AddRowAsPerGuide.AddRow
                Else
                    RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
                End If
            ElseIf CompressionSpring.SelectAssemblyDimensionsInputs = SEERCompressionSpring.SpringAssemblyDimension.LengthPreload Then
                LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow
                LengthAtPreloadFlag = AddRowAsPerGuide.AddRow
                If ArrayAssemblyDimensionFlag = 0 Then
                    RequiredCompressionFlag = AddRowAsPerGuide.AddRow
                Else
                    RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
                End If
            ElseIf CompressionSpring.SelectAssemblyDimensionsInputs = SEERCompressionSpring.SpringAssemblyDimension.SpringDeflection Then
                ' Entering the deflection directly adds both length rows, but under a Deflection
                ' constraint only the applied load length row is added.
                If ArrayAssemblyDimensionFlag = 0 Then
                    LengthAtAppliedLoadFlag = AddRowAsPerGuide.AddRow
                    LengthAtPreloadFlag = AddRowAsPerGuide.AddRow
                    RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
                Else
                    LengthAtAppliedLoadFlag = AddRowAsPerGuide.AddRow
                    LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow
                    RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow
                End If
            End If
        End If
    End Sub

#End Region

#Region "LET GET PROPERTIES"
    ''' <summary>
    ''' Attaches to an already running Solid Edge instance. It adds to the fourth property
    ''' collection of the active document a SEER_Parameters entry holding the string built by
    ''' Concat_Data. It raises an error if Solid Edge is not running, because nothing here catches
    ''' it.
    ''' </summary>
    Public Sub Let_SEProperties()
        CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data())
    End Sub
    ''' <summary>
    ''' Loads saved parameters from the part that is currently selected in Solid Edge and hands the
    ''' stored string to Seperate_Data.
    ''' </summary>
    Public Sub Get_SEProperties()
        ' The property value is read as an object and converted to a string before parsing.
        Dim sSave As Object
        Dim oSelect As SolidEdge.Framework.Interop.SelectSet
        Dim vSavedData As String

        Try
            ' Attaches to the running Solid Edge instance and takes the selection set of its
            ' active document.
            oSelect = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).SelectSet
            ' Returns silently unless exactly one object is selected and it is a part occurrence.
            ' In that case loadStatus is left unchanged.
            If (oSelect.Count <> 1) OrElse (oSelect.Item(1).Type <> SolidEdge.Constant.Interop.ObjectType.igPart) Then Exit Sub
            ' Reads SEER_Parameters from the Custom properties of the document behind the selected
            ' occurrence.
            sSave = oSelect.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value
            vSavedData = sSave
            Seperate_Data(vSavedData)
        Catch ex As Exception
            ' Any failure, including a missing property or no running Solid Edge, is reported only
            ' by setting loadStatus to 2.
            loadStatus = 2

        Finally
        End Try
    End Sub
#End Region

End Class
End Namespace
