' Declares the controls and per-instance state of a Windows Forms dialog: calculate, cancel, help,
' options, material and advanced buttons, group boxes, a two-page tab control and three ActiveX
' list controls. Every control field is WithEvents, so event handlers declared with Handles
' elsewhere in the partial class attach automatically when InitializeComponent assigns the
' controls. Column widths are scaled for screen DPI once per instance, while field initializers
' run, before the constructor body. Caption and row strings, the shared SEERRackGear object and
' the flag fields hold state that the rest of the class reads and writes. Dispose releases the
' designer container before the base form cleans up.
Option Strict Off
Option Explicit On

Imports SpurGearDesign
Imports SEERPinionInput
Imports SEERGearInput
Imports SEERGearxml
Imports SEERCommon

Imports SEERModel
Imports PriteRa

Namespace RackGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these buttons as soon as a control instance is
    ''' assigned, so replacing a control at run time moves its handlers to the new instance.
    ''' </summary>
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupStrengthValidation As System.Windows.Forms.GroupBox
    Friend WithEvents groupCalculationParameters As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These list controls are ActiveX wrappers, so the AxSELISTCTRLXLib interop assembly must be
    ''' present for the form to load.
    ''' </summary>
    Friend WithEvents SELCalculationParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupGearingParameters As System.Windows.Forms.GroupBox
    Friend WithEvents SELGearingParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents frmCalculationResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupGeneralResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupCalculatedLoadParameters As System.Windows.Forms.GroupBox
    Friend WithEvents SELCalculatedLoadParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button

    ''' <summary>
    ''' One SEERRackGear object is created with each form and lives as long as the form does.
    ''' </summary>
    Private RackGear As New SEERRackGear

    ''' <summary>
    ''' These Short fields start at 0 until the class assigns them.
    ''' </summary>
    Private MyStartDocType As Short

    Private MyStartDocCount As Short

    Private loadStatus As Short

    ''' <summary>
    ''' The VB bound 13 gives 14 slots, indexes 0 to 13, each starting as Nothing.
    ''' </summary>
    Private ArrayFailReasons(13) As String
    Private FailureReasonNumbers As String = "##0##"
    ''' <summary>
    ''' A bound of 1 gives two slots, indexes 0 and 1.
    ''' </summary>
    Private ArrayStrengthValidation(1) As String
    ''' <summary>
    ''' Class-level Dim is Private. Under Option Strict Off, any narrowing of the scaled width to
    ''' Short happens implicitly, so a result above 32767 would throw an overflow while the form is
    ''' being constructed. For example, a base width of 145 scales to a larger value on a high-DPI
    ''' screen.
    ''' </summary>
    Dim SELGearingParametersHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(145)
    Dim SELGearingParametersHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELCalculationParametersHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELCalculationParametersHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(72)
    Dim SELCalculationParametersHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(72)
    Dim SELGeneralResultsHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(150)
    Dim SELGeneralResultsHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(120)
    Dim SELCalculatedLoadParametersHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(135)
    Dim SELCalculatedLoadParametersHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(75)
    Dim SELCalculatedLoadParametersHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(75)
    Dim SELStrengthValidationHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELStrengthValidationHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELStrengthValidationHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELForcesHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(155)
    Dim SELForcesHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(130)
    Dim SELBasicDimensionsHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(260)
    Dim SELBasicDimensionsHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(180)
    Dim SELBasicDimensionsHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(180)

    ''' <summary>
    ''' Caption and row strings for the list controls start as Nothing and must be filled before
    ''' they are written into a control.
    ''' </summary>
    Private SELGearingParameters_header1 As String
    Private SELGearingParameters_header2 As String
    Private SELGearingParameters_row1 As String
    Private SELGearingParameters_row2 As String
    Private SELGearingParameters_row3 As String
    Private SELGearingParameters_row4 As String
    Private SELGearingParameters_row5 As String
    Private SELGearingParameters_row6 As String
    Private SELGearingParameters_row7 As String

    Private SELCalculationParameters_header1 As String
    Private SELCalculationParameters_header2 As String
    Private SELCalculationParameters_header3 As String
    Private SELCalculationParameters_row1 As String
    Private SELCalculationParameters_row2 As String
    Private SELCalculationParameters_row3 As String
    Private SELCalculationParameters_row4 As String
    Private SELCalculationParameters_row5 As String
    Private SELCalculationParameters_row6 As String
    Private SELCalculationParameters_row7 As String
    Private SELCalculationParameters_row8 As String
    Private SELCalculationParameters_row9 As String
    Private SELCalculationParameters_row10 As String
    Private StrSpeed As String

    Private SELGeneralResults_header1 As String
    Private SELGeneralResults_header2 As String
    Private SELGeneralResults_row1 As String
    Private SELGeneralResults_row2 As String
    Private SELGeneralResults_row3 As String
    Private SELGeneralResults_row4 As String
    Private SELGeneralResults_row5 As String
    Private SELGeneralResults_row6 As String
    Private SELGeneralResults_row7 As String
    Private SELGeneralResults_row8 As String

    Private SELCalculatedLoadParameters_header1 As String
    Private SELCalculatedLoadParameters_header2 As String
    Private SELCalculatedLoadParameters_header3 As String
    Private SELCalculatedLoadParameters_row1 As String
    Private SELCalculatedLoadParameters_row2 As String
    Private SELCalculatedLoadParameters_row3 As String
    Private SELCalculatedLoadParameters_row4 As String
    Private SELCalculatedLoadParameters_row5 As String
    Private SELCalculatedLoadParameters_row6 As String
    ''' <summary>
    ''' Unit text for the third calculated-load row is stored apart from that row's caption.
    ''' </summary>
    Private SELCalculatedLoadParameters_row3_Unit As String
    Private SELStrengthValidation_header1 As String
    Private SELStrengthValidation_header2 As String
    Private SELStrengthValidation_header3 As String
    Private SELStrengthValidation_row1 As String
    Private SELStrengthValidation_row2 As String
    Private SELStrengthValidation_row3 As String
    Private SELStrengthValidation_row4 As String

    Private SELForces_header1 As String
    Private SELForces_header2 As String
    Private SELForces_row1 As String
    Private SELForces_row2 As String
    Private SELForces_row3 As String
    Private SELForces_row4 As String
    Private SELForces_row5 As String

    Private SELBasicDimensions_header1 As String
    Private SELBasicDimensions_header2 As String
    Private SELBasicDimensions_header3 As String
    Private SELBasicDimensions_row1 As String
    Private SELBasicDimensions_row2 As String
    Private SELBasicDimensions_row3 As String
    Private SELBasicDimensions_row4 As String
    Private SELBasicDimensions_row5 As String
    Private SELBasicDimensions_row6 As String
    Private SELBasicDimensions_row7 As String
    Private SELBasicDimensions_row8 As String
    Private SELBasicDimensions_row9 As String
    Private SELBasicDimensions_row10 As String
    Private SELBasicDimensions_row11 As String
    Private SELBasicDimensions_row12 As String
    Private SELBasicDimensions_row13 As String

    ''' <summary>
    ''' A bound of 14 gives 15 slots, one more than ArrayFailReasons has.
    ''' </summary>
    Private FailReasonStringsForReport(14) As String

    Private ComponentName As String


    ''' <summary>
    ''' One statement declares both fields as public Strings, so code outside the form can set them.
    ''' Both start as Nothing.
    ''' </summary>
    Public DensityCaption, MaterialCaption As String


    Private strReport As String

    ''' <summary>
    ''' Two slots, indexes 0 and 1.
    ''' </summary>
    Private ArrayYesNo(1) As String

    Private AR As Short = 0


    Private Root_Flag As Short = 0

    ''' <summary>
    ''' The array stays Nothing until it is sized with ReDim, so indexing it before then throws.
    ''' </summary>
    Private Arr_AlphaInvolute() As Double


    ''' <summary>
    ''' A bound of 2 gives three slots, indexes 0 to 2.
    ''' </summary>
    Private PartFileNames(2) As String

    ''' <summary>
    ''' Starts False for each new form.
    ''' </summary>
    Private ThreadSuspendFlag As Boolean = False

    ''' <summary>
    ''' Declared as Object, so under Option Strict Off member access on it is late-bound and
    ''' resolved at run time.
    ''' </summary>
    Private tempData As Object
    Private InfinityResultPresent As Boolean = False

    ''' <summary>
    ''' Field initializers, including the DPI width scaling, have already run when
    ''' InitializeComponent creates and lays out the controls declared above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit Dispose call and only if one was created.
        ' The finalizer path, where disposing is False, leaves managed objects alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form's cleanup runs on every path, whether or not the container existed.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
