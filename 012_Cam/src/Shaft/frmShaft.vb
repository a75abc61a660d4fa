' A Windows Forms partial class that sets up the form and declares its controls and state. The
' constructor calls InitializeComponent, which must build the controls before anything else
' touches them. Dispose releases the designer's component container. The variable region holds
' caption and row strings for five list controls, column widths scaled for screen DPI, numeric
' arrays, paired Graphics and Bitmap objects, and counters and flags. These fields start as
' Nothing, zero or False until the form's other members assign them.
#Region "Imports"

Imports System.Globalization
Imports PriteRa.Shared.Global_Shared
Imports SEERCommon.Shared.Common_Shared
Imports PriteRa.Shared
Imports SEERCommon.FileUtils
Imports PriteRa.Shaft
Imports SEERModel.Shaft

Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports PriteRa
Imports SEERCommon
Imports CultureInfo = System.Globalization.CultureInfo

#End Region
Namespace Shaft
Partial Class frmShaft
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New runs first, then field initializers such as the scaled column widths, then
    ''' InitializeComponent. Code added below it can rely on every WithEvents control already
    ''' existing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are disposed only when disposing is True. On the finalizer path it is False,
        ' and other managed objects may already have been collected.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs in both cases, so it must stay outside the If block.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers with Handles clauses bind to these fields. Assigning a different
    ''' control to a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents btnCalculate As Button
    Friend WithEvents btnCreate As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents groupShaftParameters As GroupBox
    Friend WithEvents lblSection As Label
    Friend WithEvents cboSection As ComboBox
    Friend WithEvents optFeatureLeft As RadioButton
    Friend WithEvents optFeatureRight As RadioButton
    Friend WithEvents btnAddBefore As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnAddAfter As Button
    Friend WithEvents btnAddLoad As Button
    Friend WithEvents btnRemoveLoad As Button
    Friend WithEvents pictCalRes As PictureBox
    Friend WithEvents groupGraphOptions As GroupBox
    Friend WithEvents lblXCoordinate As Label
    Friend WithEvents lblValue As Label
    Friend WithEvents txtXCoordinate As TextBox
    Friend WithEvents txtValue As TextBox
    Friend WithEvents groupXYPlane As GroupBox
    Friend WithEvents groupXZPlane As GroupBox
    Friend WithEvents lbl As Label
    Friend WithEvents groupSupportParameters As GroupBox
    Friend WithEvents btnAddSupport As Button
    Friend WithEvents btnRemoveSupport As Button
    Friend WithEvents groupLoadParameters As GroupBox
    Friend WithEvents lblX As Label
    Friend WithEvents lblY As Label
    Friend WithEvents lblZ As Label
    Friend WithEvents lblXX As Label
    Friend WithEvents lblYY As Label
    Friend WithEvents lblZZ As Label
    Friend WithEvents picShaft As PictureBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents imageSectionType As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents optTension As RadioButton
    Friend WithEvents optTorsion As RadioButton
    Friend WithEvents optShear As RadioButton
    Friend WithEvents optBend As RadioButton
    Friend WithEvents optDeflection As RadioButton
    Friend WithEvents optRotation As RadioButton
    Friend WithEvents optMoment As RadioButton
    Friend WithEvents optForce As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents optSum As RadioButton
    Friend WithEvents optXZPlane As RadioButton
    ''' <summary>
    ''' These five list controls are ActiveX controls wrapped by an AxHost-style interop class. They
    ''' need the registered COM control to be present when InitializeComponent creates them.
    ''' </summary>
    Friend WithEvents SELSupports As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELShaftParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELLoads As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELResultsXZPlane As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELResultsXYPlane As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnSetMaterial As Button
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents optXYPlane As RadioButton
#End Region

#Region " Variable Declarations "

    ''' <summary>
    ''' Shared means one value for the whole class, so every open instance of this form reads and
    ''' writes the same object.
    ''' </summary>
    Private Shared mShaft As SEERShafts
    Private loadStatus As Short
    ''' <summary>
    ''' These caption strings start as Nothing. Anything that shows them in the list controls needs
    ''' them assigned first.
    ''' </summary>
    Private SELShaftParameters_Header1 As String
    Private SELShaftParameters_Header2 As String
    Private SELShaftParameters_Header3 As String
    Private SELShaftParameters_Row1 As String
    Private SELShaftParameters_Row2 As String
    Private SELShaftParameters_Row3 As String
    Private SELRingGroove_Row1 As String
    Private SELRingGroove_Row2 As String
    Private SELRingGroove_Row3 As String
    Private SELRingGroove_Row4 As String
    Private SELKeyway_Row1 As String
    Private SELKeyway_Row2 As String
    Private SELKeyway_Row3 As String
    Private SELKeyway_Row4 As String
    Private SELLocknut_Row1 As String
    Private SELLocknut_Row2 As String
    Private SELLocknut_Row3 As String
    Private SELLocknut_Row4 As String
    Private SELLocknut_Row5 As String
    Private SELLocknut_Row6 As String
    Private SELCone_Row1 As String
    ''' <summary>
    ''' The field initializer runs once per form instance before InitializeComponent. It scales a
    ''' base pixel width, for example 135 for the first column, through the DPI helper. The result
    ''' is narrowed to Short, so it must stay below 32768.
    ''' </summary>
    Private ShaftParametersHeader1_Width As Short = SEDPIHelperScalePixelsX(135)
    Private ShaftParametersHeader2_Width As Short = SEDPIHelperScalePixelsX(95)
    Private SELSupports_Header1 As String
    Private SELSupports_Header2 As String
    Private SELSupports_Header3 As String
    Private SELSupports_Row1 As String
    Private SELSupports_Row2 As String
    Private SELSupports_Row3 As String
    Private SELSupports_Row4 As String
    ''' <summary>
    ''' Each list control gets its own pair of scaled widths for its first two columns.
    ''' </summary>
    Private SupportsHeader1_Width As Short = SEDPIHelperScalePixelsX(125)
    Private SupportsHeader2_Width As Short = SEDPIHelperScalePixelsX(75)
    Private SELLoads_Header1 As String
    Private SELLoads_Header2 As String
    Private SELLoads_Header3 As String
    Private SELLoads_Row1 As String
    Private SELLoads_Row2 As String
    Private SELLoads_Row3 As String
    Private SELLoads_Row4 As String
    Private SELLoads_Row5 As String
    Private SELLoads_Row6 As String
    Private SELLoads_Row7 As String
    Private SELLoads_Row8 As String
    Private SELLoads_Row9 As String
    Private LoadsHeader1_Width As Short = SEDPIHelperScalePixelsX(115)
    Private LoadsHeader2_Width As Short = SEDPIHelperScalePixelsX(84)
    Private SELResultsXYPlane_Header1 As String
    Private SELResultsXYPlane_Header2 As String
    Private SELResultsXYPlane_Header3 As String
    Private SELResultsXYPlane_Row As String
    ''' <summary>
    ''' The XY and XZ results lists use the same base widths, 130 and 150, so their columns line up.
    ''' </summary>
    Private ResultsXYPlaneHeader1_Width As Short = SEDPIHelperScalePixelsX(130)
    Private ResultsXYPlaneHeader2_Width As Short = SEDPIHelperScalePixelsX(150)
    Private SELResultsXZPlane_Header1 As String
    Private SELResultsXZPlane_Header2 As String
    Private SELResultsXZPlane_Header3 As String
    Private SELResultsXZPlane_Row As String
    Private ResultsXZPlaneHeader1_Width As Short = SEDPIHelperScalePixelsX(130)
    Private ResultsXZPlaneHeader2_Width As Short = SEDPIHelperScalePixelsX(150)
    Private strReactionAtSupport As String
    Private strRotationAtSupport As String
    Private strDeflectionAtLoad As String
    Private strUnit_kgperm3 As String
    Private strUnit_Nm As String
    Private strUnit_N As String
    Private strUnit_rad As String
    ''' <summary>
    ''' With no As clause, this field is typed Object.
    ''' </summary>
    Private strUnit_mm
    Private errorStringTorque As String
    Private errorStringDistance As String
    Private errorStringPartCreation As String
    Private errStr1 As String
    Private errStr2 As String
    Private errStr3 As String
    Private errStr4 As String
    Private errStrModelFailed As String
    Private errKeyway As String
    Private errRingGroove As String
    Private errLocknutLeft As String
    Private errLocknutRight As String
    ''' <summary>
    ''' VB array bounds are upper indexes, so hCol holds three elements (0 to 2) and sectionTypeStr
    ''' holds five (0 to 4).
    ''' </summary>
    Private hCol(2) As Object
    Private sectionTypeStr(4) As Object
    ''' <summary>
    ''' These Object arrays have no size, so they are Nothing until assigned or ReDim'd. Code must
    ''' do that before indexing them.
    ''' </summary>
    Private supportNumberArray As Object()
    Private loadNumberArray As Object()
    Private elementNumberArray As Object()
    Private activeSupport As Short
    Private GraphType As Short
    Private PlaneSelected As Short
    Private DragSlider As Boolean
    Private NoOfShaftDiv As Double
    Private ScrollSectionFlag As Boolean
    ''' <summary>
    ''' Each quantity has an unsized array for the XY plane, the XZ plane and a sum, plus one
    ''' unsuffixed array. All are Nothing until sized.
    ''' </summary>
    Private arrRotation() As Double
    Private arrRotation_XY() As Double
    Private arrRotation_XZ() As Double
    Private arrRotation_Sum() As Double
    Private arrDeflectionValue() As Double
    Private arrDeflection_XY() As Double
    Private arrDeflection_XZ() As Double
    Private arrDeflection_Sum() As Double
    Private arrMomentValue() As Double
    Private arrMoment_XY() As Double
    Private arrMoment_XZ() As Double
    Private arrMoment_Sum() As Double

    ''' <summary>
    ''' These two Short fields start at zero until assigned.
    ''' </summary>
    Private MyStartDocType As Short
    Private MyStartDocCount As Short

    ''' <summary>
    ''' Each Graphics field has a matching Bitmap field. All four are Nothing until created.
    ''' </summary>
    Private objGraphics_ShaftDrawing As Graphics
    Private objBitmap_ShaftDrawing As Bitmap
    Private objGraphics_GraphDrawing As Graphics
    Private objBitmap_GraphDrawing As Bitmap

    ''' <summary>
    ''' This flag defaults to False, so the first time it is checked it reads False.
    ''' </summary>
    Private FormActivatedForFirstTime As Boolean
    Private XCoordinate As Double

    ''' <summary>
    ''' The declared upper bound 0 gives one element, so adding more entries needs a ReDim Preserve.
    ''' </summary>
    Private FailReasonStringsForReport(0) As String
    Private ComponentName As String
    ''' <summary>
    ''' strYesNo holds two public elements, indexes 0 and 1, that other classes can read or replace.
    ''' </summary>
    Public strYesNo(1) As String
    Private strReport As String
    Public DensityCaption As String
    ''' <summary>
    ''' XYZArray holds three strings, indexes 0 to 2.
    ''' </summary>
    Private XYZArray(2) As String

    ''' <summary>
    ''' The two tag counters and the section index start explicitly at zero as Short. Incrementing
    ''' one past 32767 raises an overflow.
    ''' </summary>
    Private lTagForLoad As Short = 0
    Private lTagForSupport As Short = 0
    Private Section_SelectedIndex As Short = 0
#End Region

End Class

End Namespace
