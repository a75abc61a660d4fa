' Shows the advanced bevel gear calculation factors and hands runout and pitch deviation values to
' a gear parameters dialog. The public deviation fields and LengthPrecision are read when the gear
' parameters button is pressed. Each value is formatted through the active Solid Edge document's
' units and written into a new frmBevelGearParameters dialog, which is shown modally. A shared
' default instance gives one reusable form object: DefInstance creates or recreates it, and the
' constructor registers itself when built through that property or as the startup form. Load
' applies the captions, font and control styling.
Option Strict Off
Option Explicit On
Imports SolidEdge.Framework.Interop

Namespace BevelGear
Friend Class frmBevelGearAdvanced
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared default instance; stays Nothing until first created and is replaced once disposed.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmBevelGearAdvanced
    ''' <summary>
    ''' True only while the DefInstance getter is constructing, so the constructor knows to store
    ''' itself as the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Precision passed to every FormatUnit call; it is 0 unless set before the button is pressed.
    ''' </summary>
    Public LengthPrecision As Short
    ''' <summary>
    ''' Of these, btnGearPara_Click reads the two runout values and the four axial and basic pitch
    ''' values, for pinion (P) and gear (G).
    ''' </summary>
    Public lLmtDeviationSpiralAngle, lLmtDeviationSpiralAngleFx, lLmtDeviationSpiralAngleFy, _
           lCircumRunOutP, lCircumRunOutG, _
           lLmtDeviationAxialPitchP, lLmtDeviationAxialPitchG, _
           lLmtDeviationBasicPitchP, lLmtDeviationBasicPitchG As Double

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing when the assembly is a library, so reading DeclaringType
                ' can throw; the empty Catch lets construction continue.
                Try
                    'For the start-up form, the first instance created is the default instance.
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

    Public Shared Property DefInstance() As frmBevelGearAdvanced
        Get
            ' A disposed form cannot be shown again, so a closed default instance is rebuilt here.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag brackets the constructor call so that New takes the first branch and
                ' assigns the default instance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmBevelGearAdvanced()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmBevelGearAdvanced)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ' Any exception from the help viewer is swallowed, so a missing help file leaves the form
        ' usable.
        Try
            ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")
        Catch ex As Exception
        End Try
    End Sub 'btnHelp_Click

    ''' <summary>
    ''' F1 opens the same topic as the Help button.
    ''' </summary>
    Private Sub frmBevelGearAdvanced_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Try
            ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmBevelGearAdvanced_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' MapStrings runs first so the font and captions are in place before the buttons and text
        ' boxes are styled.
        MapStrings()
        SetFlatStyleForAllButtons(Me)
        SetBackColorForAllTextBoxes(Me)
    End Sub 'frmBevelGearAdvanced_Load

    Private Sub btnGearPara_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnGearPara.Click
        Dim oSEFrmGear As New frmBevelGearParameters
        Dim oDrawDoc As SolidEdgeDocument
        Dim oSEApp As SolidEdge.Framework.Interop.Application
        ' GetObject with no path attaches to an already running Solid Edge instance rather than
        ' starting one.
        oSEApp = GetObject(, "SolidEdge.Application")
        ' The active document's UnitsOfMeasure controls how each value below is converted and
        ' displayed.
        oDrawDoc = oSEApp.ActiveDocument
        With oSEFrmGear
            .txtCircumRunOutP.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lCircumRunOutP, LengthPrecision)
            .txtCircumRunOutG.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lCircumRunOutG, LengthPrecision)

            .txtLmtDeviationAxialPitchP.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lLmtDeviationAxialPitchP, LengthPrecision)
            .txtLmtDeviationAxialPitchG.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lLmtDeviationAxialPitchG, LengthPrecision)

            .txtLmtDeviationBasicPitchP.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lLmtDeviationBasicPitchP, LengthPrecision)
            .txtLmtDeviationBasicPitchG.Text = oDrawDoc.UnitsOfMeasure.FormatUnit(1, lLmtDeviationBasicPitchG, LengthPrecision)
        End With
        ' The document reference is released before the modal dialog blocks this method.
        oDrawDoc = Nothing
        oSEFrmGear.ShowDialog()
        ' ShowDialog does not dispose the form on close, so it is disposed explicitly here.
        oSEFrmGear.Dispose()

    End Sub

    Public Sub MapStrings()
        ' The font is built from shared font settings and applied to the form before any text is
        ' set.
        Dim FontStyle As New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = FontStyle
        Me.Text = AdvancedFormCaption
        Me.frameAdditionalLoad.Text = AdvancedFrame1Caption
        Me.frameContact.Text = AdvancedFrame2Caption
        Me.frameBending.Text = AdvancedFrame3Caption
        Me.lblPinion.Text = AdvancedPinion
        Me.lblGear.Text = AdvancedGear
        Me.lblDynaFactor.Text = AdvancedDynaFactor
        Me.lblFaceLoadFact.Text = AdvancedFaceLoadFactor
        Me.lblTransverseLoadFact.Text = AdvancedTransverseLoadFactor
        Me.lblMidZoneFactorP.Text = AdvancedMidZoneFactor
        Me.lblLoadSharingFactor.Text = AdvancedLoadSharingFactor
        Me.lblElasticityFact.Text = AdvancedElasticityFactorC
        Me.lblZoneFact.Text = AdvancedZoneFactorC
        Me.lblBevelGearFactC.Text = AdvancedBevelGearFactorC
        Me.lblRoughnessFactor.Text = AdvancedRoughnessFactorC
        Me.lblLubricantFact.Text = AdvancedLubricantFactorC
        Me.lblVelocityFact.Text = AdvancedVelocityFactorC
        Me.lblSpiralAngleFactC.Text = AdvancedSpiralAngleFactorC
        Me.lblWorkHardenFact.Text = AdvancedWorkHardenFactorC
        Me.lblLifeFactC.Text = AdvancedLifeFactorC
        Me.lblFormFact.Text = AdvancedFormFactorB
        Me.lblStressCorrectFact.Text = AdvancedStressCorrectFactorB
        Me.lblSpiralAngleFactB.Text = AdvancedSpiralAngleFactorB
        Me.lblContactRatioFactB.Text = AdvancedContactRatioFactorB
        Me.lblLifeFactB.Text = AdvancedLifeFactorB
        Me.lblNotchFact.Text = AdvancedNotchFactorB
        Me.lblSizeFactor.Text = AdvancedSizeFactorB

        Me.btnOk.Text = btnOkCaption
        Me.btnHelp.Text = btnHelpCaption
        Me.btnGearPara.Text = GearParamFormCaption
    End Sub
End Class
End Namespace
