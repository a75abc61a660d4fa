' Option dialog for guiding extension spring design. It loads caller-set Boolean flags into six
' groups of radio buttons and copies the checked states back into the same flags when OK is
' clicked. The caller is expected to set the public fields before the form loads and read them
' after OK. In between, CheckedChanged handlers enable or disable the diameter, spring-dimension,
' output and design-method frames according to the chosen design criteria, design method and
' spring-dimension option. When a frame is enabled, its earlier selection is restored from the
' flags, or its first option is checked if no flag in that group is set.
Option Strict Off
Option Explicit On

Imports SEERCommon.Modules

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpringGuide
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each flag mirrors one radio button, matched by group prefix and index suffix. They are read
	''' into the controls by BuildGuideValues on load and written back only by btnOk_Click, so
	''' during the session they keep the values from form open (or the last OK), not the live
	''' selections.
	''' </summary>
	Public mSpringCondition_0 As Boolean
	Public mSpringCondition_1 As Boolean
	Public mDesignCriteria_0 As Boolean
	Public mDesignCriteria_1 As Boolean
	Public mDesignCriteria_2 As Boolean
	Public mDesignMethod_0 As Boolean
	Public mDesignMethod_1 As Boolean
	Public mDesignMethod_2 As Boolean
	Public mDesignMethod_3 As Boolean
	Public mDesignMethod_4 As Boolean
	Public mSpringDimensions_0 As Boolean
	Public mSpringDimensions_1 As Boolean
	Public mDiameterInputs_0 As Boolean
	Public mDiameterInputs_1 As Boolean
	Public mDiameterInputs_2 As Boolean
	Public mOutParameters_0 As Boolean
	Public mOutParameters_1 As Boolean
	Public mOutParameters_2 As Boolean

    ''' <summary>
    ''' The Help button and the F1 HelpRequested handler below open the same help topic; any failure
    ''' is shown as the generic error message instead of being raised.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Try
            ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub


	Private Sub frmExtensionSpringGuide_HelpRequested(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		Try 
            ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub


	''' <summary>
	''' Any exception during setup is reported with the generic message, and the form still opens.
	''' </summary>
	Private Sub frmExtensionSpringGuide_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
            ' Captions and font are applied before BuildGuideValues checks the buttons, whose
            ' CheckedChanged handlers then set which frames are enabled.
            Call Mapstrings()
            Call BuildGuideValues()
            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)
		Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Copies every radio button's Checked state into its flag, so the caller sees exactly what was
	''' selected when OK was pressed.
	''' </summary>
	Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
		mSpringCondition_0 = optionSpringCondition_0.Checked
		mSpringCondition_1 = optionSpringCondition_1.Checked
		mDesignCriteria_0 = optionDesignCriteria_0.Checked
		mDesignCriteria_1 = optionDesignCriteria_1.Checked
		mDesignCriteria_2 = optionDesignCriteria_2.Checked
		mDesignMethod_0 = optionDesignMethod_0.Checked
		mDesignMethod_1 = optionDesignMethod_1.Checked
		mDesignMethod_2 = optionDesignMethod_2.Checked
		mDesignMethod_3 = optionDesignMethod_3.Checked
		mDesignMethod_4 = optionDesignMethod_4.Checked
		mSpringDimensions_0 = optionSpringDimensions_0.Checked
		mSpringDimensions_1 = optionSpringDimensions_1.Checked
		mDiameterInputs_0 = optionDiameter_0.Checked
		mDiameterInputs_1 = optionDiameter_1.Checked
		mDiameterInputs_2 = optionDiameter_2.Checked
		mOutParameters_0 = optionOutParameters_0.Checked
		mOutParameters_1 = optionOutParameters_1.Checked
		mOutParameters_2 = optionOutParameters_2.Checked
	End Sub

	''' <summary>
	''' Sets the form's font from the shared IO font settings, then assigns captions from the global
	''' string table to the form, each group frame and its options, and the two buttons.
	''' </summary>
	Private Sub Mapstrings()

		' Controls that have no font of their own inherit the form's Font, so this one assignment
		' sizes the whole dialog.
		Dim tFont As New System.Drawing.Font(modIOVariables.Font_Name, modIOVariables.Font_Size)
		Me.Font = tFont
		Text = GuideformCaption

		frmSpringCondition.Text = GuideFrameSpringCondition
		' Option controls are numbered from 0 but their caption strings from 1, so control _0 gets
		' string _1, and so on.
		optionSpringCondition_0.Text = GuideOptionSpringCondition_1
		optionSpringCondition_1.Text = GuideOptionSpringCondition_2

		frmDesignCriteria.Text = GuideFrameDesignCriteria
		optionDesignCriteria_0.Text = GuideOptionDesignCriteria_1
		optionDesignCriteria_1.Text = GuideOptionDesignCriteria_2
		optionDesignCriteria_2.Text = GuideOptionDesignCriteria_3

		frmDesignMethod.Text = GuideFrameDesignMethod
		optionDesignMethod_0.Text = GuideOptionDesignMethod_1
		optionDesignMethod_1.Text = GuideOptionDesignMethod_2
		optionDesignMethod_2.Text = GuideOptionDesignMethod_3
		optionDesignMethod_3.Text = GuideOptionDesignMethod_4
		optionDesignMethod_4.Text = GuideOptionDesignMethod_5


		frmSpringDimensions.Text = GuideFrameSpringDimensions
		optionSpringDimensions_0.Text = GuideOptionSpringDimensions_1
		optionSpringDimensions_1.Text = GuideOptionSpringDimensions_2

		frmDiameter.Text = GuideFrameDiameterInputs
		optionDiameter_0.Text = GuideOptionDiameter_1
		optionDiameter_1.Text = GuideOptionDiameter_2
		optionDiameter_2.Text = GuideOptionDiameter_3

		frmOutParameters.Text = GuideFrameOutParameters
		optionOutParameters_0.Text = GuideOptionOutParameters_1
		optionOutParameters_1.Text = GuideOptionOutParameters_2
		optionOutParameters_2.Text = GuideOptionOutParameters_3

		btnHelp.Text = ButtonHelp

		btnOk.Text = ButtonOK

	End Sub

	''' <summary>
	''' Pushes the flags into the radio buttons. Each assignment can raise CheckedChanged, so frame
	''' enabling follows from this sequence. Design method is set before design criteria, and spring
	''' dimensions after both, so the criteria handlers and then the spring-dimension handlers have
	''' the last word on which frames are enabled.
	''' </summary>
	Private Sub BuildGuideValues()
		optionSpringCondition_0.Checked = mSpringCondition_0
		optionSpringCondition_1.Checked = mSpringCondition_1
		optionDesignMethod_0.Checked = mDesignMethod_0
		optionDesignMethod_1.Checked = mDesignMethod_1
		optionDesignMethod_2.Checked = mDesignMethod_2
		optionDesignMethod_3.Checked = mDesignMethod_3
		optionDesignMethod_4.Checked = mDesignMethod_4
		optionDesignCriteria_0.Checked = mDesignCriteria_0
		optionDesignCriteria_1.Checked = mDesignCriteria_1
		optionDesignCriteria_2.Checked = mDesignCriteria_2
		optionSpringDimensions_0.Checked = mSpringDimensions_0
		optionSpringDimensions_1.Checked = mSpringDimensions_1
		optionDiameter_0.Checked = mDiameterInputs_0
		optionDiameter_1.Checked = mDiameterInputs_1
		optionDiameter_2.Checked = mDiameterInputs_2
		optionOutParameters_0.Checked = mOutParameters_0
		optionOutParameters_1.Checked = mOutParameters_1
		optionOutParameters_2.Checked = mOutParameters_2
	End Sub

	''' <summary>
	''' Shows the given topic from the given help file with this form as the owner, through the
	''' shared SEERCommon helper.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
	End Sub

	''' <summary>
	''' There is no Checked guard, so this runs when criteria 0 is checked and also when it is
	''' cleared. It disables the diameter, dimension and output frames, enables the design-method
	''' frame, and restores the design-method choice.
	''' </summary>
	Private Sub optionDesignCriteria_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignCriteria_0.CheckedChanged
		Try
            frmDiameter.Enabled = False
            frmSpringDimensions.Enabled = False
            frmOutParameters.Enabled = False
            frmDesignMethod.Enabled = True
            ' No design-method flag is set, for example on a first use where the caller set none,
            ' so the first method becomes the default.
            If Not mDesignMethod_0 And Not mDesignMethod_1 And Not mDesignMethod_2 And Not mDesignMethod_3 And Not mDesignMethod_4 Then
                optionDesignMethod_0.Checked = True
            Else
                ' Checking method 0 first clears whichever method is currently checked. The
                ' remembered flags are then applied in order, so for flags (F,F,T,F,F) method 0 is
                ' cleared and method 2 ends up checked, which fires its handler and enables the
                ' diameter frame.
                optionDesignMethod_0.Checked = True
                optionDesignMethod_0.Checked = mDesignMethod_0
                optionDesignMethod_1.Checked = mDesignMethod_1
                optionDesignMethod_2.Checked = mDesignMethod_2
                optionDesignMethod_3.Checked = mDesignMethod_3
                optionDesignMethod_4.Checked = mDesignMethod_4
            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Criteria 1 turns off the design-method frame and enables the diameter, spring-dimension and
	''' output frames. Each group's remembered choice is restored, or its first option is checked
	''' when none of its flags is set.
	''' </summary>
	Private Sub optionDesignCriteria_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignCriteria_1.CheckedChanged
		Try
            If optionDesignCriteria_1.Checked = True Then
                frmDesignMethod.Enabled = False
                frmDiameter.Enabled = True
                ' This is the same default-or-restore pattern as for the design method: if all
                ' three diameter flags are False, diameter option 0 is checked. Otherwise option 0
                ' is checked first and then overwritten by the flags.
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    optionDiameter_0.Checked = True
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

                frmSpringDimensions.Enabled = True
                ' Restoring spring dimensions fires those buttons' handlers. Option 0 re-enables
                ' and restores the diameter frame, while option 1 disables it, so the final state
                ' of the diameter frame depends on this choice.
                If Not mSpringDimensions_0 And Not mSpringDimensions_1 Then
                    optionSpringDimensions_0.Checked = True
                Else
                    optionSpringDimensions_0.Checked = True
                    optionSpringDimensions_0.Checked = mSpringDimensions_0
                    optionSpringDimensions_1.Checked = mSpringDimensions_1
                End If

                frmOutParameters.Enabled = True
                If Not mOutParameters_0 And Not mOutParameters_1 And Not mOutParameters_2 Then
                    optionOutParameters_0.Checked = True
                Else
                    optionOutParameters_0.Checked = True
                    optionOutParameters_0.Checked = mOutParameters_0
                    optionOutParameters_1.Checked = mOutParameters_1
                    optionOutParameters_2.Checked = mOutParameters_2
                End If
            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

    ''' <summary>
    ''' Behaves exactly like the criteria 1 handler: the design-method frame is disabled and the
    ''' diameter, dimension and output frames are enabled and restored.
    ''' </summary>
    Private Sub optionDesignCriteria_2_CheckedChanged(sender As Object, e As EventArgs) Handles optionDesignCriteria_2.CheckedChanged
        Try
            If optionDesignCriteria_2.Checked = True Then
                frmDesignMethod.Enabled = False
                frmDiameter.Enabled = True
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    optionDiameter_0.Checked = True
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

                frmSpringDimensions.Enabled = True
                If Not mSpringDimensions_0 And Not mSpringDimensions_1 Then
                    optionSpringDimensions_0.Checked = True
                Else
                    optionSpringDimensions_0.Checked = True
                    optionSpringDimensions_0.Checked = mSpringDimensions_0
                    optionSpringDimensions_1.Checked = mSpringDimensions_1
                End If

                frmOutParameters.Enabled = True
                If Not mOutParameters_0 And Not mOutParameters_1 And Not mOutParameters_2 Then
                    optionOutParameters_0.Checked = True
                Else
                    optionOutParameters_0.Checked = True
                    optionOutParameters_0.Checked = mOutParameters_0
                    optionOutParameters_1.Checked = mOutParameters_1
                    optionOutParameters_2.Checked = mOutParameters_2
                End If
            End If
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub

	''' <summary>
	''' Methods 0 and 1 need no diameter, dimension or output input, so all three frames are
	''' disabled. Clearing the button does nothing.
	''' </summary>
	Private Sub optionDesignMethod_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignMethod_0.CheckedChanged
		Try
            If optionDesignMethod_0.Checked = True Then
                frmDiameter.Enabled = False
                frmSpringDimensions.Enabled = False
                frmOutParameters.Enabled = False
            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Same effect as method 0: all three dependent frames are disabled when this method is chosen.
	''' </summary>
	Private Sub optionDesignMethod_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignMethod_1.CheckedChanged
		Try
            If optionDesignMethod_1.Checked = True Then
                frmDiameter.Enabled = False
                frmSpringDimensions.Enabled = False
                frmOutParameters.Enabled = False
            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Methods 2 to 4 enable only the diameter frame, keeping the dimension and output frames
	''' disabled, and restore the remembered diameter choice.
	''' </summary>
	Private Sub optionDesignMethod_2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignMethod_2.CheckedChanged
		Try
            If optionDesignMethod_2.Checked = True Then
                frmSpringDimensions.Enabled = False
                frmOutParameters.Enabled = False
                frmDiameter.Enabled = True
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    ' Unlike the criteria handlers, this does not check option 0 first. Each flag
                    ' is assigned directly, so with flags (F,T,F) option 0 is cleared and option 1
                    ' is checked.
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Same as method 2: only the diameter frame is enabled, and its selection is restored or
	''' defaulted.
	''' </summary>
	Private Sub optionDesignMethod_3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionDesignMethod_3.CheckedChanged
		Try
            If optionDesignMethod_3.Checked = True Then
                frmSpringDimensions.Enabled = False
                frmOutParameters.Enabled = False
                frmDiameter.Enabled = True
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

    ''' <summary>
    ''' Same as methods 2 and 3: only the diameter frame is enabled, and its selection is restored
    ''' or defaulted.
    ''' </summary>
    Private Sub optionDesignMethod_4_CheckedChanged(sender As Object, e As EventArgs) Handles optionDesignMethod_4.CheckedChanged
        Try
            If optionDesignMethod_4.Checked = True Then
                frmSpringDimensions.Enabled = False
                frmOutParameters.Enabled = False
                frmDiameter.Enabled = True
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

            End If
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    ''' <summary>
    ''' The Enabled check stops this from turning the diameter frame on while the spring-dimension
    ''' frame is disabled, for example under criteria 0 or when BuildGuideValues sets this option
    ''' before any criteria handler has enabled the frame.
    ''' </summary>
    Private Sub optionSpringDimensions_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionSpringDimensions_0.CheckedChanged
		Try
            If optionSpringDimensions_0.Checked = True AndAlso frmSpringDimensions.Enabled Then
                frmDiameter.Enabled = True
                ' If no diameter flag is set, diameter option 0 becomes the default. Otherwise the
                ' remembered diameter option is checked again.
                If Not mDiameterInputs_0 And Not mDiameterInputs_1 And Not mDiameterInputs_2 Then
                    optionDiameter_0.Checked = True
                Else
                    optionDiameter_0.Checked = mDiameterInputs_0
                    optionDiameter_1.Checked = mDiameterInputs_1
                    optionDiameter_2.Checked = mDiameterInputs_2
                End If

            End If
        Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' There is no Checked guard, so the diameter frame is disabled both when option 1 is chosen
	''' and when it is cleared; when option 0 is chosen instead, option 0's handler above re-enables
	''' it if the dimensions frame is active.
	''' </summary>
	Private Sub optionSpringDimensions_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionSpringDimensions_1.CheckedChanged
		Try
			frmDiameter.Enabled = False
		Catch ex As Exception
			MsgBox(errGeneric, MsgBoxStyle.Information, Text)
		End Try
	End Sub

	''' <summary>
	''' Only builds the designer controls. Flags and captions are applied later in the Load handler,
	''' so callers can set the public fields between construction and showing the form.
	''' </summary>
	Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub
End Class
End Namespace
