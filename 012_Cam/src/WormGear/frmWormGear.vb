' Holds the designer-side half of the worm gear form: the control fields, the disposal routine,
' and the module-level state that the form's logic shares. Each numbered list control has a
' matching block of fields: column widths computed once through a DPI scaling helper, plus header
' and row caption strings. A single SEERWormGear object, arrays of failure reason strings and
' report and caption strings live alongside these. Field initializers run before the constructor
' body, so the scaled widths and the calculation object already exist when InitializeComponent
' builds the controls.
Namespace WormGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call (disposing True) releases the component container; the
        ' finalizer path skips managed objects. The Nothing check covers a form whose container
        ' was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose always runs, even when components is Nothing, so the form's own window
        ' handle and child controls are still released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls' events, and Friend exposes them to
    ''' code in the same assembly.
    ''' </summary>
    Friend WithEvents groupDesignParameters As System.Windows.Forms.GroupBox
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents groupDesignParameters2 As System.Windows.Forms.GroupBox
    Friend WithEvents groupDesignParameters1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The list controls are ActiveX wrappers; the number in each control's name matches the
    ''' SEListControlN field block that supplies its widths and captions.
    ''' </summary>
    Friend WithEvents SEListCtrl1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupCalculatedResults As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents groupCalculatedResults3 As System.Windows.Forms.GroupBox
    Friend WithEvents groupCalculatedResults1 As System.Windows.Forms.GroupBox
    Friend WithEvents SEListCtrl4 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Friend WithEvents groupCalculatedResults4 As System.Windows.Forms.GroupBox
    Friend WithEvents groupCalculatedDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents SEListCtrl2 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListCtrl8 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupDesignParameters3 As System.Windows.Forms.GroupBox
    Friend WithEvents groupCalculatedResults2 As System.Windows.Forms.GroupBox
    Friend WithEvents SEListCtrl5 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListCtrl6 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListCtrl7 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents chkUser As System.Windows.Forms.CheckBox

#Region "Module level variables declarations"
    ''' <summary>
    ''' Widths are computed once, when the form object is built, through the DPI helper, so columns
    ''' keep their physical size on scaled displays. CShort rounds a fractional result to the
    ''' nearest even whole number and throws OverflowException if the value falls outside the Short
    ''' range.
    ''' </summary>
    Private SEListControl1_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(175))
    Private SEListControl1_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))
    ''' <summary>
    ''' Caption strings are Nothing until assigned. The _unit fields keep unit text apart from the
    ''' row label so each can be set on its own.
    ''' </summary>
    Dim SEListControl1_header1 As String
    Dim SEListControl1_header2 As String
    Dim SEListControl1_row1 As String
    Dim SEListControl1_row2 As String
    Dim SEListControl1_row3 As String
    Dim SEListControl1_row3_unit As String
    Dim SEListControl1_row4 As String
    Dim SEListControl1_row5 As String
    Dim SEListControl1_row6 As String
    Dim SEListControl1_row7 As String
    Dim SEListControl1_row7_unit As String
    Dim SEListControl1_row8 As String
    Dim SEListControl1_row8_unit As String
    Dim SEListControl1_row9 As String
    Dim SEListControl1_row10 As String

    ''' <summary>
    ''' Second list: the same two-column layout as the first, with six rows instead of ten.
    ''' </summary>
    Private SEListControl2_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(175))
    Private SEListControl2_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))
    Dim SEListControl2_header1 As String
    Dim SEListControl2_header2 As String
    Dim SEListControl2_row1 As String
    Dim SEListControl2_row2 As String
    Dim SEListControl2_row3 As String
    Dim SEListControl2_row4 As String
    Dim SEListControl2_row5 As String
    Dim SEListControl2_row6 As String

    ''' <summary>
    ''' The third list uses six equal narrow columns instead of the label-and-value pair used by
    ''' most other lists.
    ''' </summary>
    Private SEListControl3_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SEListControl3_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SEListControl3_Header3_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SEListControl3_Header4_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SEListControl3_Header5_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Private SEListControl3_Header6_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(55))
    Dim SEListControl3_header1 As String
    Dim SEListControl3_header2 As String
    Dim SEListControl3_header3 As String
    Dim SEListControl3_header4 As String
    Dim SEListControl3_header5 As String
    Dim SEListControl3_header6 As String
    ''' <summary>
    ''' The third list carries a single shared unit string for its columns and a tooltip string, not
    ''' per-row captions.
    ''' </summary>
    Dim SEListControl3_ColumnUnitMM As String
    Dim SEListControl3_ToolTip As String

    ''' <summary>
    ''' Fourth list: slightly wider columns (180 and 110) than lists one and two.
    ''' </summary>
    Private SEListControl4_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180))
    Private SEListControl4_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(110))
    Dim SEListControl4_header1 As String
    Dim SEListControl4_header2 As String
    Dim SEListControl4_row1 As String
    Dim SEListControl4_row2 As String
    Dim SEListControl4_row3 As String
    Dim SEListControl4_row4 As String
    Dim SEListControl4_row5 As String
    Dim SEListControl4_row5_unit As String
    Dim SEListControl4_row6 As String
    Dim SEListControl4_row7 As String
    Dim SEListControl4_row8 As String

    Private SEListControl5_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180))
    Private SEListControl5_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(110))
    Dim SEListControl5_header1 As String
    Dim SEListControl5_header2 As String
    Dim SEListControl5_row1 As String
    Dim SEListControl5_row2 As String
    Dim SEListControl5_row3 As String
    Dim SEListControl5_row4 As String
    Dim SEListControl5_row5 As String
    Dim SEListControl5_row6 As String

    ''' <summary>
    ''' Sixth list: a wider label column (200) and a narrower value column (85).
    ''' </summary>
    Private SEListControl6_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(200))
    Private SEListControl6_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(85))
    Dim SEListControl6_header1 As String
    Dim SEListControl6_header2 As String
    Dim SEListControl6_row1 As String
    Dim SEListControl6_row2 As String
    Dim SEListControl6_row3 As String
    Dim SEListControl6_row4 As String
    Dim SEListControl6_row5 As String

    ''' <summary>
    ''' Seventh list: the narrowest value column (65) and the most rows (twelve) among the
    ''' two-column lists.
    ''' </summary>
    Private SEListControl7_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(200))
    Private SEListControl7_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(65))
    Dim SEListControl7_header1 As String
    Dim SEListControl7_header2 As String
    Dim SEListControl7_row1 As String
    Dim SEListControl7_row2 As String
    Dim SEListControl7_row2_unit As String
    Dim SEListControl7_row3 As String
    Dim SEListControl7_row4 As String
    Dim SEListControl7_row5 As String
    Dim SEListControl7_row5_unit As String
    Dim SEListControl7_row6 As String
    Dim SEListControl7_row7 As String
    Dim SEListControl7_row8 As String
    Dim SEListControl7_row9 As String
    Dim SEListControl7_row10 As String
    Dim SEListControl7_row11 As String
    Dim SEListControl7_row12 As String

    ''' <summary>
    ''' The eighth list is the only one with three columns and the widest layout: 280 + 160 + 180 =
    ''' 620 unscaled pixels, with twenty rows.
    ''' </summary>
    Private SEListControl8_Header1_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(280))
    Private SEListControl8_Header2_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(160))
    Private SEListControl8_Header3_width As Short = CShort(SEERCommon.FileUtils.SEDPIHelperScalePixelsX(180))
    Dim SEListControl8_header1 As String
    Dim SEListControl8_header2 As String
    Dim SEListControl8_header3 As String
    Dim SEListControl8_row1 As String
    Dim SEListControl8_row2 As String
    Dim SEListControl8_row3 As String
    Dim SEListControl8_row4 As String
    Dim SEListControl8_row5 As String
    Dim SEListControl8_row6 As String
    Dim SEListControl8_row7 As String
    Dim SEListControl8_row8 As String
    Dim SEListControl8_row9 As String
    Dim SEListControl8_row10 As String
    Dim SEListControl8_row11 As String
    Dim SEListControl8_row12 As String
    Dim SEListControl8_row13 As String
    Dim SEListControl8_row14 As String
    Dim SEListControl8_row15 As String
    Dim SEListControl8_row16 As String
    Dim SEListControl8_row17 As String
    Dim SEListControl8_row18 As String
    Dim SEListControl8_row19 As String
    Dim SEListControl8_row20 As String

    ''' <summary>
    ''' One calculation object is created for each form instance, during field initialization and
    ''' before InitializeComponent runs.
    ''' </summary>
    Dim WormGear As SEERWormGear = New SEERWormGear()

    Dim MyStartDocType As Short
    Dim MyStartDocCount As Short
    Dim loadStatus As Short

    ''' <summary>
    ''' VB array bounds are upper indexes, so this array holds 11 elements, indexed 0 through 10.
    ''' </summary>
    Dim ArrayFailReasons(10) As String
    Dim FailureReasonNumbers As String = "##1##2##4##2##6"

    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String
    Dim DataGridRowIndex As Integer
    ''' <summary>
    ''' Declared with bound 0, so it starts with exactly one element; it must be resized with ReDim
    ''' before it can hold more.
    ''' </summary>
    Dim FailReasonStringsForReport(0) As String

    Dim ComponentName As String
    Public DensityCaption As String
    Public WormCaption As String
    Public strReport As String
    ''' <summary>
    ''' Bound 1 gives two elements, at indexes 0 and 1.
    ''' </summary>
    Dim strYesNo(1) As String
    Dim strNotApplicable As String
    ''' <summary>
    ''' Starts False for every new form instance.
    ''' </summary>
    Private InfinityResultPresent As Boolean = False

    ''' <summary>
    ''' Typed as Object, so member access on it is late-bound and resolved at run time.
    ''' </summary>
    Dim tempData As Object

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control field is used; until then every WithEvents
    ''' control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
