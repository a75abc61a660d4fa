' Part of a Windows Forms form class that releases its designer component container on disposal
' and declares the form's fields. Groups of private strings hold header, row and unit captions,
' one group per result list, and nothing in this part assigns them. Short and Object fields carry
' load and document state, the public caption strings can be set from outside the form, and list
' views, grid columns and their headers are declared WithEvents so that methods with Handles
' clauses can bind to their events. Option Strict Off allows late binding and implicit narrowing
' conversions throughout the class.
Option Strict Off
Option Explicit On

Namespace SpurGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container exists only when the designer created components, so the Nothing check is
        ' needed, and it is disposed only on an explicit Dispose call, because on the finalizer
        ' path (disposing False) managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This call sits outside the If so the base form always releases its window handle and
        ' controls, whichever path called Dispose.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A class-level Dim is Private to this form; this first list has two header captions and
    ''' fourteen row captions, none with a unit.
    ''' </summary>
    Dim SEList1_header1 As String,                SEList1_header2 As String
    Dim SEList1_row1 As String,                    SEList1_row2 As String
    Dim SEList1_row3 As String,                    SEList1_row4 As String
    Dim SEList1_row5 As String,                    SEList1_row6 As String
    Dim SEList1_row7 As String,                    SEList1_row8 As String
    Dim SEList1_row9 As String,                    SEList1_row10 As String
    Dim SEList1_row11 As String,                SEList1_row12 As String
    Dim SEList1_row13 As String,                SEList1_row14 As String
    ''' <summary>
    ''' The second list has three headers but only ten rows, and only rows 4 to 7 get a separate
    ''' unit caption.
    ''' </summary>
    Dim SEList2_header1 As String,              SEList2_header2 As String,                SEList2_header3 As String
    Dim SEList2_row1 As String,                    SEList2_row2 As String,                    SEList2_row3 As String
    Dim SEList2_row4 As String,                    SEList2_row5 As String,                    SEList2_row6 As String
    Dim SEList2_row7 As String,                  SEList2_row8 As String,                  SEList2_row9 As String
    Dim SEList2_row10 As String,                SEList2_row4_unit As String,            SEList2_row5_unit As String
    Dim SEList2_row6_unit As String,        SEList2_row7_unit As String

    ''' <summary>
    ''' General results use three headers and twenty rows without unit captions.
    ''' </summary>
    Dim SELGeneralResults_header1 As String,    SELGeneralResults_header2 As String,    SELGeneralResults_header3 As String
    Dim SELGeneralResults_row1 As String,        SELGeneralResults_row2 As String,        SELGeneralResults_row3 As String
    Dim SELGeneralResults_row4 As String,        SELGeneralResults_row5 As String,        SELGeneralResults_row6 As String
    Dim SELGeneralResults_row7 As String,        SELGeneralResults_row8 As String,        SELGeneralResults_row9 As String
    Dim SELGeneralResults_row10 As String,        SELGeneralResults_row11 As String,        SELGeneralResults_row12 As String
    Dim SELGeneralResults_row13 As String,        SELGeneralResults_row14 As String,        SELGeneralResults_row15 As String
    Dim SELGeneralResults_row16 As String,        SELGeneralResults_row17 As String,        SELGeneralResults_row18 As String
    Dim SELGeneralResults_row19 As String,        SELGeneralResults_row20 As String

    ''' <summary>
    ''' Strength-check rows 1, 3, 5 and 6 carry unit captions, while rows 2 and 4 have none.
    ''' </summary>
    Dim SELStrengthCheck_header1 As String,        SELStrengthCheck_header2 As String,        SELStrengthCheck_header3 As String
    Dim SELStrengthCheck_row1 As String,        SELStrengthCheck_row2 As String,        SELStrengthCheck_row3 As String
    Dim SELStrengthCheck_row4 As String,        SELStrengthCheck_row5 As String,        SELStrengthCheck_row6 As String
    Dim SELStrengthCheck_row1_unit As String,    SELStrengthCheck_row3_unit As String,    SELStrengthCheck_row5_unit As String
    Dim SELStrengthCheck_row6_unit As String

    ''' <summary>
    ''' Every one of the six force rows is paired with its own unit caption.
    ''' </summary>
    Dim SELForces_header1 As String,            SELForces_header2 As String
    Dim SELForces_row1 As String,                SELForces_row2 As String,                SELForces_row3 As String
    Dim SELForces_row4 As String,                SELForces_row5 As String,                SELForces_row6 As String
    Dim SELForces_row1_unit As String,            SELForces_row2_unit As String,            SELForces_row3_unit As String
    Dim SELForces_row4_unit As String,            SELForces_row5_unit As String,            SELForces_row6_unit As String

    ''' <summary>
    ''' Basic dimensions have three headers and nine rows, with no unit captions.
    ''' </summary>
    Dim SELBasicDimensions_header1 As String,    SELBasicDimensions_header2 As String,    SELBasicDimensions_header3 As String
    Dim SELBasicDimensions_row1 As String,        SELBasicDimensions_row2 As String,        SELBasicDimensions_row3 As String
    Dim SELBasicDimensions_row4 As String,        SELBasicDimensions_row5 As String,        SELBasicDimensions_row6 As String
    Dim SELBasicDimensions_row7 As String,        SELBasicDimensions_row8 As String,        SELBasicDimensions_row9 As String

    ''' <summary>
    ''' These Short fields hold 16-bit values, so anything outside -32768 to 32767 overflows when
    ''' assigned.
    ''' </summary>
    Dim MyStartDocType As Short
    Dim MyStartDocCount As Short
    Dim loadStatus As Short
    Dim AR As Short
    Dim Root_Flag As Short
    Dim ComponentName As String
    ''' <summary>
    ''' Being Public, these two captions can be read or replaced by code outside the form.
    ''' </summary>
    Public DensityCaption As String
    Public MaterialCaption As String
    ''' <summary>
    ''' Under Option Strict Off, member calls on this Object field are resolved only at run time.
    ''' </summary>
    Dim tempData As Object
    Dim strErrRelatedPairMissing As String

    ''' <summary>
    ''' WithEvents lets a method handle this control's events through a Handles clause.
    ''' </summary>
    Friend WithEvents LVSpan As ListView
    Friend WithEvents ColSpanNoOfTeeth As ColumnHeader
    Friend WithEvents ColSpanMsrt As ColumnHeader
    Friend WithEvents LVChordalDim As ListView
    Friend WithEvents ColNAme As ColumnHeader
    Friend WithEvents colPinion As ColumnHeader
    Friend WithEvents colGear As ColumnHeader
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' The backlash input grid is declared next to its name and upper and lower tolerance columns.
    ''' </summary>
    Friend WithEvents DGVBacklashInputs As DataGridView
    Friend WithEvents ColName1 As DataGridViewTextBoxColumn
    Friend WithEvents ColUpperTolerance As DataGridViewTextBoxColumn
    Friend WithEvents ColLowerTolerance As DataGridViewTextBoxColumn
    ''' <summary>
    ''' The backlash output list is declared with its minimum and maximum column headers.
    ''' </summary>
    Friend WithEvents LVBacklashOutput As ListView
    Friend WithEvents ColBacklash As ColumnHeader
    Friend WithEvents ColMinimum As ColumnHeader
    Friend WithEvents ColMaximum As ColumnHeader
    ''' <summary>
    ''' These groups and items are declared without WithEvents, so no Handles clause can bind to
    ''' them, and each stays Nothing until assigned.
    ''' </summary>
    Dim ListViewGroup1 As ListViewGroup
    Dim ListViewGroup2 As ListViewGroup
    Dim ListViewItem1 As ListViewItem
    Dim ListViewItem2 As ListViewItem
    Dim ListViewItem3 As ListViewItem
    Dim ListViewItem4 As ListViewItem
    Dim ListViewItem5 As ListViewItem

End Class
End Namespace
