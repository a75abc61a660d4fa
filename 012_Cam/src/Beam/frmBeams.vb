' Declares the controls and shared state of a Windows Forms dialog for beam data: tabs, command
' buttons, radio buttons that pick a graph quantity and a plane, picture boxes, and list controls
' for parameters, supports, loads and XY/XZ results. The constructor builds every control through
' InitializeComponent. Dispose releases the designer container and then the base form. Column
' widths for the list controls are computed once per instance from the
' SEERCommon.FileUtils.SEDPIHelperScalePixelsX helper. The remaining fields hold drawing surfaces,
' selection indexes and list bookkeeping that the form's handlers share.
Option Strict Off
Option Explicit On
Imports System.Math
Imports SEERUtility
Imports SEERCommon.LocalizationHelper
Imports System.Resources
Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' VB runs the field initializers after MyBase.New and before InitializeComponent, so the
    ''' scaled widths below already exist when the controls are built.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Call InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' On the finalizer path disposing is False and managed objects are left alone; components
        ' stays Nothing when the designer created no components, so it is checked before use.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not components existed, so the form's own handle and
        ' children are still released.
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these fields, and assigning a new
    ''' control to a field moves those bindings to the new instance.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents groupSections As System.Windows.Forms.GroupBox
    Friend WithEvents groupSupports As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemoveSupport As System.Windows.Forms.Button
    Friend WithEvents btnAddSupport As System.Windows.Forms.Button
    Friend WithEvents picSectionType As System.Windows.Forms.PictureBox
    Friend WithEvents groupGraphOptions As System.Windows.Forms.GroupBox
    Friend WithEvents panelPlanes As System.Windows.Forms.Panel
    Friend WithEvents optSum As System.Windows.Forms.RadioButton
    Friend WithEvents optXZPlane As System.Windows.Forms.RadioButton
    Friend WithEvents optXYPlane As System.Windows.Forms.RadioButton
    Friend WithEvents panelGraphOptions As System.Windows.Forms.Panel
    Friend WithEvents optTension As System.Windows.Forms.RadioButton
    Friend WithEvents optTorsion As System.Windows.Forms.RadioButton
    Friend WithEvents optShear As System.Windows.Forms.RadioButton
    Friend WithEvents optBend As System.Windows.Forms.RadioButton
    Friend WithEvents optDeflection As System.Windows.Forms.RadioButton
    Friend WithEvents optRotation As System.Windows.Forms.RadioButton
    Friend WithEvents optMoment As System.Windows.Forms.RadioButton
    Friend WithEvents optForce As System.Windows.Forms.RadioButton
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtXCoordinate As System.Windows.Forms.TextBox
    Friend WithEvents lblXCoordinate As System.Windows.Forms.Label
    Friend WithEvents groupXZPlaneResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupXYPlaneResults As System.Windows.Forms.GroupBox
    Friend WithEvents groupLoads As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemoveLoad As System.Windows.Forms.Button
    Friend WithEvents btnAddLoad As System.Windows.Forms.Button
    ''' <summary>
    ''' These ActiveX wrappers come from AxSELISTCTRLXLib; the parameter, support, load and both
    ''' result lists share the same control type.
    ''' </summary>
    Friend WithEvents SELBeamParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELSupports As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELLoads As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELResultXZPlane As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents SELResultXYPlane As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents pictureBeam As System.Windows.Forms.PictureBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblZ As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblZZ As System.Windows.Forms.Label
    Friend WithEvents lblYY As System.Windows.Forms.Label
    Friend WithEvents lblXX As System.Windows.Forms.Label
    Friend WithEvents lblXC As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents pictureGraph As System.Windows.Forms.PictureBox
#End Region
    ' variable to hold an instance of the beam class

    Private mUOM As SEERCommon.SEERUnitOfMeasureClass
    ' variables to hold the drawing space
    Dim grBeam As Graphics
    Dim grGraphs As Graphics
    Dim bmpBeam As Bitmap
    Dim bmpGraphs As Bitmap
    ' flag to move the slider
    Dim MoveSlider As Boolean
    ''' <summary>
    ''' VB array bounds are inclusive, so hCol holds three elements, indexed 0 to 2.
    ''' </summary>
    Dim hCol(2) As Object
    ''' <summary>
    ''' Each width is the designer pixel count passed through the scaling helper and narrowed by
    ''' CShort, which throws OverflowException if the result falls outside the Short range.
    ''' </summary>
    Private SELBeamParameters_Width1 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(150))
    Private SELBeamParameters_Width2 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(110))
    ' handling list controls
    Dim ActiveSupportNumber As Short
    ''' <summary>
    ''' The support and load number arrays are declared without bounds, so they stay Nothing until a
    ''' ReDim sizes them.
    ''' </summary>
    Dim vSupportNumber() As Object
    Private SELSupports_Width1 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(105))
    Private SELSupports_Width2 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(75))
    Dim ActiveLoadNumber As Short
    Dim vLoadNumber() As Object
    Private SELLoads_Width1 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(130))
    Private SELLoads_Width2 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SELResultsXYPlane_Width1 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(130))
    Private SELResultsXYPlane_Width2 As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(75))
    ' display grpah for what plane
    Dim GraphSelected As Short ' selected graph
    ''' <summary>
    ''' Both selection indexes start at 0 until a handler assigns them.
    ''' </summary>
    Dim PlaneSelected As Short ' selected plane
    ' this represents database type, where the data must be taken from
    Dim MyStartDocType As Short
    ''' <summary>
    ''' The document type and count start at 0, the Short default.
    ''' </summary>
    Dim MyStartDocCount As Short
    ' variable to keep track of current X coordinate
    Dim XCoordinate As Double
    ' to delete load/support
    Dim tempData As Object
    ''' <summary>
    ''' The explicit zero matches the default Short value, so both tags begin at 0 for every new
    ''' form instance.
    ''' </summary>
    Dim lTagForLoad As Short = 0
    Dim lTagForSupport As Short = 0
End Class
End Namespace
