' Turns the options held in ExtensionSpring.Guide into AddRowAsPerGuide flags that mark which
' input rows to add, and sets the enabled and checked state of the diameter and deflection
' constraint controls to match. It also stores and reloads a parameter string on a Solid Edge
' document. LetAddRowValues runs its decision blocks in a fixed order, and later blocks overwrite
' flags set by earlier ones, so a flag such as HookTypeFlag ends with the value from the last
' block that assigns it. The assembly-length flags are derived last, from
' AssemblyDimensionsInputsFlag and ExtensionSpring.SelectAssemblyDimensionsInputs.
' Let_SEProperties writes the string from Concat_Data as a property named SEER_Parameters, and
' Get_SEProperties reads the SEER_Parameters custom property of one selected part, hands it to
' Seperate_Data, and records a failure in loadStatus.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

    '####################################################
    '> Setting Design Parameter flags as per Design guide
    '####################################################
    Private Sub LetAddRowValues()

        ' At most one of the three diameter rows is switched on, matching the single diameter form
        ' the guide asks for. Any other DiameterInputs value falls to the Else branch, which adds
        ' none of them.
        If ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.OutsideDiameter Then
            OutsideDiameterFlag = AddRowAsPerGuide.AddRow
            MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.MeanDiameter Then
            OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MeanDiameterFlag = AddRowAsPerGuide.AddRow
            InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.InsideDiameter Then
            OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            InsideDiameterFlag = AddRowAsPerGuide.AddRow
        Else
            OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
        End If

        ' The AssemblyDimensions criterion only sets AssemblyDimensionsInputsFlag here. Its force,
        ' deflection, hook and wire rows come from the design-method block further down. If the
        ' criterion matches none of the three values, the flags in this block keep whatever they
        ' held before this call.
        If ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.AssemblyDimensions Then
            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow
        ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting Then

            ' For spring testing, both constraint check boxes are unchecked (CheckState 0) and
            ' disabled together with their option buttons. The user cannot then pick a diameter or
            ' deflection bound that the flags below would ignore.
            chkDiamterCostraints.Enabled = False
            chkDiamterCostraints.CheckState = 0
            optionSpringDiameter_0.Enabled = False
            optionSpringDiameter_1.Enabled = False

            chkDeflectionConstraints.Enabled = False
            optionDeflection_0.Enabled = False
            optionDeflection_1.Enabled = False
            chkDeflectionConstraints.CheckState = 0

            MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

            MinimumForceFlag = AddRowAsPerGuide.AddRow
            MaximumForceFlag = AddRowAsPerGuide.AddRow

            ' This value can be overwritten by the OutParameters block below. For example, with
            ' the HookSize out-parameter, HookTypeFlag ends as DoNotAddRow even though it is set
            ' to AddRow here.
            HookTypeFlag = AddRowAsPerGuide.AddRow

            WireDiaFlag = AddRowAsPerGuide.AddRow

            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis Then

            ' Force analysis locks the same constraint controls as spring testing. It differs by
            ' dropping both force rows and adding the assembly-dimension inputs instead.
            chkDiamterCostraints.Enabled = False
            optionSpringDiameter_0.Enabled = False
            optionSpringDiameter_1.Enabled = False
            chkDiamterCostraints.CheckState = 0

            chkDeflectionConstraints.Enabled = False
            optionDeflection_0.Enabled = False
            optionDeflection_1.Enabled = False
            chkDeflectionConstraints.CheckState = 0

            MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
            MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

            MinimumForceFlag = AddRowAsPerGuide.DoNotAddRow
            MaximumForceFlag = AddRowAsPerGuide.DoNotAddRow
            HookTypeFlag = AddRowAsPerGuide.AddRow

            WireDiaFlag = AddRowAsPerGuide.AddRow
            AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow

        End If

        ' Only FindMeanDiameter adds the spring index row. A SpringDimensions value outside these
        ' three leaves SpringIndexFlag unchanged from its earlier value.
        If ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.UnknownDimensions Then
            SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindMeanDiameter Then
            SpringIndexFlag = AddRowAsPerGuide.AddRow
        ElseIf ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.LockedSpringDimensions Then
            SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow
        End If

        ' Each out-parameter choice removes the rows for the quantity to be solved. TotalNoCoils
        ' drops the total-coils row, and HookSize drops the hook type and hook height rows.
        ' UnknownOutParameters drops only free length, and LockedOutParameters drops all four.
        If ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.UnknownOutParameters Then
            FreelengthFlag = AddRowAsPerGuide.DoNotAddRow
            TotalCoilsFlag = AddRowAsPerGuide.AddRow
            HookTypeFlag = AddRowAsPerGuide.AddRow
            HookHeightFlag = AddRowAsPerGuide.AddRow
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.TotalNoCoils Then
            FreelengthFlag = AddRowAsPerGuide.AddRow
            TotalCoilsFlag = AddRowAsPerGuide.DoNotAddRow
            HookTypeFlag = AddRowAsPerGuide.AddRow
            HookHeightFlag = AddRowAsPerGuide.AddRow
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.HookSize Then
            FreelengthFlag = AddRowAsPerGuide.AddRow
            TotalCoilsFlag = AddRowAsPerGuide.AddRow
            HookTypeFlag = AddRowAsPerGuide.DoNotAddRow
            HookHeightFlag = AddRowAsPerGuide.DoNotAddRow
        ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.LockedOutParameters Then
            FreelengthFlag = AddRowAsPerGuide.DoNotAddRow
            TotalCoilsFlag = AddRowAsPerGuide.DoNotAddRow
            HookTypeFlag = AddRowAsPerGuide.DoNotAddRow
            HookHeightFlag = AddRowAsPerGuide.DoNotAddRow
        End If

        ' The design method is consulted only under the AssemblyDimensions criterion. It runs
        ' after the OutParameters block, so its HookTypeFlag assignments take precedence. For
        ' example, UnknownDesign always ends with no hook-type row, whatever out-parameter was
        ' chosen.
        If ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.AssemblyDimensions Then
            If ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.UnknownDesign Then

                ' The diameter constraint check box is offered here. Its checked state (CheckState
                ' 1) then decides whether a diameter bound row is added at all.
                chkDiamterCostraints.Enabled = True
                If chkDiamterCostraints.CheckState = 1 Then

                    ' Option 0 selects a minimum inside diameter bound, and any other choice
                    ' selects a maximum outside diameter bound. Exactly one of the two rows is
                    ' added while the constraint is checked.
                    If (optionSpringDiameter_0.Checked = True) Then
                        MinInsideDiameterFlag = AddRowAsPerGuide.AddRow
                        MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    Else
                        MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                        MaxOutsideDiameterFlag = AddRowAsPerGuide.AddRow
                    End If

                    optionSpringDiameter_0.Enabled = True
                    optionSpringDiameter_1.Enabled = True

                Else
                    MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow

                    optionSpringDiameter_0.Enabled = False
                    optionSpringDiameter_1.Enabled = False

                End If

                ' Deflection constraints are not available for UnknownDesign or Method2, so that
                ' check box is cleared and disabled and both deflection rows are excluded.
                chkDeflectionConstraints.Enabled = False
                optionDeflection_0.Enabled = False
                optionDeflection_1.Enabled = False
                chkDeflectionConstraints.CheckState = 0

                MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumForceFlag = AddRowAsPerGuide.AddRow
                MaximumForceFlag = AddRowAsPerGuide.AddRow

                HookTypeFlag = AddRowAsPerGuide.DoNotAddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method2 Then
                ' Method2 repeats the UnknownDesign diameter handling. The only difference is that
                ' it adds the hook-type row.
                chkDiamterCostraints.Enabled = True
                If chkDiamterCostraints.CheckState = 1 Then

                    If (optionSpringDiameter_0.Checked = True) Then
                        MinInsideDiameterFlag = AddRowAsPerGuide.AddRow
                        MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    Else
                        MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                        MaxOutsideDiameterFlag = AddRowAsPerGuide.AddRow
                    End If

                    optionSpringDiameter_0.Enabled = True
                    optionSpringDiameter_1.Enabled = True

                Else
                    MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                    MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow

                    optionSpringDiameter_0.Enabled = False
                    optionSpringDiameter_1.Enabled = False
                End If

                chkDeflectionConstraints.Enabled = False
                optionDeflection_0.Enabled = False
                optionDeflection_1.Enabled = False
                chkDeflectionConstraints.CheckState = 0

                MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumForceFlag = AddRowAsPerGuide.AddRow
                MaximumForceFlag = AddRowAsPerGuide.AddRow

                HookTypeFlag = AddRowAsPerGuide.AddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3 Then

                ' Method3 and Method4 swap the constraint roles. The diameter constraint is locked
                ' off, and the deflection constraint check box becomes the one the user can set.
                chkDiamterCostraints.Enabled = False
                optionSpringDiameter_0.Enabled = False
                optionSpringDiameter_1.Enabled = False
                chkDiamterCostraints.CheckState = 0

                MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow

                chkDeflectionConstraints.Enabled = True
                ' With the deflection constraint checked, option 0 adds a minimum deflection row,
                ' and the other option adds a maximum deflection row.
                If chkDeflectionConstraints.CheckState = 1 Then

                    If (optionDeflection_0.Checked = True) Then
                        MinimumDeflectionFlag = AddRowAsPerGuide.AddRow
                        MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                    Else
                        MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                        MaximumDeflectionFlag = AddRowAsPerGuide.AddRow
                        AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow

                        optionDeflection_0.Enabled = False
                        optionDeflection_1.Enabled = False
                    End If
                    AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow
                    optionDeflection_0.Enabled = True
                    optionDeflection_1.Enabled = True
                Else
                    MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                    MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                End If

                MinimumForceFlag = AddRowAsPerGuide.AddRow
                MaximumForceFlag = AddRowAsPerGuide.AddRow

                HookTypeFlag = AddRowAsPerGuide.DoNotAddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4 Then

                chkDiamterCostraints.Enabled = False
                optionSpringDiameter_0.Enabled = False
                optionSpringDiameter_1.Enabled = False
                chkDiamterCostraints.CheckState = 0

                MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow


                ' In Method4, a deflection bound and the assembly-dimension inputs exclude each
                ' other. Checking the constraint adds one deflection row and suppresses the
                ' assembly rows. Leaving it unchecked adds the assembly rows and disables the
                ' deflection options.
                chkDeflectionConstraints.Enabled = True
                If chkDeflectionConstraints.CheckState = 1 Then

                    If (optionDeflection_0.Checked = True) Then
                        MinimumDeflectionFlag = AddRowAsPerGuide.AddRow
                        MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                    Else
                        MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                        MaximumDeflectionFlag = AddRowAsPerGuide.AddRow
                    End If

                    AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow

                    optionDeflection_0.Enabled = True
                    optionDeflection_1.Enabled = True
                Else
                    MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                    MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                    AssemblyDimensionsInputsFlag = AddRowAsPerGuide.AddRow

                    optionDeflection_0.Enabled = False
                    optionDeflection_1.Enabled = False

                End If

                MinimumForceFlag = AddRowAsPerGuide.AddRow
                MaximumForceFlag = AddRowAsPerGuide.AddRow

                HookTypeFlag = AddRowAsPerGuide.AddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method5 Then

                ' Method5 locks both constraint groups. It adds only the maximum force row of the
                ' two force rows, plus the hook-type row.
                chkDiamterCostraints.Enabled = False
                optionSpringDiameter_0.Enabled = False
                optionSpringDiameter_1.Enabled = False
                chkDiamterCostraints.CheckState = 0


                chkDeflectionConstraints.Enabled = False
                optionDeflection_0.Enabled = False
                optionDeflection_1.Enabled = False
                chkDeflectionConstraints.CheckState = 0

                MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumForceFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumForceFlag = AddRowAsPerGuide.AddRow

                HookTypeFlag = AddRowAsPerGuide.AddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.LockedDesignMethod Then

                ' A locked design method clears the bound, force and wire rows but leaves the
                ' controls and HookTypeFlag as they are. AssemblyDimensionsInputsFlag keeps the
                ' AddRow it received under this criterion.
                MinInsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow
                MaxOutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumDeflectionFlag = AddRowAsPerGuide.DoNotAddRow

                MinimumForceFlag = AddRowAsPerGuide.DoNotAddRow
                MaximumForceFlag = AddRowAsPerGuide.DoNotAddRow

                WireDiaFlag = AddRowAsPerGuide.DoNotAddRow

            End If
        End If

        ' This block must stay last because it reads the final AssemblyDimensionsInputsFlag. When
        ' assembly inputs are off, all three assembly-length rows are off.
        If AssemblyDimensionsInputsFlag = AddRowAsPerGuide.DoNotAddRow Then

            LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow
            LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow
            WorkingDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
        Else

            ' Two of the three quantities are requested, and the third is left to be derived.
            ' LengthAtAppliedLoad adds applied-load length and working deflection, LengthPreload
            ' adds preload length and working deflection, and Stroke adds both lengths without
            ' working deflection. A selection outside these values leaves the three flags
            ' unchanged.
            If (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LengthAtAppliedLoad) Then
                LengthAtAppliedLoadFlag = AddRowAsPerGuide.AddRow
                LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow
                WorkingDeflectionFlag = AddRowAsPerGuide.AddRow
            ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.LengthPreload) Then
                LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow
                LengthAtPreloadFlag = AddRowAsPerGuide.AddRow
                WorkingDeflectionFlag = AddRowAsPerGuide.AddRow
            ElseIf (ExtensionSpring.SelectAssemblyDimensionsInputs = SEERExtensionSpring.AssemblyDimension.Stroke) Then
                LengthAtAppliedLoadFlag = AddRowAsPerGuide.AddRow
                LengthAtPreloadFlag = AddRowAsPerGuide.AddRow
                WorkingDeflectionFlag = AddRowAsPerGuide.DoNotAddRow
            End If
        End If

    End Sub
#Region "Addition for Drawing Utility"
    Public Sub Let_SEProperties()

        ' GetObject with an empty path attaches to an already running Solid Edge instance. There
        ' is no Try here, so a missing instance or document raises its error to the caller. The
        ' string from Concat_Data is added under SEER_Parameters to the property set at index 4 of
        ' the active document.
        CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data())

    End Sub

    Public Sub Get_SEProperties()

        Dim objSelectSet As SolidEdge.Framework.Interop.SelectSet
        Dim varSEERSpringParams As Object

        Try

            objSelectSet = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).SelectSet

            ' OrElse short-circuits, so Item(1) is read only when exactly one object is selected.
            ' An empty or multiple selection, or a selected object that is not a part, returns
            ' without touching loadStatus.
            If Not (objSelectSet.Count = 1) OrElse objSelectSet.Item(1).Type <> SolidEdge.Constant.Interop.ObjectType.igPart Then
                Return
            End If

            ' The value is read late-bound through the Custom property set of the document behind
            ' the selected occurrence. If that property is missing, the lookup throws and control
            ' passes to the Catch block.
            varSEERSpringParams = objSelectSet.Item(1).OccurrenceDocument.Properties()("Custom")("SEER_Parameters").Value

            ' Option Strict Off lets the Object value convert implicitly to String. A value that
            ' cannot convert throws and is handled by the same Catch block.
            Dim strSEERProp As String = varSEERSpringParams
            Seperate_Data(strSEERProp)

        Catch ex As Exception
            ' Any failure, from attaching to Solid Edge through Seperate_Data, is reported only by
            ' setting loadStatus to 2. The exception itself is discarded.
            loadStatus = 2
        Finally

        End Try

    End Sub

#End Region
End Class
End Namespace
