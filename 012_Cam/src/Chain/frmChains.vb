Imports SEERCommon.FUNCTIONS_GLOBAL_VARIABLES
Imports SEERCommon.ERROR_HANDLER
Imports SEERCommon.FileUtils
Imports SEERCommon.Utils
Imports PriteRa.Utils

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'Width of columns for the SE List Controls
    Private SEListControl1_Header1_width As Short = SEDPIHelperScalePixelsX(165)
    ''' <summary>
    ''' Field initializers run once, when the form object is constructed and before
    ''' InitializeComponent, so these widths keep the scale in effect at that moment and are not
    ''' recomputed later.
    ''' </summary>
    Private SEListControl1_Header2_width As Short = SEDPIHelperScalePixelsX(110)
    ''' <summary>
    ''' The four columns of SEListControl2 add up to 143 + 50 + 50 + 50 = 293 before scaling;
    ''' SEListControl3 uses the same widths.
    ''' </summary>
    Private SEListControl2_Header1_width As Short = SEDPIHelperScalePixelsX(143)
    Private SEListControl2_Header2_width As Short = SEDPIHelperScalePixelsX(50)
    Private SEListControl2_Header3_width As Short = SEDPIHelperScalePixelsX(50)
    Private SEListControl2_Header4_width As Short = SEDPIHelperScalePixelsX(50)
    Private SEListControl3_Header1_width As Short = SEDPIHelperScalePixelsX(143)
    Private SEListControl3_Header2_width As Short = SEDPIHelperScalePixelsX(50)
    Private SEListControl3_Header3_width As Short = SEDPIHelperScalePixelsX(50)
    Private SEListControl3_Header4_width As Short = SEDPIHelperScalePixelsX(50)
    ''' <summary>
    ''' The four columns of SEListControl4 add up to 170 + 40 + 40 + 40 = 290 before scaling, the
    ''' same as SEListControl5.
    ''' </summary>
    Private SEListControl4_Header1_width As Short = SEDPIHelperScalePixelsX(170)
    Private SEListControl4_Header2_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl4_Header3_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl4_Header4_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl5_Header1_width As Short = SEDPIHelperScalePixelsX(170)
    Private SEListControl5_Header2_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl5_Header3_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl5_Header4_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl6_Header1_width As Short = SEDPIHelperScalePixelsX(170)
    Private SEListControl6_Header2_width As Short = SEDPIHelperScalePixelsX(120)
    Private SEListControl7_Header1_width As Short = SEDPIHelperScalePixelsX(180)
    Private SEListControl7_Header2_width As Short = SEDPIHelperScalePixelsX(90)
    Private SEListControl8_Header1_width As Short = SEDPIHelperScalePixelsX(190)
    Private SEListControl8_Header2_width As Short = SEDPIHelperScalePixelsX(100)
    ''' <summary>
    ''' The four columns of SEListControl9 add up to 150 + 40 + 40 + 40 = 270 before scaling.
    ''' </summary>
    Private SEListControl9_Header1_width As Short = SEDPIHelperScalePixelsX(150)
    Private SEListControl9_Header2_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl9_Header3_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl9_Header4_width As Short = SEDPIHelperScalePixelsX(40)
    Private SEListControl10_Header1_width As Short = SEDPIHelperScalePixelsX(150)
    Private SEListControl10_Header2_width As Short = SEDPIHelperScalePixelsX(120)

    'True/false strings for the SE List Controls
    Public strYesNo(1) As String
    Public DensityCaption As String
    'Page count starts at 1, matches tab numbers
    Private MyStartDocType, MyStartDocCount As Short
    ' Initial Page
    Private loadStatus As Short
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl1_header1, SEListControl1_header2 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl1_row1, SEListControl1_row2, SEListControl1_row3, SEListControl1_row4, SEListControl1_row5, SEListControl1_row6, SEListControl1_row6_Unit As String
    Private SEListControl1_row7, SEListControl1_row8, SEListControl1_row9, SEListControl1_row10, SEListControl1_row11, SEListControl1_row12, SEListControl1_row13 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl2_header1, SEListControl2_header2, SEListControl2_header3, SEListControl2_header4 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl2_row1, SEListControl2_row2 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl3_header1, SEListControl3_header2, SEListControl3_header3, SEListControl3_header4 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl3_row1, SEListControl3_row2, SEListControl3_row3 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl4_header1, SEListControl4_header2, SEListControl4_header3, SEListControl4_header4 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl4_row1, SEListControl4_row2, SEListControl4_row3, SEListControl4_row4, SEListControl4_row5 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl5_header1, SEListControl5_header2, SEListControl5_header3, SEListControl5_header4 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl5_row1, SEListControl5_row2, SEListControl5_row3 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl6_header1, SEListControl6_header2 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl6_row1, SEListControl6_row2, SEListControl6_row3, SEListControl6_row4, SEListControl6_row5, SEListControl6_row6, SEListControl6_row7, SEListControl6_row8 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl7_header1, SEListControl7_header2 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl7_row1, SEListControl7_row2, SEListControl7_row3, SEListControl7_row4, SEListControl7_row5, SEListControl7_row5_Unit, SEListControl7_row6, SEListControl7_row6_Unit, SEListControl7_row7, SEListControl7_row7_Unit, SEListControl7_row8, SEListControl7_row9, SEListControl7_row10 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl8_header1, SEListControl8_header2 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl8_row1, SEListControl8_row2, SEListControl8_row3, SEListControl8_row4, SEListControl8_row5, SEListControl8_row6, SEListControl8_row7, SEListControl8_row8, SEListControl8_row9 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl9_header1, SEListControl9_header2, SEListControl9_header3, SEListControl9_header4 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl9_row1, SEListControl9_row2, SEListControl9_row3, SEListControl9_row4, SEListControl9_row5, SEListControl9_row6 As String
    'String variables to set the column headings in the list control on the Display Part Information form.
    Private SEListControl10_header1, SEListControl10_header2 As String
    'String variables to load the list control with data on the Display Part Information form.
    Private SEListControl10_row1, SEListControl10_row2, SEListControl10_row5, SEListControl10_row6, SEListControl10_row7 As String
    'String variable to initialize the initial failure to nothing
    Dim ArrayFailReasons(20) As String
    Dim FailureReasonNumbers As String = "##1##2##4##2##6"
    'Variable DisplayFailureFormCaption to contain caption to be displayed in the Display Failure form for this program.  
    'Variable DisplayFailureFormListBoxHeading to contain heading for the list box  
    'These captions are specified in each program where it is called in its specific module.  
    'REF: frmDisplayFailures.vb
    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String

    Private ComponentName As String

    ''' <summary>
    ''' Each form instance gets its own SEERChains object, created along with the form.
    ''' </summary>
    Private Chains As New SEERChains
    ''' <summary>
    ''' A Visual Basic array bound is the upper index, not the count, so this holds one element at
    ''' index 0; ArrayFailReasons(20) holds 21 and strYesNo(1) holds two.
    ''' </summary>
    Dim FailReasonStringsForReport(0) As String
    ''' <summary>
    ''' Three file names fit here, at indexes 0 to 2.
    ''' </summary>
    Dim PartFileNames(2) As String
    ''' <summary>
    ''' Both flags start False for every new instance of the form.
    ''' </summary>
    Dim ThreadSuspendFlag As Boolean = False
    Dim InfinityResultPresent As Boolean = False
    Dim tempData As Object

#End Region

    ''' <summary>
    ''' Every control field below stays Nothing until InitializeComponent assigns it, so nothing may
    ''' use a control before this call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Controls"
    ''' <summary>
    ''' Dispose releases only what has been added to this container.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' When disposing is False the call comes from the finalizer, so managed objects must not be
    ''' touched; components is Nothing when no component was added to it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class must be called in every case so its own handles are released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' With WithEvents, handlers declared with Handles stay attached to whatever control is
    ''' assigned to the field, and Friend lets other code in this assembly reach it.
    ''' </summary>
    Friend WithEvents btnCalculate As Button
    Friend WithEvents btnCreate As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents lbl As Label
    Friend WithEvents TabPage1 As TabPage
    ''' <summary>
    ''' Unlike the other buttons this one is Private, so only this class can reach it.
    ''' </summary>
    Private WithEvents btnOpion As Button
    Private WithEvents pictureDesignParameters As PictureBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents groupCalculatedResults As GroupBox
    Friend WithEvents groupCalculatedResults2 As GroupBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents groupStrengthValidation As GroupBox
    ''' <summary>
    ''' These are hosted ActiveX wrappers; like every Windows Forms control they may only be used
    ''' from the thread that created the form.
    ''' </summary>
    Friend WithEvents SEListControl7 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnDisplayFailuerForm As Button
    Friend WithEvents txtStrengthCheck As TextBox
    Friend WithEvents lblStrengthValidation As Label
    Friend WithEvents groupCalculatedResults1 As GroupBox
    Friend WithEvents SEListControl4 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents groupDimensions As GroupBox
    Friend WithEvents radioMin As RadioButton
    Friend WithEvents radioMax As RadioButton
    Friend WithEvents lblDimensions As Label
    Friend WithEvents groupDimensions2 As GroupBox

#End Region
End Class
End Namespace
