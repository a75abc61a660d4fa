#Region " Imports Statements "

Imports System.Math
Imports System.Runtime.InteropServices


Imports SEERCommon
Imports SEERCommon.LocalizationStrings
Imports SEERCommon.StringTableIndexes
Imports SEERModel
Imports SEERModel.SEERNullable


#End Region


Namespace Cam
Partial Friend Class frmCams32
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Creates the form and builds its designer controls, which must exist before any list, picture
    ''' box or button is used.
    ''' </summary>
    Public Sub New()
        ' The base Form constructor runs first, and the field initializers below run right after
        ' it, before InitializeComponent creates any control.
        MyBase.New()
        InitializeComponent()
    End Sub

	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnCreate As System.Windows.Forms.Button
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Releases the designer's component container only on an explicit Dispose, not during
	''' finalization, then always lets the base Form release its own resources.
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The designer creates the components container only when some component needs it, so
            ' it can still be Nothing here.
            If components IsNot Nothing Then components.Dispose()
        End If
		' This is outside the If, so the base class is disposed on both the explicit and the
		' finalizer path.
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Image1 As System.Windows.Forms.PictureBox

    Friend WithEvents groupDesignParameters As System.Windows.Forms.GroupBox
    Public WithEvents frmCamParameter As System.Windows.Forms.GroupBox
    Public WithEvents SELCamParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents frmCamLoads As System.Windows.Forms.GroupBox
    Public WithEvents SELCamLoads As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents frmSegmentSettings As System.Windows.Forms.GroupBox
    Public WithEvents SELSegmentSettings As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents frmMaxValResults As System.Windows.Forms.GroupBox
    Public WithEvents SELMaxValResults As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents frmGraphOptions As System.Windows.Forms.GroupBox
    Public WithEvents chkJerk As System.Windows.Forms.CheckBox
    Public WithEvents chkVelocity As System.Windows.Forms.CheckBox
    Public WithEvents chkAcceleration As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplacement As System.Windows.Forms.CheckBox
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Line4 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents cboSegment As System.Windows.Forms.ComboBox
    Public WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents picCamProfileDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents picGraphDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents testPBox As System.Windows.Forms.PictureBox
    Public WithEvents lblStartAngle As System.Windows.Forms.Label
    Friend WithEvents btnSetMaterial As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
#End Region

#Region " Module Level Variable Declarations for Form"

    Private AssemblyBeginErr As String

    '***************************************************************************************************
    ' global strings used in income/outcome tests for SELStringList
    Dim ErrString1 As String
    Dim ErrString2 As String
    Dim ErrString3 As String
    Dim ErrString4 As String

    Private SELCamParameters_header1 As String
    Private SELCamParameters_header2 As String
    Private SELCamParameters_header3 As String
    Private SELCamParameters_row1 As String
    Private SELCamParameters_row2 As String
    Private SELCamParameters_row3 As String
    Private SELCamParameters_row4 As String
    Private SELCamParameters_row5 As String
    Private SELCamParameters_row6 As String
    Private SELCamParameters_row7 As String
    Private SELCamParameters_row8 As String
    Private SELCamParameters_row9 As String

    ' units with parameters
    Private SELCamParameters_row6_unit As String
    ''' <summary>
    ''' Of the nine parameter rows, only rows 6 and 7 have a unit string.
    ''' </summary>
    Private SELCamParameters_row7_unit As String

    Private SELCamLoads_header1 As String
    Private SELCamLoads_header2 As String
    Private SELCamLoads_header3 As String
    Private SELCamLoads_row1 As String
    Private SELCamLoads_row2 As String
    Private SELCamLoads_row3 As String

    ' units with Loads
    Private SELCamLoads_row1_unit As String
    Private SELCamLoads_row2_unit As String
    Private SELCamLoads_row3_unit As String


    ''' <summary>
    ''' The segment settings list has seven rows and no unit strings.
    ''' </summary>
    Private SELSegSettings_header1 As String
    Private SELSegSettings_header2 As String
    Private SELSegSettings_header3 As String
    Private SELSegSettings_row1 As String
    Private SELSegSettings_row2 As String
    Private SELSegSettings_row3 As String
    Private SELSegSettings_row4 As String
    Private SELSegSettings_row5 As String
    Private SELSegSettings_row6 As String
    Private SELSegSettings_row7 As String

    Private SELMaxValResults_header1 As String
    Private SELMaxValResults_header2 As String
    Private SELMaxValResults_header3 As String
    Private SELMaxValResults_row1 As String
    Private SELMaxValResults_row2 As String
    Private SELMaxValResults_row3 As String
    Private SELMaxValResults_row4 As String
    Private SELMaxValResults_row5 As String
    Private SELMaxValResults_row6 As String
    Private SELMaxValResults_row7 As String
    Private SELMaxValResults_row8 As String
    Private SELMaxValResults_row9 As String

    ' units with MaxVal
    Private SELMaxValResults_row2_unit As String
    ''' <summary>
    ''' Of the nine max-value rows, rows 1, 5 and 9 have no unit string.
    ''' </summary>
    Private SELMaxValResults_row3_unit As String
    Private SELMaxValResults_row4_unit As String
    Private SELMaxValResults_row6_unit As String
    Private SELMaxValResults_row7_unit As String
    Private SELMaxValResults_row8_unit As String

    ''' <summary>
    ''' Column widths are fixed pixel values passed through SEDPIHelperScalePixelsX once, while the
    ''' form is being constructed and before InitializeComponent runs. A change of scale after that
    ''' does not change them.
    ''' </summary>
    Private CamParamHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180)
    Private CamParamHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(90)

    ''' <summary>
    ''' Only the first two header columns of each list get a stored width.
    ''' </summary>
    Private CamLoadsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(200)
    Private CamLoadsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(90)

    Private SegmentSettingsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(125)
    Private SegmentSettingsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(125)

    Private MaxValueResultsHeader1width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(125)
    Private MaxValueResultsHeader2width As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)
    ''' <summary>
    ''' Array for storing the profile
    ''' </summary>
    Private profileStr(11) As Object

    ''' <summary>
    ''' Start document type
    ''' </summary>
    Private MyStartDocType As Short

    ''' <summary>
    ''' Start document count
    ''' </summary>
    Private MyStartDocCount As Short
    ''' <summary>
    ''' status of loading the data.
    ''' </summary>
    Private loadStatus As Short
    Private Seg0_X As Single
    ''' <summary>
    ''' These are scaled once at construction, like the column widths. Seg0_X has no initializer and
    ''' starts at 0.
    ''' </summary>
    Private Seg1_LastPoint As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(121)
    Private Seg2_LastPoint As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(241)
    ''' <summary>
    ''' holds the current SEERCam data
    ''' </summary>
    Public Cam As SEERCam = New SEERCam()

    ''' <summary>
    ''' the graphics object for the graph display picturebox
    ''' </summary>
    Private objGraphicsGraphDisplay As Graphics

    ''' <summary>
    ''' the bitmap for the graph display picturebox
    ''' </summary>
    Private objBitmapGraphDisplay As Bitmap

    ''' <summary>
    ''' the scale factor for the width of the graph display picturebox
    ''' </summary>
    Private ScaleWidth_GraphDisplay As Single

    ''' <summary>
    ''' the scale factor for the height of the graph display picturebox
    ''' </summary>
    Private ScaleHeight_GraphDisplay As Single

    ''' <summary>
    ''' the graphics object for the Cam Profile display picturebox
    ''' </summary>
    Private objGraphicsCamProfile As Graphics
    ''' <summary>
    ''' the bitmap for the Cam Profile display picturebox
    ''' </summary>
    Private objBitmapCamProfile As Bitmap

    ''' <summary>
    ''' the scale factor for the width of the Cam Profile display picturebox
    ''' </summary>
    Private ScaleWidth_CamProfileDisplay As Single

    ''' <summary>
    ''' the scale factor for the height of the Cam Profile display picturebox
    ''' </summary>
    Private ScaleHeight_CamProfileDisplay As Single

    ''' <summary>
    ''' Used to draw on the graphic displays.
    ''' </summary>
    Private generalPen As Pen = New Pen(Color.Tomato)
    ''' <summary>
    ''' the graphics object for the test labels picturebox
    ''' </summary>
    Private objGraphicsTestLabels As Graphics
    ''' <summary>
    ''' the bitmap for the test labels picturebox
    ''' </summary>
    Private objBitmapTestLabels As Bitmap
    ''' <summary>
    ''' array of string containing reason when calculation failed.
    ''' </summary>
    Private FailReasonStringsForReport(0) As String
    Private ComponentName As String
    Private DensityCaption As String
    ''' <summary>
    ''' String for Report
    ''' </summary>
    Private strReport As String
    ''' <summary>
    ''' flag to indicate whether max result value in infinity.
    ''' </summary>
    Private InfinityResultPresent As Boolean = False
    ''' <summary>
    ''' temp data type
    ''' </summary>
    Private tempData As Object

#End Region
End Class
End Namespace
