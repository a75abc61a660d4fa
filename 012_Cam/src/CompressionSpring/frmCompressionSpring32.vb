' Holds the designer-declared controls and the per-instance state of a compression spring design
' form. It is a partial class, so these field declarations sit in this part and the layout code
' sits in another. The form has two tab pages, action buttons, picture boxes, group boxes with
' paired radio buttons, and four AxSEListCtrlX list controls for inputs, general parameters,
' strengths and result dimensions. Each list has its own pair of scaled header widths and its own
' set of row caption strings, so changing one list's rows means changing its matching field group.
' Option Strict Off permits late-bound calls on the Object-typed fields declared here.
Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERModel
Imports PriteRa

Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	''' <summary>
	''' Field initializers in this class, including the scaled column widths and the sized arrays,
	''' run after MyBase.New and before InitializeComponent, so they already hold their values when
	''' InitializeComponent runs.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only a disposing call releases the components container; a finalizer-driven call skips
        ' it but still reaches MyBase.Dispose. That base call runs last, so the base form is torn
        ' down after its child components.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' These fields are declared WithEvents so that methods with Handles clauses stay attached when
	''' a control is assigned; each field is Nothing until it is assigned.
	''' </summary>
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents ImageDesignParameters As System.Windows.Forms.PictureBox
	Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents frmInput1 As System.Windows.Forms.GroupBox
	Friend WithEvents frmdiameterConstraints As System.Windows.Forms.GroupBox
	Friend WithEvents frmDefelctionConstraints As System.Windows.Forms.GroupBox
	Friend WithEvents optionSpringDiameter_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optionSpringDiameter_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDeflection_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDeflection_0 As System.Windows.Forms.RadioButton
    Friend WithEvents frmGeneralParameters As System.Windows.Forms.GroupBox
    Friend WithEvents SELGeneralParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents frameResultDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents frmOutput1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDimensions As System.Windows.Forms.Label
    Friend WithEvents SELResultDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents lblStrengthCheck As System.Windows.Forms.Label
    Friend WithEvents txtStrengthCheck As System.Windows.Forms.TextBox
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents SELInputs As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELStrengths As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents ImageCalculatedResult As System.Windows.Forms.PictureBox
#End Region

    ''' <summary>
    ''' A class-level Dim is Private and starts as Nothing, so any member access before assignment
    ''' throws NullReferenceException.
    ''' </summary>
    Dim CompressionSpring As SEERCompressionSpring

    ''' <summary>
    ''' Each width passes its pixel value through SEERCommon.FileUtils.SEDPIHelperScalePixelsX once
    ''' per form instance. CShort then narrows the result to Short and throws OverflowException if
    ''' the value lies outside -32768 to 32767.
    ''' </summary>
    Dim SELInputsHeader1width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(160))
    Dim SELInputsHeader2width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105))
    Dim SELGeneralParametersHeader1width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180))
    Dim SELGeneralParametersHeader2width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(150))
    Dim SELStrengthsHeader1width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(160))
    Dim SELStrengthsHeader2width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105))
    Dim SELResultDimensionsHeader1width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(175))
    Dim SELResultDimensionsHeader2width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(110))

    'SELInputs Row Strings
    Dim SELInputs_header1 As String
    ''' <summary>
    ''' These caption strings have no initializers, so each stays Nothing until it is assigned.
    ''' </summary>
    Dim SELInputs_header2 As String
    Dim SELInputs_row1 As String
    Dim SELInputs_row2 As String
    Dim SELInputs_row3 As String
    Dim SELInputs_row4 As String
    Dim SELInputs_row5 As String
    Dim SELInputs_row6 As String
    Dim SELInputs_row7 As String
    Dim SELInputs_row8 As String
    Dim SELInputs_row9 As String
    Dim SELInputs_row10 As String
    Dim SELInputs_row11 As String
    Dim SELInputs_row12 As String
    ''' <summary>
    ''' The two unit strings are kept apart from rows 11 and 12, so a row's caption and its unit can
    ''' be set separately.
    ''' </summary>
    Dim SELInputs_row11_Unit As String
    Dim SELInputs_row12_Unit As String
    'SELGeneralParameters Row Strings
    Dim SELGeneralParameters_header1 As String
    Dim SELGeneralParameters_header2 As String
    Dim SELGeneralParameters_row1 As String
    Dim SELGeneralParameters_row2 As String
    Dim SELGeneralParameters_row3 As String
    Dim SELGeneralParameters_row4 As String
    Dim SELGeneralParameters_row5 As String
    Dim SELGeneralParameters_row6 As String
    Dim SELGeneralParameters_row7 As String
    Dim SELGeneralParameters_row8 As String
    Dim SELGeneralParameters_row9 As String
    Dim SELGeneralParameters_row10 As String
    'SEL strength Row Strings
    Dim SELStrengths_header1 As String
    Dim SELStrengths_header2 As String
    Dim SELStrengths_row1 As String
    Dim SELStrengths_row2 As String
    Dim SELStrengths_row3 As String
    Dim SELStrengths_row4 As String
    Dim SELStrengths_row5 As String
    Dim SELStrengths_row6 As String
    Dim SELStrengths_row7 As String
    Dim SELStrengths_row8 As String
    Dim SELStrengths_row9 As String
    Dim SELStrengths_row10 As String
    Dim SELStrengths_row11 As String
    Dim SELStrengths_row12 As String
    Dim SELStrengths_row13 As String
    Dim SELStrengths_row6_Unit As String 'MinimumDeflection Unit
    Dim SELStrengths_row7_Unit As String 'MaximumDeflection unit
    Dim SELStrengths_row8_Unit As String 'DeflectionAtSolidHeight Unit
    Dim SELStrengths_row9_Unit As String 'WorkingHeight
    'SEL Result dimensions
    Dim SELResultDimensions_header1 As String
    Dim SELResultDimensions_header2 As String
    Dim SELResultDimensions_row1 As String
    Dim SELResultDimensions_row2 As String
    Dim SELResultDimensions_row3 As String
    Dim SELResultDimensions_row4 As String
    Dim SELResultDimensions_row5 As String
    Dim SELResultDimensions_row6 As String
    Dim SELResultDimensions_row7 As String
    Dim SELResultDimensions_row8 As String
    Dim SELResultDimensions_row9 As String
    Dim SELResultDimensions_row10 As String
    Dim SELResultDimensions_row11 As String
    Dim SELResultDimensions_row12 As String
    Dim SELResultDimensions_row13 As String
    Dim SELResultDimensions_row14 As String
    Dim SELResultDimensions_row15 As String
    Dim SELResultDimensions_row14_Unit As String 'Weight unit
    Dim SELResultDimensions_row15_Unit As String 'VolumeLoading unit

    ''' <summary>
    ''' A VB array bound is an upper index, so this array holds three Object slots, 0 to 2. Each
    ''' array declared with (1) below holds two slots.
    ''' </summary>
    Dim ArrayAssemblyDimensionsInput(2) As Object

    ''' <summary>
    ''' This Short has no initializer, so it starts at 0.
    ''' </summary>
    Dim ArrayAssemblyDimensionFlag As Short
    Dim ArrayFatigue(1) As Object
    Dim ArrayCoilDirection(1) As Object
    Dim ArrayCoilingProcess(1) As Object
    Dim ArraySpringEnds(1) As Object

    'Hold status of strength checks in array
    '-------------------------------------------------------------------------'
    ' Implementation of error message and design control message              '
    Dim ArrayDesignCheck(1) As String
    ''' <summary>
    ''' Both check arrays hold two strings each, at indexes 0 and 1, and both start as Nothing.
    ''' </summary>
    Dim ArrayBuckleCheckGuide(1) As String 'Bucklecheck
    ''' <summary>
    ''' This array has eighteen slots, indexes 0 through 17. Any index outside that range throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim ArrayFailReasons(0 To 17) As String

    Dim FailureReasonNumbers As String = "##0##"
    Private MyStartDocCount As Short

    Dim loadStatus As Short
    ''' <summary>
    ''' modelView starts at 1, while loadStatus starts at the default Short value of 0.
    ''' </summary>
    Dim modelView As Integer = 1
    Private strNotApplicable As String
    ''' <summary>
    ''' New String(1 - 1) {} gives an upper bound of 0, so the array starts with one slot holding
    ''' Nothing rather than being empty. Its Length is 1, not 0.
    ''' </summary>
    Dim FailReasonStringsForReport() As String = New String(1 - 1) {}
    Private ComponentName As String
    Public DensityCaption As String
    Public strReport As String

    ''' <summary>
    ''' This flag starts as False for each new form instance.
    ''' </summary>
    Dim InfinityResultPresent As Boolean = False
    ''' <summary>
    ''' tempData is typed Object, so with Option Strict Off any member access on it binds at run
    ''' time and fails only then if the member is absent.
    ''' </summary>
    Dim tempData As Object
End Class
End Namespace
