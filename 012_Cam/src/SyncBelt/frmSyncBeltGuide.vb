' Dialog whose captions for the design criteria, load calculation and design method groups, their
' radio options, the assembly checkbox and the buttons all come from modIOVariables strings. On
' load it sets those captions, then applies the shared button and text-box styling and the
' configured font. Pressing F1 and clicking the Help button both open the same CHM topic through
' one wrapper. OK ends the dialog.
Option Strict Off
Option Explicit On
Imports SEERCommon

Namespace SyncBelt
Friend Class frmSyncBeltGuide

	''' <summary>
	''' Captions are set before styling and font, so the later steps act on controls that already
	''' have their final text.
	''' </summary>
	Private Sub SyncBeltGuide_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Mapstrings()

		Globals.SetFlatStyleForAllButtons(Me)

        Globals.SetBackColorForAllTextBoxes(Me)

        ' Controls that do not set their own font inherit this form-level font.
        Dim DialogFont As Font = New Font(Font_Name, Font_Size)
        Me.Font = DialogFont

	End Sub

    ''' <summary>
    ''' Raised when F1 is pressed. It opens the same topic as the Help button.
    ''' </summary>
    Private Sub frmSyncBeltGuide_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "SyncPulleys_DesignTab.htm")
    End Sub

    ''' <summary>
    ''' Only the Text properties change here; option selections and the checkbox state are left as
    ''' they are.
    ''' </summary>
    Private Sub Mapstrings()

        Me.Text = modIOVariables.GuideFormCaption

        Me.groupDesignCriteria.Text = modIOVariables.GuideGroupDesignCriteria
        Me.optionDesignCriteria1.Text = modIOVariables.GuideOptionDesignCriteria_1
        Me.optionDesignCriteria2.Text = modIOVariables.GuideOptionDesignCriteria_2

        Me.groupLoadCalculation.Text = modIOVariables.GuideGroupLoadCalculation
        Me.optionLoadCalculation1.Text = modIOVariables.GuideOptionLoadCalculation_1
        Me.optionLoadCalculation2.Text = modIOVariables.GuideOptionLoadCalculation_2
        Me.optionLoadCalculation3.Text = modIOVariables.GuideOptionLoadCalculation_3

        Me.groupDesignMethod.Text = modIOVariables.GuideGroupDesignMethod
        Me.optionDesignMethod1.Text = modIOVariables.GuideOptionDesignMethod_1
        Me.optionDesignMethod2.Text = modIOVariables.GuideOptionDesignMethod_2
        Me.chkAssemblyRelation.Text = modIOVariables.GuideChkAssemblyRelation

        Me.btnHelp.Text = modIOVariables.ButtonHelp
        Me.btnOK.Text = modIOVariables.ButtonOK

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click

        ShowHtmlHelp("SEER_Help.chm", "SyncPulleys_DesignTab.htm")

    End Sub

    ''' <summary>
    ''' This form is passed as the owner of the help window.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        Me.Dispose()
        Me.Close()

    End Sub

End Class
End Namespace
