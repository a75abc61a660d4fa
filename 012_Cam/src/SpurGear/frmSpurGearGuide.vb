' Shows a gear-design guide dialog whose frames, option buttons and check boxes get their captions
' and font from shared string and font values when it loads, and whose OK button closes it with an
' OK result. Help comes from one compiled help topic, opened either by the Help button or by the
' form's help request. A shared default instance is created on demand through DefInstance, and the
' constructor uses a shared flag to know when it is being built for that purpose.
Option Strict Off
Option Explicit On
Namespace SpurGear
Friend Class frmSpurGearGuide
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        ' A new form becomes the default instance only when no default exists and it is being
        ' built by DefInstance, or when it is the type that declares the entry point. Any
        ' exception from the reflection check is swallowed, so no default is set.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSpurGearGuide
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Creates a fresh form when none exists or the old one is disposed. The flag is set around the
    ''' constructor call so the constructor stores the new form itself.
    ''' </summary>
    Public Shared Property DefInstance() As frmSpurGearGuide
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSpurGearGuide()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set
            ' Assigning Nothing makes the next Get build a new form.
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
    End Sub

    ''' <summary>
    ''' Gives the same topic as the Help button.
    ''' </summary>
    Private Sub frmSpurGearGuide_HelpRequested(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
    End Sub

    Private Sub frmSpurGearGuide_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors while captioning or styling are swallowed, so the form still opens with its
        ' designer text.
        Try
            MapStrings()
            Call SetFlatStyleForAllButtons(Me)
            Call SetBackColorForAllTextBoxes(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click

        Try
            ' The result is set before closing so a caller using ShowDialog receives OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub MapStrings()
        Dim font1 As New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = font1


        Me.Text = GuideformCaption
        frameTypeGear.Text = GuideFrameTypeGear
        ' Option controls numbered from 0 take captions numbered from 1.
        optionTypeGear_0.Text = GuideOptionTypeGear_1
        optionTypeGear_1.Text = GuideOptionTypeGear_2
        frameGeometryParam.Text = GuideFrameGeometryParam
        optionGeometryParam_0.Text = GuideOptionGeometryParam_1
        optionGeometryParam_1.Text = GuideOptionGeometryParam_2
        optionGeometryParam_2.Text = GuideOptionGeometryParam_3
        frameStrengthCal.Text = GuideFrameStrengthCal
        optionStrengthCal_0.Text = GuideOptionStrengthCal_1
        optionStrengthCal_1.Text = GuideOptionStrengthCal_2
        frameLoadCal.Text = GuideFrameLoadCal
        optionLoadCal_0.Text = GuideOptionLoadCal_1
        optionLoadCal_1.Text = GuideOptionLoadCal_2
        optionLoadCal_2.Text = GuideOptionLoadCal_3
        frameStrengthCal2.Text = GuideFrameStrengthCal2
        optionStrengthCal2_0.Text = GuideOptionStrengthCal2_1
        optionStrengthCal2_1.Text = GuideOptionStrengthCal2_2
        frameFacewidthValues.Text = GuideFrameFacewidthValues
        optionFacewidthValues_0.Text = GuideOptionFacewidthValues_1
        optionFacewidthValues_1.Text = GuideOptionFacewidthValues_2
        chkAssemblyRelation.Text = chkAssemblyRelationCaption
        chkAdvancedCalculations.Text = lblAC_AdvancedCalculations
        btnOk.Text = GuideBtnOk
        btnHelp.Text = GuideBtnHelp
    End Sub

    Private Sub optionTypeGear_1_CheckedChanged(sender As Object, e As EventArgs) Handles optionTypeGear_1.CheckedChanged

    End Sub
End Class
End Namespace
