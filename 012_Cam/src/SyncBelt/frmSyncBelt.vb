' Holds the state of a Windows Forms dialog for a synchronous belt calculation. Tab pages contain
' group boxes, and each group box wraps one AxSEListCtrlX list control for parameters, pulley and
' belt dimensions, results, factors or strength validation. For each list control the class keeps
' column widths scaled through SEDPIHelperScalePixelsX when the form is constructed, plus header,
' row and unit caption strings that are declared here without values. The calculation model sits
' in the public SyncBelt field, created together with the form. The constructor runs
' InitializeComponent, and Dispose releases the components container before disposing the base
' form.
Option Strict Off
Option Explicit On

Imports SEERCommon.VBMathMY
Imports SEERCommon.NumberFormatting
Imports SEERCommon.FileUtils
Imports SEERCommon.StrUtils
Imports SEERCommon
Imports PriteRa
Imports SEERModel
Imports System.ComponentModel
Namespace SyncBelt
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses. Each group
    ''' box declared here is paired with the AxSEListCtrlX field that follows it.
    ''' </summary>
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents groupPulleyDimensions1 As System.Windows.Forms.GroupBox
    Friend WithEvents SELPulleyDimensions1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELCalculationParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupCalculatedResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupFactors As System.Windows.Forms.GroupBox
    Friend WithEvents SELFactors As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupGeneralResults As System.Windows.Forms.GroupBox
    Friend WithEvents SELGeneralResults As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents GroupStrengthValidation As System.Windows.Forms.GroupBox
    Friend WithEvents SELStrengthValidation As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupPullyParameters As System.Windows.Forms.GroupBox
    Friend WithEvents SELPulleyParameters1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents groupBeltDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents SELBeltDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents PictureCalculatedresults As System.Windows.Forms.PictureBox
    Friend WithEvents groupGrooveDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents SELGrooveDimensions As AxSELISTCTRLXLib.AxSEListCtrlX

    ''' <summary>
    ''' This label and the text box and button below are plain WinForms controls. All the other
    ''' result areas use the ActiveX list controls.
    ''' </summary>
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents groupPulleyDimensions2 As System.Windows.Forms.GroupBox
    Friend WithEvents SELPulleyDimensions2 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents txtStrengthCheck As System.Windows.Forms.TextBox
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Friend WithEvents lblStrengthValidation As System.Windows.Forms.Label
    Friend WithEvents groupPullyParameters2 As System.Windows.Forms.GroupBox
    Friend WithEvents SELPulleyParameters2 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button

    ''' <summary>
    ''' Created with New, so the field is never Nothing after construction. Inside this class the
    ''' name SyncBelt resolves to this field rather than the enclosing namespace, so code here that
    ''' needs the namespace has to qualify it.
    ''' </summary>
    Public SyncBelt As New SEERSyncBelt


    ''' <summary>
    ''' Equal to Math.PI at Double precision.
    ''' </summary>
    Private Const PI As Double = 3.141592653589793

    ''' <summary>
    ''' Field initializers run after the base constructor and before the body of New. These scaled
    ''' widths therefore exist before InitializeComponent builds the controls. With Option Strict
    ''' Off, the result is narrowed to Short implicitly, and a value above 32767 would raise an
    ''' overflow at construction.
    ''' </summary>
    Private SELCalculationParameters_Header1_width As Short = SEDPIHelperScalePixelsX(125)
    Private SELCalculationParameters_Header2_width As Short = SEDPIHelperScalePixelsX(135)
    ''' <summary>
    ''' Caption strings start as Nothing until code assigns them.
    ''' </summary>
    Private SELCalculationParameters_header1 As String

    Private SELCalculationParameters_header2 As String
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
    ''' <summary>
    ''' Holds a unit text for row 6, kept apart from the row caption itself.
    ''' </summary>
    Private SELCalculationParameters_row6_Unit As String


    ''' <summary>
    ''' Four columns. Before scaling, the total width is 123 + 70 + 70 + 70 = 333 pixels.
    ''' </summary>
    Private SELPulleyDimensions1_Header1_width As Short = SEDPIHelperScalePixelsX(123)
    Private SELPulleyDimensions1_Header2_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions1_Header3_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions1_Header4_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions1_header1 As String
    Private SELPulleyDimensions1_header2 As String

    Private SELPulleyDimensions1_row1 As String
    Private SELPulleyDimensions1_row2 As String


    ''' <summary>
    ''' Same widths as the first pulley dimensions list, so the two pulley tables line up when both
    ''' are shown.
    ''' </summary>
    Private SELPulleyDimensions2_Header1_width As Short = SEDPIHelperScalePixelsX(123)
    Private SELPulleyDimensions2_Header2_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions2_Header3_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions2_Header4_width As Short = SEDPIHelperScalePixelsX(70)
    Private SELPulleyDimensions2_header1 As String
    Private SELPulleyDimensions2_header2 As String

    ''' <summary>
    ''' This list has three row captions, where the first pulley dimensions list has two.
    ''' </summary>
    Private SELPulleyDimensions2_row1 As String
    Private SELPulleyDimensions2_row2 As String
    Private SELPulleyDimensions2_row3 As String


    ''' <summary>
    ''' Four columns. Before scaling, the total width is 120 + 62 × 3 = 306 pixels.
    ''' </summary>
    Private SELPullyParameters1_Header1_width As Short = SEDPIHelperScalePixelsX(120)
    Private SELPullyParameters1_Header2_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters1_Header3_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters1_Header4_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters1_header1 As String
    Private SELPullyParameters1_header2 As String

    Private SELPullyParameters1_row1 As String
    Private SELPullyParameters1_row2 As String
    Private SELPullyParameters1_row3 As String
    Private SELPullyParameters1_row4 As String
    Private SELPullyParameters1_row5 As String
    Private SELPullyParameters1_row6 As String
    Private SELPullyParameters1_row7 As String
    ''' <summary>
    ''' Unit text for row 1, stored separately from the row caption.
    ''' </summary>
    Private SELPullyParameters1_row1_Unit As String

    ''' <summary>
    ''' Same widths as the first pulley parameter list, but only three row captions follow.
    ''' </summary>
    Private SELPullyParameters2_Header1_width As Short = SEDPIHelperScalePixelsX(120)
    Private SELPullyParameters2_Header2_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters2_Header3_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters2_Header4_width As Short = SEDPIHelperScalePixelsX(62)
    Private SELPullyParameters2_header1 As String
    Private SELPullyParameters2_header2 As String
    Private SELPullyParameters2_row1 As String
    Private SELPullyParameters2_row2 As String
    Private SELPullyParameters2_row3 As String

    ''' <summary>
    ''' Two columns. Before scaling, the total width is 175 + 115 = 290 pixels.
    ''' </summary>
    Private SELGeneralResults_Header1_width As Short = SEDPIHelperScalePixelsX(175)
    Private SELGeneralResults_Header2_width As Short = SEDPIHelperScalePixelsX(115)
    Private SELGeneralResults_header1 As String
    Private SELGeneralResults_header2 As String
    Private SELGeneralResults_row1 As String
    Private SELGeneralResults_row2 As String
    Private SELGeneralResults_row3 As String
    Private SELGeneralResults_row4 As String
    Private SELGeneralResults_row5 As String
    Private SELGeneralResults_row6 As String
    Private SELGeneralResults_row7 As String


    ''' <summary>
    ''' The strength validation list and the factors list both total 185 + 105 = 290 pixels before
    ''' scaling. This matches the general results list.
    ''' </summary>
    Private SELStrengthValidation_Header1_width As Short = SEDPIHelperScalePixelsX(185)
    Private SELStrengthValidation_Header2_width As Short = SEDPIHelperScalePixelsX(105)
    Private SELStrengthValidation_header1 As String
    Private SELStrengthValidation_header2 As String
    Private SELStrengthValidation_row1 As String
    Private SELStrengthValidation_row2 As String
    Private SELStrengthValidation_row3 As String
    Private SELStrengthValidation_row4 As String
    Private SELStrengthValidation_row5 As String
    Private SELStrengthValidation_row6 As String
    Private SELStrengthValidation_row7 As String

    Private SELFactors_Header1_width As Short = SEDPIHelperScalePixelsX(185)
    Private SELFactors_Header2_width As Short = SEDPIHelperScalePixelsX(105)
    Private SELFactors_header1 As String
    Private SELFactors_header2 As String
    Private SELFactors_row1 As String
    Private SELFactors_row2 As String
    Private SELFactors_row3 As String
    Private SELFactors_row4 As String
    Private SELFactors_row5 As String

    ''' <summary>
    ''' The belt dimensions and groove dimensions lists both use 190 + 110 = 300 pixels before
    ''' scaling.
    ''' </summary>
    Private SELBeltDimensions_Header1_width As Short = SEDPIHelperScalePixelsX(190)
    Private SELBeltDimensions_Header2_width As Short = SEDPIHelperScalePixelsX(110)
    Private SELBeltDimensions_header1 As String
    Private SELBeltDimensions_header2 As String
    Private SELBeltDimensions_row1 As String
    Private SELBeltDimensions_row2 As String
    Private SELBeltDimensions_row3 As String
    Private SELBeltDimensions_row4 As String
    Private SELBeltDimensions_row5 As String
    Private SELBeltDimensions_row6 As String
    Private SELBeltDimensions_row7 As String

    Private SELGrooveDimensions_Header1_width As Short = SEDPIHelperScalePixelsX(190)
    Private SELGrooveDimensions_Header2_width As Short = SEDPIHelperScalePixelsX(110)
    Private SELGrooveDimensions_header1 As String
    Private SELGrooveDimensions_header2 As String
    Private SELGrooveDimensions_row1 As String
    Private SELGrooveDimensions_row2 As String
    Private SELGrooveDimensions_row3 As String
    Private SELGrooveDimensions_row4 As String
    Private SELGrooveDimensions_row5 As String
    Private SELGrooveDimensions_row6 As String
    Private SELGrooveDimensions_row7 As String
    Private SELGrooveDimensions_row8 As String
    ''' <summary>
    ''' These Short fields start at 0 because they have no initializer.
    ''' </summary>
    Private MyStartDocType As Short
    Private MyStartDocCount As Short
    Private loadStatus As Short

    ''' <summary>
    ''' VB array bounds are upper indices, so this array holds two elements, at indices 0 and 1.
    ''' </summary>
    Private ArrayStrengthCheck(1) As String
    ''' <summary>
    ''' Declared As Object, so elements can hold any value. Under Option Strict Off, calls on them
    ''' are late bound.
    ''' </summary>
    Private ArrayAdjustCenterDistance(1) As Object

    ''' <summary>
    ''' Upper bound 16 gives seventeen slots, indices 0 through 16.
    ''' </summary>
    Private ArrayFailReasons(16) As String
    Private FailureReasonNumbers As String
    ''' <summary>
    ''' Starts with a single element at index 0.
    ''' </summary>
    Private FailReasonStringsForReport(0) As String
    Private ComponentName As String
    Private ArrayYesNo(1) As String
    Private DensityCaption As String
    Private strReport As String
    ''' <summary>
    ''' Upper bound 2 gives three file name slots.
    ''' </summary>
    Private PartFileNames(2) As String
    ''' <summary>
    ''' Both flags are explicitly initialized to False, which is also the default for Boolean.
    ''' </summary>
    Private ThreadSuspendFlag As Boolean = False
    Private InfinityResultPresent As Boolean = False
    ''' <summary>
    ''' Typed Object, so member access through it is resolved at run time under Option Strict Off.
    ''' </summary>
    Private tempdata As Object

    ''' <summary>
    ''' InitializeComponent runs after every field initializer above. Controls are created only
    ''' after the scaled widths and the SyncBelt model already exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call, where disposing is True, and
        ' only if the container was created. On the finalizer path, managed components are not
        ' touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed on every call, whether or not the components container exists.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
