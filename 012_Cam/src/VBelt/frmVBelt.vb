' Declares the state of a Windows Forms form: tab pages, group boxes, picture boxes, buttons and
' list controls, plus a calculation object, column widths and row text for each list, and arrays
' and flags kept between calls. Every field is per instance and is set up while the form is
' constructed. Field initializers run before the constructor body calls InitializeComponent. The
' list fields come in matching sets that share a name prefix: scaled column widths first, then
' header and row strings. Dispose frees the component container and then passes control to the
' base form.
Imports SEERModel.GlobalEnumerators
Imports SEERModel.ConvertUnits
Imports SEERModel.Support_Classes
Imports PriteRa
Imports SEERCommon
Imports SEERCommon.FileUtils
Imports SEERCommon.ExportUtils
Imports SEERCommon.ReportUtils
Imports System.Math
Imports SEERCommon.UnitsAndConversions
Imports VBelt.ModuleCrossObject
Imports VBelt.ModuleCalculations
Imports VBelt.ModuleDisplay
Imports VBelt.ModuleSubVariables
Imports VBelt.frmV_belt_dimensions
Imports SEERCommon.ProfileMatchUtils
Imports SEERCommon.Support_Classes

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, any method that names one of these controls in a Handles clause is attached
    ''' again whenever the field is assigned. Friend fields can be reached from elsewhere in the
    ''' assembly. Private fields, here the option button, two group boxes, the picture box and the
    ''' tab control, can be reached only inside this class.
    ''' </summary>
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents btnOpion As System.Windows.Forms.Button
    Private WithEvents groupDesignParameters As System.Windows.Forms.GroupBox
    Private WithEvents groupCalculationParameters As System.Windows.Forms.GroupBox
    Private WithEvents pictureDesignParameters As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupCalculatedResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupForces As System.Windows.Forms.GroupBox
    Friend WithEvents groupGeneralResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupPullyParameters1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PictureCalculatedresults As System.Windows.Forms.PictureBox
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents groupDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupPulleyDimensions1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Friend WithEvents SELDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents GroupStrengthValidation As System.Windows.Forms.GroupBox
    Friend WithEvents SELGeneralResults As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELPulleyParameters1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELCalculationParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents SELForces As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELStrengthValidation As AxSELISTCTRLXLib.AxSEListCtrlX

#Region "Class variable declarations"
    'frmVBelt class variable declarations
    Public VBelt As SEERVBelt = New SEERVBelt()
    ''' <summary>
    ''' As a class member, this constant wins over Math.PI from the System.Math import, so an
    ''' unqualified PI in this class binds here; the literal is the same Double value, so results
    ''' are unchanged.
    ''' </summary>
    Const PI As Double = 3.141592653589793

    'SELCalculationParameters header width constants
    Dim SELCalculationParameters_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(120)
    Dim SELCalculationParameters_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(125)

    'SELCalculationParameters Row data variables
    Dim SELCalculationParameters_header1 As String
    Dim SELCalculationParameters_header2 As String
    Dim SELCalculationParameters_row1 As String
    Dim SELCalculationParameters_row2 As String
    Dim SELCalculationParameters_row3 As String
    Dim SELCalculationParameters_row4 As String
    Dim SELCalculationParameters_row5 As String
    Dim SELCalculationParameters_row6 As String
    Dim SELCalculationParameters_row7 As String
    Dim SELCalculationParameters_row8 As String
    Dim SELCalculationParameters_row9 As String
    Dim SELCalculationParameters_row10 As String
    Dim SELCalculationParameters_row11 As String
    Dim SELCalculationParameters_row12 As String
    ''' <summary>
    ''' Only rows 6 and 7 of this list keep unit text in fields separate from their row text.
    ''' </summary>
    Dim SELCalculationParameters_row6_Unit As String
    Dim SELCalculationParameters_row7_Unit As String

    'SELPulleyDimensions1 header width constants
    Dim SELPulleyDimensions1_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(123)
    Dim SELPulleyDimensions1_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELPulleyDimensions1_Header3_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELPulleyDimensions1_Header4_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)

    'SELPulleyDimensions1 Row data variables
    Dim SELPulleyDimensions1_header1 As String
    Dim SELPulleyDimensions1_header2 As String
    Dim SELPulleyDimensions1_row1 As String
    Dim SELPulleyDimensions1_row2 As String

    'SELPulleyDimensions2 header width constants
    Dim SELPulleyDimensions2_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(123)
    Dim SELPulleyDimensions2_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELPulleyDimensions2_Header3_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELPulleyDimensions2_Header4_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(70)

    'SELPulleyDimensions2 Row data variables
    Dim SELPulleyDimensions2_header1 As String
    Dim SELPulleyDimensions2_header2 As String
    Dim SELPulleyDimensions2_row1 As String
    Dim SELPulleyDimensions2_row2 As String

    'SELPullyParameters1 header width constants
    Dim SELPullyParameters1_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(120)
    Dim SELPullyParameters1_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)
    Dim SELPullyParameters1_Header3_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)
    Dim SELPullyParameters1_Header4_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)

    'SELPullyParameters1 Row data variables
    Dim SELPullyParameters1_header1 As String
    Dim SELPullyParameters1_header2 As String
    Dim SELPullyParameters1_row1 As String
    Dim SELPullyParameters1_row2 As String
    Dim SELPullyParameters1_row3 As String
    Dim SELPullyParameters1_row4 As String
    Dim SELPullyParameters1_row5 As String
    Dim SELPullyParameters1_row6 As String
    Dim SELPullyParameters1_row7 As String
    ''' <summary>
    ''' Unit text is split out for rows 1 and 2 only.
    ''' </summary>
    Dim SELPullyParameters1_row1_Unit As String
    Dim SELPullyParameters1_row2_Unit As String

    'SELPullyParameters2 header width constants
    Dim SELPullyParameters2_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(120)
    Dim SELPullyParameters2_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)
    Dim SELPullyParameters2_Header3_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)
    Dim SELPullyParameters2_Header4_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(62)

    'SELPullyParameters2 Row data variables
    Dim SELPullyParameters2_header1 As String
    Dim SELPullyParameters2_header2 As String
    Dim SELPullyParameters2_row1 As String
    Dim SELPullyParameters2_row2 As String
    Dim SELPullyParameters2_row3 As String

    'SELStrengthValidation header width constants
    Dim SELStrengthValidation_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(185)
    Dim SELStrengthValidation_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105)

    'SELStrengthValidation Row data variables
    Dim SELStrengthValidation_header1 As String
    Dim SELStrengthValidation_header2 As String
    Dim SELStrengthValidation_row1 As String
    Dim SELStrengthValidation_row2 As String
    Dim SELStrengthValidation_row3 As String
    Dim SELStrengthValidation_row4 As String
    Dim SELStrengthValidation_row5 As String

    'SELGeneralResults header width constants
    Dim SELGeneralResults_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(185)
    Dim SELGeneralResults_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(120)

    'SELGeneralResults Row data variables
    Dim SELGeneralResults_header1 As String
    Dim SELGeneralResults_header2 As String
    Dim SELGeneralResults_row1 As String
    Dim SELGeneralResults_row2 As String
    Dim SELGeneralResults_row3 As String
    Dim SELGeneralResults_row4 As String
    Dim SELGeneralResults_row5 As String

    'SELForces header width constants
    Dim SELForces_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(165)
    Dim SELForces_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105)

    'SELForces Row data variables
    Dim SELForces_header1 As String
    Dim SELForces_header2 As String
    Dim SELForces_row1 As String
    Dim SELForces_row2 As String
    Dim SELForces_row3 As String
    Dim SELForces_row4 As String
    Dim SELForces_row5 As String
    Dim SELForces_row6 As String
    Dim SELForces_row7 As String
    ''' <summary>
    ''' Only row 7 of the forces list has its own unit field.
    ''' </summary>
    Dim SELForces_row7_unit As String

    'SELDimensions header width constants
    Dim SELDimensions_Header1_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(360)
    Dim SELDimensions_Header2_width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(275)

    'SELDimensions Row data variables
    Dim SELDimensions_header1 As String
    Dim SELDimensions_header2 As String
    Dim SELDimensions_row1 As String
    Dim SELDimensions_row2 As String
    Dim SELDimensions_row3 As String
    Dim SELDimensions_row4 As String
    Dim SELDimensions_row5 As String
    Dim SELDimensions_row6 As String
    Dim SELDimensions_row7 As String
    Dim SELDimensions_row8 As String
    Dim SELDimensions_row9 As String
    Dim SELDimensions_row10 As String

    'Class variables associated with the seting of module variables for communication between RunStartup and other procedures
    Dim MyStartDocType As Short
    Dim MyStartDocCount As Short
    Dim loadStatus As Short

    ''' <summary>
    ''' In Visual Basic the number in parentheses is the upper index, so (1) gives two elements, at
    ''' 0 and 1. ArrayStrengthCheck and ArrayYesNo likewise hold two strings, and all start as
    ''' Nothing.
    ''' </summary>
    Dim ArrayGrooveProfile(1) As Object
    Dim ArrayStrengthCheck(1) As String
    Dim ArrayAdjustCenterDistance(1) As Object
    Dim UserDiameterFlag As Boolean
    Dim UserTransmissionFlag As Boolean
    ''' <summary>
    ''' These arrays are declared without bounds, so they are Nothing until ReDim or assignment;
    ''' indexing them before that throws NullReferenceException.
    ''' </summary>
    Dim tempPitchDiaArray() As Object
    Dim tempBeltPitchLength() As Object
    ''' <summary>
    ''' An upper bound of 18 gives 19 slots, indices 0 through 18.
    ''' </summary>
    Dim ArrayFailReasons(18) As String
    Dim FailureReasonNumbers As String 'This variable holds the raw index numbers for the reasons of failure in the calculations. It is the input that goes to the report.
    Dim ComponentName As String 'Will hold V-Belt, Timing belt, etc. depending on the project type, for use in reports.
    Dim strReport As String
    Dim ArrayYesNo(1) As String
    ''' <summary>
    ''' An upper bound of 0 gives exactly one element; holding more needs ReDim, with Preserve to
    ''' keep existing entries.
    ''' </summary>
    Dim FailReasonStringsForReport(0) As String
    Public DensityCaption As String ' Holds the string used to get the density from lookup database. Different for Timing belt and V-belt.

    'For Warnings
    Dim PartFileNames(2) As String 'for Warnings
    ''' <summary>
    ''' These flags are set to False explicitly, which matches the Boolean default. PartFileNames
    ''' above has upper bound 2 and so holds three names.
    ''' </summary>
    Dim ThreadSuspendFlag As Boolean = False
    Dim InfinityResultPresent As Boolean = False
    ''' <summary>
    ''' Typed as Object, so it can hold any value, and member access on it is resolved only at run
    ''' time.
    ''' </summary>
    Dim tempData As Object

#End Region

    ''' <summary>
    ''' Field initializers, including the calculation object and every scaled width, have already
    ''' run by the time InitializeComponent builds the controls. The initializers themselves
    ''' therefore cannot refer to controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' disposing is True on an explicit Dispose and False from the finalizer, where other managed
    ''' objects must not be touched. components can be Nothing when no container was created, hence
    ''' the check. The base call always runs, so the form's own resources are released either way.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
