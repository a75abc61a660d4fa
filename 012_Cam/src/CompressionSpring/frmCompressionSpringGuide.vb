' Shows a modal-style options dialog for compression spring design. The dialog offers radio-button
' groups for loading, design criteria, spring constraints, spring dimensions and diameter inputs,
' plus a buckle-check box. The caller sets the public Boolean fields, and on Load the form sets
' its font and captions and then copies those fields into the controls. The CheckedChanged
' handlers enable or disable the constraint, dimension and diameter frames according to the chosen
' design criterion, and they restore saved choices. OK copies the controls back into the fields
' and closes with DialogResult.OK.
Imports SEERCommon.SEERHelp
Imports SEERCommon.ExtensionMethods


Namespace CompressionSpring
Friend Class frmCompressionSpringGuide
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing store for DefInstance; it holds the one shared form that callers reach without
    ''' creating their own.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmCompressionSpringGuide
    ''' <summary>
    ''' True only while DefInstance is constructing a new form.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Each of these fields mirrors the Checked state of one control. buildAsPerClassValues reads
    ''' them on Load and btnOk_Click writes them, so closing without OK leaves them as they were.
    ''' </summary>
    Public mSpingLoading_0 As Boolean
    Public mSpingLoading_1 As Boolean
    Public mSpingDesignCriteria_0 As Boolean
    Public mSpingDesignCriteria_1 As Boolean
    Public mSpingDesignCriteria_2 As Boolean
    Public mSpringConstraint_0 As Boolean
    Public mSpringConstraint_1 As Boolean
    Public mSpringConstraint_2 As Boolean
    Public mSpringDimensions_0 As Boolean
    Public mSpringDimensions_1 As Boolean
    Public mDiameterInputs_0 As Boolean
    Public mDiameterInputs_1 As Boolean
    Public mDiameterInputs_2 As Boolean
    Public mBuckleCheck As Boolean

    ''' <summary>
    ''' The getter creates a fresh form when none exists or the previous one is disposed. A fresh
    ''' form starts with every field False, so saved choices survive only while the same instance
    ''' lives.
    ''' </summary>
    Public Shared Property DefInstance() As frmCompressionSpringGuide
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmCompressionSpringGuide()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmCompressionSpringGuide)
            m_vb6FormDefInstance = Value
        End Set
    End Property

''' <summary>
''' Captions are set before buildAsPerClassValues because setting Checked there fires the
''' CheckedChanged handlers, which enable and disable frames.
''' </summary>
Private Sub frmCompressionSpringGuide_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    Mapstrings()

    Call SetFlatStyleForAllButtons(Me)
    Call SetBackColorForAllTextBoxes(Me)

    Call buildAsPerClassValues()

End Sub

''' <summary>
''' The caller should read the fields only after the dialog returns OK; the order of the copies does
''' not matter.
''' </summary>
Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click

    mSpingLoading_0 = optionLoading_0.Checked
    mSpingLoading_1 = optionLoading_1.Checked
    mSpingDesignCriteria_0 = optionDesignCriteria_0.Checked
    mSpingDesignCriteria_1 = optionDesignCriteria_1.Checked
    mSpingDesignCriteria_2 = optionDesignCriteria_2.Checked
    mSpringDimensions_0 = optionSpringDimensions_0.Checked
    mSpringDimensions_1 = optionSpringDimensions_1.Checked
    mSpringConstraint_0 = optionSpringConstraint_0.Checked
    mSpringConstraint_1 = optionSpringConstraint_1.Checked
    mSpringConstraint_2 = optionSpringConstraint_2.Checked
    mDiameterInputs_0 = optionDiameter_0.Checked
    mDiameterInputs_1 = optionDiameter_1.Checked
    mDiameterInputs_2 = optionDiameter_2.Checked
    mBuckleCheck = chkBuckleCheck.Checked
    DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()

End Sub

Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click

    ShowHtmlHelp("SEER_Help.chm", "CSpring_design.htm")

End Sub

''' <summary>
''' Sets the form font from Font_Name and Font_Size, and sets every caption from the shared string
''' values imported at the top.
''' </summary>
Private Sub Mapstrings()

    Dim NewFont As Font
    NewFont = New Font(Font_Name, Font_Size)
    Me.Font = NewFont

    Me.Text = GuideformCaption
    frmLoading.Text = GuideFrameLoading
    chkBuckleCheck.Text = GuideChkBuckleCheck
    optionLoading_0.Text = GuideOptionLoading_1
    optionLoading_1.Text = GuideOptionLoading_2
    frmDesignCriteria.Text = GuideFrameDesignCriteria
    optionDesignCriteria_0.Text = GuideOptionDesignCriteria_1
    optionDesignCriteria_1.Text = GuideOptionDesignCriteria_2
    optionDesignCriteria_2.Text = GuideOptionDesignCriteria_3
    frmSpringConstraints.Text = GuideFrameSpringCostraint
    optionSpringConstraint_0.Text = GuideOptionSpringCostraint_1
    optionSpringConstraint_1.Text = GuideOptionSpringCostraint_2
    optionSpringConstraint_2.Text = GuideOptionSpringCostraint_3
    frmSpringDimensions.Text = GuideFrameSpringDimensions
    optionSpringDimensions_0.Text = GuideOptionSpringDimensions_1
    optionSpringDimensions_1.Text = GuideOptionSpringDimensions_2
    frmDiameter.Text = GuideFrameDiameterInputs
    optionDiameter_0.Text = GuideOptionDiameter_1
    optionDiameter_1.Text = GuideOptionDiameter_2
    optionDiameter_2.Text = GuideOptionDiameter_3
    btnHelp.Text = ButtonHelp
    btnOk.Text = ButtonOK

End Sub

''' <summary>
''' Passes this form as the owner of the help window.
''' </summary>
Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
    SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
End Sub

''' <summary>
''' Makes F1 open the same topic as the Help button.
''' </summary>
Private Sub frmCompressionSpringGuide_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
    ShowHtmlHelp("SEER_Help.chm", "CSpring_design.htm")
End Sub

''' <summary>
''' Setting a radio button to True fires its handler, which may check other buttons and toggle
''' frames, so later lines can override earlier effects. If every field is False, the controls are
''' all unchecked.
''' </summary>
Private Sub buildAsPerClassValues()

    optionLoading_0.Checked = mSpingLoading_0
    optionLoading_1.Checked = mSpingLoading_1
    optionDesignCriteria_0.Checked = mSpingDesignCriteria_0
    optionDesignCriteria_1.Checked = mSpingDesignCriteria_1
    optionDesignCriteria_2.Checked = mSpingDesignCriteria_2
    optionSpringDimensions_0.Checked = mSpringDimensions_0
    optionSpringDimensions_1.Checked = mSpringDimensions_1
    optionSpringConstraint_0.Checked = mSpringConstraint_0
    optionSpringConstraint_1.Checked = mSpringConstraint_1
    optionSpringConstraint_2.Checked = mSpringConstraint_2
    optionDiameter_0.Checked = mDiameterInputs_0
    optionDiameter_1.Checked = mDiameterInputs_1
    optionDiameter_2.Checked = mDiameterInputs_2
    chkBuckleCheck.Checked = mBuckleCheck

End Sub

''' <summary>
''' Design criterion 0 enables the constraints frame and disables the dimensions frame (it is
''' enabled, then disabled). With no saved constraint it checks constraint 0. Otherwise it checks
''' dimension 0 and restores the saved constraint. The diameter frame stays enabled only if
''' constraint 2 ends up checked; for example, a saved mSpringConstraint_2 makes its handler restore
''' the diameter choices and keeps the frame enabled.
''' </summary>
Private Sub optionDesignCriteria_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionDesignCriteria_0.CheckedChanged

    If optionDesignCriteria_0.Checked = True Then

        frmSpringConstraints.Enabled = True
        frmSpringDimensions.Enabled = True
        frmDiameter.Enabled = True
        frmSpringDimensions.Enabled = False
        If mSpringConstraint_0 = False And mSpringConstraint_1 = False And mSpringConstraint_2 = False Then
            optionSpringConstraint_0.Checked = True
        Else
            optionSpringDimensions_0.Checked = True
            optionSpringConstraint_0.Checked = mSpringConstraint_0
            optionSpringConstraint_1.Checked = mSpringConstraint_1
            optionSpringConstraint_2.Checked = mSpringConstraint_2
        End If

        If optionSpringConstraint_2.Checked = False Then
            frmDiameter.Enabled = False
        Else
            frmDiameter.Enabled = True
        End If
    End If

End Sub

''' <summary>
''' Criteria 1 and 2 disable constraints and use dimensions. If dimension 0 was not already checked,
''' checking it fires its handler, which enables the diameter frame. For example, with a saved
''' mSpringDimensions_1: dimension 0 is checked, then cleared, then dimension 1 is checked, and its
''' handler disables the diameter frame.
''' </summary>
Private Sub optionDesignCriteria_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionDesignCriteria_1.CheckedChanged

    If optionDesignCriteria_1.Checked = True Then

        frmSpringConstraints.Enabled = True
        frmSpringDimensions.Enabled = True
        frmDiameter.Enabled = True
        frmSpringConstraints.Enabled = False
        If mSpringDimensions_0 = False And mSpringDimensions_1 = False Then
            optionSpringDimensions_0.Checked = True
        Else
            optionSpringDimensions_0.Checked = True
            optionSpringDimensions_0.Checked = mSpringDimensions_0
            optionSpringDimensions_1.Checked = mSpringDimensions_1
        End If
    End If

End Sub

''' <summary>
''' Behaves the same as criterion 1, so both criteria share the dimension-driven diameter rule.
''' </summary>
Private Sub optionDesignCriteria_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionDesignCriteria_2.CheckedChanged

    If optionDesignCriteria_2.Checked = True Then

        frmSpringConstraints.Enabled = True
        frmSpringDimensions.Enabled = True
        frmDiameter.Enabled = True
        frmSpringConstraints.Enabled = False
        If mSpringDimensions_0 = False And mSpringDimensions_1 = False Then
            optionSpringDimensions_0.Checked = True
        Else
            optionSpringDimensions_0.Checked = True
            optionSpringDimensions_0.Checked = mSpringDimensions_0
            optionSpringDimensions_1.Checked = mSpringDimensions_1

        End If

    End If

End Sub

''' <summary>
''' Only acts under criterion 1 or 2. It enables the diameter frame and restores the saved diameter
''' choice, or defaults to diameter 0 when none was saved.
''' </summary>
Private Sub optionSpringDimensions_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionSpringDimensions_0.CheckedChanged

    If optionSpringDimensions_0.Checked = True And (optionDesignCriteria_1.Checked = True Or optionDesignCriteria_2.Checked = True) Then

        frmDiameter.Enabled = True
        If mDiameterInputs_0 = False And mDiameterInputs_1 = False And mDiameterInputs_2 = False Then
            optionDiameter_0.Checked = True
        Else
            optionDiameter_0.Checked = mDiameterInputs_0
            optionDiameter_1.Checked = mDiameterInputs_1
            optionDiameter_2.Checked = mDiameterInputs_2
        End If

    End If

End Sub

''' <summary>
''' Dimension 1 needs no diameter input under criterion 1 or 2.
''' </summary>
Private Sub optionSpringDimensions_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionSpringDimensions_1.CheckedChanged

    If optionSpringDimensions_1.Checked = True And (optionDesignCriteria_1.Checked = True Or optionDesignCriteria_2.Checked = True) Then
        frmDiameter.Enabled = False
    End If

End Sub

''' <summary>
''' Under criterion 0, constraints 0 and 1 disable the diameter frame; only constraint 2 enables it.
''' </summary>
Private Sub optionSpringConstraint_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionSpringConstraint_0.CheckedChanged

    If optionSpringConstraint_0.Checked = True And optionDesignCriteria_0.Checked = True Then
        frmDiameter.Enabled = False
    End If

End Sub

Private Sub optionSpringConstraint_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionSpringConstraint_1.CheckedChanged

    If optionSpringConstraint_1.Checked = True And optionDesignCriteria_0.Checked = True Then
        frmDiameter.Enabled = False
    End If

End Sub

''' <summary>
''' Mirrors optionSpringDimensions_0 for criterion 0: it enables the diameter frame and restores the
''' saved diameter choice or defaults to diameter 0.
''' </summary>
Private Sub optionSpringConstraint_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optionSpringConstraint_2.CheckedChanged

    If optionSpringConstraint_2.Checked = True And optionDesignCriteria_0.Checked = True Then
        frmDiameter.Enabled = True
        If mDiameterInputs_0 = False And mDiameterInputs_1 = False And mDiameterInputs_2 = False Then
            optionDiameter_0.Checked = True
        Else
            optionDiameter_0.Checked = mDiameterInputs_0
            optionDiameter_1.Checked = mDiameterInputs_1
            optionDiameter_2.Checked = mDiameterInputs_2
        End If
    End If

End Sub
End Class
End Namespace
