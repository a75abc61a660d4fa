' Holds the fields and construction code for a Windows Forms window built around an
' extension-spring calculation object. It keeps header widths, caption strings and option arrays
' for four list displays: input dimensions, general parameters, strengths and result dimensions.
' Field initializers run before the constructor body, so every width below is already computed
' when InitializeComponent builds the controls. Dispose releases the designer's component
' container before handing off to the base form.
Imports System.ComponentModel
Imports System.Reflection
Imports PriteRa.clsSpringDatasets
Imports PriteRa.clsSpringDefaults
Imports SEERCommon
Imports SEERCommon.CalculationInterface
Imports SEERModel
Imports SEERModel.clsSpringDatasetsModel
Imports SEERModel.clsSpringDefaultsModel
Namespace ExtensionSpring
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Variables"
    'Declare an object for the calculations API
    Public ExtensionSpring As SEERExtensionSpring
    ''' <summary>
    ''' Each list display gets a pair of header widths. Each width is computed once, when the form
    ''' is constructed, from a design pixel value passed through SEDPIHelperScalePixelsX and stored
    ''' as a Short.
    ''' </summary>
    Private SELInputDimensionsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(160)
    Private SELInputDimensionsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105)
    'These variables will hold the sizes of the SEListCtrlX headers.
    Private SELGeneralParametersHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180)
    ''' <summary>
    ''' Like the other pairs, the second width is separate from the first, so each header column can
    ''' be sized on its own.
    ''' </summary>
    Private SELGeneralParametersHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(135)
    Private SELStrengthsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(170)
    Private SELStrengthsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105)
    Private SELResultDimensionsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(165)
    Private SELResultDimensionsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105)

    ''' <summary>
    ''' None of these caption strings is assigned here. Each stays Nothing until some code sets it,
    ''' so reading one earlier yields no text.
    ''' </summary>
    Private SELInputDimensions_header1 As String
    Private SELInputDimensions_header2 As String
    Private SELInputDimensions_row1 As String
    Private SELInputDimensions_row2 As String
    Private SELInputDimensions_row3 As String
    Private SELInputDimensions_row4 As String
    Private SELInputDimensions_row5 As String
    Private SELInputDimensions_row6 As String
    Private SELInputDimensions_row7 As String
    Private SELInputDimensions_row8 As String
    Private SELInputDimensions_row9 As String
    Private SELInputDimensions_row10 As String
    Private SELInputDimensions_row11 As String
    Private SELInputDimensions_row12 As String
    ''' <summary>
    ''' Rows 10 and 11 keep their unit text in separate fields, apart from their row captions.
    ''' </summary>
    Private SELInputDimensions_row10_Unit As String
    Private SELInputDimensions_row11_Unit As String

    Private SELGeneralParameters_header1 As String
    Private SELGeneralParameters_header2 As String
    Private SELGeneralParameters_row1 As String
    Private SELGeneralParameters_row2 As String
    Private SELGeneralParameters_row3 As String
    Private SELGeneralParameters_row4 As String
    Private SELGeneralParameters_row5 As String
    Private SELGeneralParameters_row6 As String
    Private SELGeneralParameters_row7 As String
    Private SELGeneralParameters_row8 As String
    Private SELGeneralParameters_row9 As String
    Private SELGeneralParameters_row10 As String
    Private SELGeneralParameters_row11 As String

    Private SELStrengths_header1 As String
    Private SELStrengths_header2 As String
    Private SELStrengths_row1 As String
    Private SELStrengths_row2 As String
    Private SELStrengths_row3 As String
    Private SELStrengths_row4 As String
    Private SELStrengths_row5 As String
    Private SELStrengths_row6 As String
    Private SELStrengths_row7 As String
    Private SELStrengths_row8 As String
    Private SELStrengths_row9 As String
    Private SELStrengths_row10 As String
    Private SELStrengths_row11 As String
    ''' <summary>
    ''' Strength rows 6 through 10 are the only strength rows with a separate unit string.
    ''' </summary>
    Private SELStrengths_row6_Unit As String
    Private SELStrengths_row7_Unit As String
    Private SELStrengths_row8_Unit As String
    Private SELStrengths_row9_Unit As String
    Private SELStrengths_row10_Unit As String

    Private SELResultDimensions_header1 As String
    Private SELResultDimensions_header2 As String
    Private SELResultDimensions_row1 As String
    Private SELResultDimensions_row2 As String
    Private SELResultDimensions_row3 As String
    Private SELResultDimensions_row4 As String
    Private SELResultDimensions_row5 As String
    Private SELResultDimensions_row6 As String
    Private SELResultDimensions_row7 As String
    Private SELResultDimensions_row8 As String
    Private SELResultDimensions_row9 As String
    Private SELResultDimensions_row10 As String
    Private SELResultDimensions_row11 As String
    Private SELResultDimensions_row12 As String
    Private SELResultDimensions_row13 As String
    Private SELResultDimensions_row14 As String
    Private SELResultDimensions_row15 As String
    ''' <summary>
    ''' The result list mirrors the input list, with separate unit text for rows 10 and 11, out of
    ''' its 15 rows.
    ''' </summary>
    Private SELResultDimensions_row10_Unit As String
    Private SELResultDimensions_row11_Unit As String

    'ASSEMBLY DIMENSIONS Input
    Private ArrayAssemblyDimensionsInput() As Object = New Object(2) {}
    ''' <summary>
    ''' New Object(1) {} makes two elements (indices 0 and 1), the same as ArrayCoilingProcess
    ''' below. The assembly-dimensions array above uses New Object(2) {} and so has three.
    ''' </summary>
    Private ArrayCoilDirection() As Object = New Object(1) {}
    ''' <summary>
    ''' Declaring with (1) gives two strings at indices 0 and 1, not one.
    ''' </summary>
    Private ArrayStrengthCheck(1) As String
    Private ArrayCoilingProcess() As Object = New Object(1) {}


    ''' <summary>
    ''' The upper bound of 20 gives 21 failure-reason slots, indices 0 through 20.
    ''' </summary>
    Private ArrayFailReasons(20) As String

    Private FailureReasonNumbers As String = "##0##"

    'Initialize string for Material selection
    Public ArrayMaterial() As String

    'This variable will be used to see if any springs were created in this session.
    Private MyStartDocCount As Short

    'To hold status of the loading of Extension Spring on Winforms
    Private loadStatus As Short

    'Declare a variable to hold the API model type
    Private modelView As Integer = 1

    Private G_cboHT_Index As Short

    Private ComponentName As String
    Private strNotApplicable As String
    'string to display "Not applicable"
    Private ArrayYesNo(1) As String
    Private DensityCaption As String
    Private strReport As String
    'Declare a array of strings for the reasons for failure on Report
    Private FailReasonStringsForReport(0) As String
    ''' <summary>
    ''' The flag starts False and stays False unless some code sets it.
    ''' </summary>
    Private InfinityResultPresent As Boolean = False

    Private tempData As Object

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is used. The field initializers
    ''' above have already run by this point.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True, meaning an explicit Dispose call
        ' rather than finalization. The Nothing check covers a form whose designer created no
        ' components container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed in every case, even when there was no container to release.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
