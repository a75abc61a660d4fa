' Declares the fields and lifetime of a tabbed dialog built with Windows Forms. The dialog holds
' buttons, picture boxes, group boxes and four list controls from the imported ActiveX library.
' Column widths for each list control are scaled through a shared helper as field initializers. In
' Visual Basic these run after MyBase.New and before InitializeComponent, so the widths exist
' before any control is built. Dispose releases the component container only on an explicit
' dispose, then always hands off to the base form.
Imports AxSELISTCTRLXLib

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The base Form must be constructed before the field initializers and InitializeComponent
        ' run.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' On a finalizer path (disposing False) only the base class cleans up, because managed
        ' components may already be gone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents groupColumnParameters As System.Windows.Forms.GroupBox
    Friend WithEvents groupLoads As System.Windows.Forms.GroupBox
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents groupSectionalProperties As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisplayFailureReasons As System.Windows.Forms.Button
    Friend WithEvents txtStrengthValidation As System.Windows.Forms.TextBox
    Friend WithEvents lblStrengthValidation As System.Windows.Forms.Label
    Friend WithEvents groupStrengthValidation As System.Windows.Forms.GroupBox
    Friend WithEvents SELLoads As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnOptions As Button
    Friend WithEvents SELStrengthValidation As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents SELColumnParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELSectionalProperties As AxSELISTCTRLXLib.AxSEListCtrlX

#End Region

#Region "Start SEER-STEEL directly on the Columns Dialog"
    ''' <summary>
    ''' Shared, so every instance of this form sees the same value.
    ''' </summary>
    Private Shared mColumns As SEERColumns
    Private MyStartDocType As Short
    Private MyStartDocCount As Short

#End Region

#Region "SELISTCTRLX"
    ''' <summary>
    ''' The upper bound is 2, so the array has three elements, indexed 0 to 2.
    ''' </summary>
    Private hCol(2) As Object
    ''' <summary>
    ''' Each list control gets a pair of widths, _Width1 and _Width2, taken from base pixel counts.
    ''' </summary>
    Private SELColumnParameters_Width1 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(240)
    Private SELColumnParameters_Width2 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(135)
    Private SELLoads_Width1 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(130)
    Private SELLoads_Width2 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(80)
    Private SELSectionalProperties_Width1 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(335)
    Private SELSectionalProperties_Width2 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(285)
    Private SELStrengthValidation_Width1 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(335)
    Private SELStrengthValidation_Width2 As Short = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(285)

#End Region

    ''' <summary>
    ''' Declared without bounds, so these stay Nothing until assigned.
    ''' </summary>
    Private CoefficientOfEndConditionArray() As Object
    Private SafetyFactorArray() As Object
    ''' <summary>
    ''' Starts with one element at index 0.
    ''' </summary>
    Private FailReasonStringsForReport(0) As String 'Array of string to hold failure reasons for the report
    Private tempData As Object

End Class
End Namespace
