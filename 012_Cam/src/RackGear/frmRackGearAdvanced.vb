' Shows a read-only dialog of calculated rack-and-pinion results and passes nine tolerance values
' to a parameters dialog. The caller sets these values in the public fields, and they are
' formatted through the units of the active Solid Edge document. A shared default instance follows
' a single-form pattern: the constructor registers itself as the default only while DefInstance is
' creating it, or when this form is the assembly's entry-point type. On load, the form applies its
' font and captions, then runs the button and text box styling helpers. The tolerance fields are
' read only when the parameters button is clicked, so the caller must assign them before that.
Option Strict Off
Option Explicit On

Namespace RackGear
Friend Class frmRackGearAdvanced
	Inherits System.Windows.Forms.Form

    Private Shared m_vb6FormDefInstance As frmRackGearAdvanced
    ''' <summary>
    ''' True only while DefInstance is constructing a form, so that the constructor stores that new
    ''' object as the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Number of decimal places passed to FormatUnit for every value shown in the parameters
    ''' dialog.
    ''' </summary>
    Public LengthPrecision As Short = 1
    ''' <summary>
    ''' The caller fills these fields before the parameters button is used. The G-suffixed pitch
    ''' values go into the R-named text boxes.
    ''' </summary>
    Public LmtDeviationHelixAngle As Double
    Public LmtDeviationHelixAngleFx As Double
    Public LmtDeviationHelixAngleFy As Double
    Public CircumRunOutP As Double
    Public CircumRunOutG As Double
    Public LmtDeviationAxialPitchP As Double
    Public LmtDeviationAxialPitchG As Double
    Public LmtDeviationBasicPitchP As Double
    Public LmtDeviationBasicPitchG As Double

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' EntryPoint is Nothing when the executing assembly is a library, so this line
                    ' throws and the empty Catch leaves no default registered.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmRackGearAdvanced
        Get
            ' A disposed default instance is replaced, so callers always get a usable form after
            ' an earlier one was closed and disposed.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is raised around construction so that New takes the first branch and
                ' stores the new form, whatever the entry point is.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmRackGearAdvanced()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmRackGearAdvanced)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
    ''' <summary>
    ''' The Help button and F1 (HelpRequested) open the same help topic.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
    End Sub

    Private Sub frmRackGearAdvanced_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
    End Sub



    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        Me.Close()

    End Sub
    Private Sub frmRackGearAdvanced_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Captions and font are set before the shared styling helpers walk the controls.
        MapStrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)
    End Sub
    Private Sub btnGearPara_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnGearPara.Click
        Dim frm As New frmRackGearParameters

        Dim SEdoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' GetObject with no path attaches to a running Solid Edge instance, and it raises an error
        ' if none is running. Its active document supplies the unit formatting.
        SEdoc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        ' The same unit type code, 1, and the same precision are used for all nine values.
        frm.txtLmtDeviationHelixAngle.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngle, LengthPrecision)
        frm.txtLmtDeviationHelixAngleFx.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngleFx, LengthPrecision)
        frm.txtLmtDeviationHelixAngleFy.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngleFy, LengthPrecision)
        frm.txtCircumRunOutP.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, CircumRunOutP, LengthPrecision)
        frm.txtCircumRunOutG.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, CircumRunOutG, LengthPrecision)
        frm.txtLmtDeviationAxialPitchP.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationAxialPitchP, LengthPrecision)
        ' The rack text boxes take the G-suffixed fields.
        frm.txtLmtDeviationAxialPitchR.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationAxialPitchG, LengthPrecision)
        frm.txtLmtDeviationBasicPitchP.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationBasicPitchP, LengthPrecision)
        frm.txtLmtDeviationBasicPitchR.Text = SEdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationBasicPitchG, LengthPrecision)
        ' Drops this method's reference to the COM document before the modal dialog opens.
        SEdoc = Nothing

        frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        frm.Dispose()

    End Sub

    Public Sub MapStrings()

        ' Setting the form's font also changes child controls that do not set their own font,
        ' because controls inherit their parent's font.
        Dim font As New Font(Font_Name, Font_Size)

        Me.Font = font

        Me.Text = AdvancedFormCaption
        frameAdditionalLoad.Text = AdvancedFrame1Caption
        frameContact.Text = AdvancedFrame2Caption
        frameBending.Text = AdvancedFrame3Caption

        lblPinion.Text = AdvancedPinion
        lblRack.Text = AdvancedRack
        lblDynaFactor.Text = AdvancedDynaFactor

        lblFaceLoadFact.Text = AdvancedFaceLoadFact
        lblTransverseLoadFact.Text = AdvancedTransverseLoadFact
        lblElasticityFact.Text = AdvancedElasticityFact
        lblZoneFact.Text = AdvancedZoneFact
        lblContactRatioFactC.Text = AdvancedContactRatioFactC
        lblLubricantFact.Text = AdvancedLubricantFact
        lblVelocityFact.Text = AdvancedVelocityFact
        lblHelixAngleFactC.Text = AdvancedHelixAngleFactC
        lblWorkHardenFact.Text = AdvancedWorkHardenFact
        lblLifeFactC.Text = AdvancedLifeFactC
        lblFormFact.Text = AdvancedFormFact
        lblStressCorrectFact.Text = AdvancedStressCorrectFact
        lblHelixAngleFactB.Text = AdvancedHelixAngleFactB
        lblContactRatioFactB.Text = AdvancedContactRatioFactB
        lblLifeFactB.Text = AdvancedLifeFactB
        lblNotchFact.Text = AdvancedNotchFact
        btnHelp.Text = ButtonHelp
        btnOk.Text = ButtonOK
        btnGearPara.Text = AdvancedBtnGearParam
    End Sub
End Class
End Namespace
