' A guide dialog whose captions all come from shared string values. On load it also applies common
' button and text-box styling and the configured font. Help is available through F1 or the Help
' button, and both open the same help topic. The OK button closes the dialog and returns OK to the
' caller.
Imports SEERCommon
Namespace VBelt
Partial Friend Class frmVBeltGuide
    Inherits System.Windows.Forms.Form
#Region "Objects and Variables"
#End Region
#Region "Events"
    ''' <summary>
    ''' F1 and btnHelp_Click both route through ShowHtmlHelp with the same file and topic, so a
    ''' topic change must be made in both places.
    ''' </summary>
    Private Sub frmVBeltGuide_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "Pulleys_DesignTab.htm")
    End Sub
    Private Sub frmVBeltGuide_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captions are set before the styling helpers run, and the font is applied last. Controls
        ' without their own font follow the form's font.
        Call MapStrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)
        Dim aFont As Font
        aFont = New Font(Font_Name, Font_Size)
        Me.Font = aFont
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' DialogResult is set before closing so a caller using ShowDialog receives OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' The designer text is overwritten here, so wording changes belong in the shared string
    ''' values.
    ''' </summary>
    Private Sub MapStrings()
        Me.Text = GuideFormCaption
        Me.groupDesignCriteria.Text = GuideGroupDesignCriteria
        Me.optionDesignCriteria1.Text = GuideOptionDesignCriteria_1
        Me.optionDesignCriteria2.Text = GuideOptionDesignCriteria_2
        Me.groupLoadCalculation.Text = GuideGroupLoadCalculation
        Me.optionLoadCalculation1.Text = GuideOptionLoadCalculation_1
        Me.optionLoadCalculation2.Text = GuideOptionLoadCalculation_2
        Me.optionLoadCalculation3.Text = GuideOptionLoadCalculation_3
        Me.groupDesignMethod.Text = GuideGroupDesignMethod
        Me.optionDesignMethod1.Text = GuideOptionDesignMethod_1
        Me.optionDesignMethod2.Text = GuideOptionDesignMethod_2
        Me.chkAssemblyRelation.Text = GuideChkAssemblyRelation
        Me.btnHelp.Text = ButtonHelp
        Me.btnOK.Text = ButtonOK
    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "Pulleys_DesignTab.htm")
    End Sub
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        '*************************************************************************************************************************
        'Method contains code which actually calls HtmlHelp routine with parent window handle
        '*************************************************************************************************************************
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
#End Region
End Class
End Namespace
