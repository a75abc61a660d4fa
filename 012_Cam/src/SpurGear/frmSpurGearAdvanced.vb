' Shows the advanced spur gear dialog, which sets its captions from shared string values and holds
' nine deviation and run-out values in public fields. The form never assigns those fields itself,
' so they stay 0 unless set from outside before the parameters button is pressed. That button
' formats each value in the active Solid Edge document's units and shows them in a modal
' parameters dialog. Help opens a topic in a compiled help file, and OK only closes the form. A
' single default instance is created on demand and rebuilt after disposal.
Imports SolidEdge.Framework.Interop

Namespace SpurGear
Friend Class frmSpurGearAdvanced
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed as the precision argument to every FormatUnit call in btnGearPara_Click; defaults to
    ''' 1.
    ''' </summary>
    Public LengthPrecision As Short = 1
    ''' <summary>
    ''' These values are read only when the parameters dialog is filled; nothing in this form writes
    ''' them.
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

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSpurGearAdvanced
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Returns the cached form, building a new one when none exists or the cached one was disposed,
    ''' so callers get a usable instance even after the form was closed.
    ''' </summary>
    Public Shared Property DefInstance() As frmSpurGearAdvanced
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is true only while the constructor runs.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSpurGearAdvanced()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSpurGearAdvanced)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
    End Sub

    ''' <summary>
    ''' Pressing F1 opens the same topic as the Help button.
    ''' </summary>
    Private Sub frmSpurGearAdvanced_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    Private Sub frmSpurGearAdvanced_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Strings and the font are applied before the shared helpers restyle the buttons and text
        ' boxes.
        Call MapStrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)
    End Sub

    Private Sub btnGearPara_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnGearPara.Click
        Dim Fget As New frmSpurGearParameters
        Dim objdoc As SolidEdgeDocument
        ' GetObject attaches to an already running Solid Edge instance and raises an error if none
        ' is running; the active document supplies the unit settings used below.
        objdoc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdgeDocument)
        With Fget
            ' Each value goes through the same FormatUnit call with LengthPrecision, turning the
            ' stored number into display text in the document's current units.
            .txtLmtDeviationHelixAngle.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngle, LengthPrecision)
            .txtLmtDeviationHelixAngleFx.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngleFx, LengthPrecision)
            .txtLmtDeviationHelixAngleFy.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationHelixAngleFy, LengthPrecision)
            .txtCircumRunOutP.Text = objdoc.UnitsOfMeasure.FormatUnit(1, CircumRunOutP, LengthPrecision)
            .txtCircumRunOutG.Text = objdoc.UnitsOfMeasure.FormatUnit(1, CircumRunOutG, LengthPrecision)
            .txtLmtDeviationAxialPitchP.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationAxialPitchP, LengthPrecision)
            .txtLmtDeviationAxialPitchG.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationAxialPitchG, LengthPrecision)
            .txtLmtDeviationBasicPitchP.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationBasicPitchP, LengthPrecision)
            .txtLmtDeviationBasicPitchG.Text = objdoc.UnitsOfMeasure.FormatUnit(1, LmtDeviationBasicPitchG, LengthPrecision)
        End With
        ' The document reference is dropped before the modal dialog opens, so it is not held while
        ' the dialog is up.
        objdoc = Nothing
        Fget.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after it returns.
        Fget.Dispose()
    End Sub

    Sub MapStrings()
        ' Font_Name, Font_Size and the caption values below are shared values declared elsewhere;
        ' this form only reads them.
        Dim Font As New Font(Font_Name, Font_Size)
        Me.Font = Font
        Me.Text = AdvancedFormCaption
        frameAdditionalLoad.Text = AdvancedFrame1Caption
        frameContact.Text = AdvancedFrame2Caption
        frameBending.Text = AdvancedFrame3Caption
        lblPinion.Text = AdvancedPinion
        lblGear.Text = AdvancedGear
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
        btnOk.Text = AdvancedBtnOk
        btnHelp.Text = AdvancedBtnHelp
        btnGearPara.Text = AdvancedBtnGearParam
    End Sub
End Class
End Namespace
