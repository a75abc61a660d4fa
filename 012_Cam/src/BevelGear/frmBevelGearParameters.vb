' Shows the bevel gear parameter form and keeps one shared default instance, as VB6 forms did. The
' constructor and DefInstance share a flag so that an instance built by DefInstance registers
' itself as the default. On load, the caption, labels and font come from shared string and font
' values, then shared helpers restyle every button and text box. Both the Help button and an F1
' help request open the same topic and swallow any error.
Namespace BevelGear
Friend Class frmBevelGearParameters

        Inherits System.Windows.Forms.Form

        Private Shared m_vb6FormDefInstance As frmBevelGearParameters
        Private Shared m_InitializingDefInstance As Boolean

        Public Sub New()
            MyBase.New()
            ' Only the first live instance becomes the default: either DefInstance is building it,
            ' or this form's type declares the program entry point. If the entry point check
            ' throws, for example when EntryPoint is Nothing, the error is ignored and no default
            ' is stored.
            If m_vb6FormDefInstance Is Nothing Then
                If m_InitializingDefInstance Then
                    m_vb6FormDefInstance = Me
                Else
                    Try
                        If System.Reflection.Assembly.GetExecutingAssembly().EntryPoint.DeclaringType Is Me.GetType() Then
                            m_vb6FormDefInstance = Me
                        End If
                    Catch
                    End Try
                End If
            End If
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        Public Shared Property DefInstance() As frmBevelGearParameters
            Get
                ' A disposed default is replaced, so reading DefInstance after the form was closed
                ' yields a fresh form.
                If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                    ' The flag must be set before New so the constructor stores this object as the
                    ' default.
                    m_InitializingDefInstance = True
                    m_vb6FormDefInstance = New frmBevelGearParameters()
                    m_InitializingDefInstance = False
                End If
                DefInstance = m_vb6FormDefInstance
            End Get
            Set(ByVal Value As frmBevelGearParameters)
                ' Setting Nothing makes the next Get build a new form.
                m_vb6FormDefInstance = Value
            End Set
        End Property

        Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)

            SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

        End Sub

        Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
            Try
                ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")

            Catch ex As Exception
            End Try

        End Sub

        Private Sub frmBevelGearParameters_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
            Try

                ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")

            Catch ex As Exception
            End Try

        End Sub

        Private Sub frmBevelGearParameters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
            MapStrings()
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)
        End Sub

        Private Sub MapStrings()
            ' Controls that set no font of their own inherit the form's Font.
            Dim fnt As System.Drawing.Font = New System.Drawing.Font(Font_Name, Font_Size)
            Font = fnt

            Text = GearParamFormCaption

            lblPinion.Text = GearParamPinion

            lblGear.Text = GearParamGear

            frameGearParam.Text = GearParamFrame2Caption

            lblCircumRunOut.Text = GearParamFrame2Label1
            lblLmtDeviationAxialPitch.Text = GearParamFrame2Label2
            lblLmtDeviationBasicPitch.Text = GearParamFrame2Label3
            btnOk.Text = btnOkCaption
            btnHelp.Text = btnHelpCaption
        End Sub
    End Class
End Namespace
