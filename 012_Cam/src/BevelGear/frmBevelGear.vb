' Declares part of a Windows Forms form class. Its Dispose override frees the designer component
' container before the base form cleans up. The rest is form-level state with no logic of its own:
' caption strings for the headers, rows and units of several lists, counters and status flags of
' type Short, gear-dimension values of type Double, and public caption and standard strings.
Imports SEERModel.Seer4ChamberingDX
Imports ModuleAppUpdate.clsUpdate
Imports SEERModel
Imports System.Runtime.InteropServices
Imports SEERCommon.Custom_Control
Imports SEERModel.Seer_XML_DL
Imports SEERModel.Common

Namespace BevelGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBevelGear
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True, meaning Dispose was called from
        ' code rather than from finalization. The Nothing check covers a form where the designer
        ' never created the container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own resources are released even when the
        ' container was skipped.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Header and row captions are plain String fields with no initializer. Each stays Nothing
    ''' until assigned, so code that reads one before it is set gets Nothing, not an empty string.
    ''' </summary>
    Dim SEList1_header1 As String
    Dim SEList1_header2 As String

    Dim SEList1_row1 As String
    Dim SEList1_row2 As String
    Dim SEList1_row3 As String
    Dim SEList1_row4 As String
    Dim SEList1_row5 As String
    Dim SEList1_row6 As String
    Dim SEList1_row7 As String
    Dim SEList1_row8 As String
    Dim SEList1_row9 As String
    Dim SEList1_row10 As String
    Dim SEList1_row11 As String
    Dim SEList1_row12 As String

    Dim SEList2_header1 As String
    Dim SEList2_header2 As String
    Dim SEList2_header3 As String

    Dim SEList2_row1 As String
    Dim SEList2_row2 As String
    Dim SEList2_row3 As String
    Dim SEList2_row4 As String
    Dim SEList2_row5 As String
    Dim SEList2_row6 As String
    Dim SEList2_row7 As String
    Dim SEList2_row8 As String

    ''' <summary>
    ''' Unit captions exist here only for rows 3, 4 and 5 of SEList2; the other rows have no unit
    ''' field.
    ''' </summary>
    Dim SEList2_row3_unit As String
    Dim SEList2_row4_unit As String
    Dim SEList2_row5_unit As String

    Dim SELStrengthCheck_header1 As String
    Dim SELStrengthCheck_header2 As String
    Dim SELStrengthCheck_header3 As String

    Dim SELStrengthCheck_row1 As String
    Dim SELStrengthCheck_row2 As String
    Dim SELStrengthCheck_row3 As String
    Dim SELStrengthCheck_row4 As String
    Dim SELStrengthCheck_row5 As String
    Dim SELStrengthCheck_row6 As String

    ''' <summary>
    ''' Only rows 1 and 3 of SELStrengthCheck carry a unit caption.
    ''' </summary>
    Dim SELStrengthCheck_row1_unit As String
    Dim SELStrengthCheck_row3_unit As String

    Dim SELForces_header1 As String
    Dim SELForces_header2 As String

    Dim SELForces_row1 As String
    Dim SELForces_row2 As String
    Dim SELForces_row3 As String
    Dim SELForces_row4 As String
    Dim SELForces_row5 As String
    Dim SELForces_row6 As String

    ''' <summary>
    ''' Unlike the lists above, SELForces has a unit caption for each of its six rows.
    ''' </summary>
    Dim SELForces_row1_unit As String
    Dim SELForces_row2_unit As String
    Dim SELForces_row3_unit As String
    Dim SELForces_row4_unit As String
    Dim SELForces_row5_unit As String
    Dim SELForces_row6_unit As String

    Dim SELBasicDimensions_header1 As String
    Dim SELBasicDimensions_header2 As String
    Dim SELBasicDimensions_header3 As String

    Dim SELBasicDimensions_row1 As String
    Dim SELBasicDimensions_row2 As String
    Dim SELBasicDimensions_row3 As String
    Dim SELBasicDimensions_row4 As String
    Dim SELBasicDimensions_row5 As String
    Dim SELBasicDimensions_row6 As String
    Dim SELBasicDimensions_row7 As String
    Dim SELBasicDimensions_row8 As String
    Dim SELBasicDimensions_row9 As String
    Dim SELBasicDimensions_row10 As String

    Dim SELGeneralResults_header1 As String
    Dim SELGeneralResults_header2 As String
    Dim SELGeneralResults_header3 As String

    Dim SELGeneralResults_row1 As String
    Dim SELGeneralResults_row2 As String
    Dim SELGeneralResults_row3 As String
    Dim SELGeneralResults_row4 As String
    Dim SELGeneralResults_row5 As String
    Dim SELGeneralResults_row6 As String
    Dim SELGeneralResults_row7 As String
    Dim SELGeneralResults_row8 As String
    Dim SELGeneralResults_row9 As String
    Dim SELGeneralResults_row10 As String
    Dim SELGeneralResults_row11 As String
    Dim SELGeneralResults_row12 As String
    Dim SELGeneralResults_row13 As String
    Dim SELGeneralResults_row14 As String
    Dim SELGeneralResults_row15 As String
    Dim SELGeneralResults_row16 As String
    Dim SELGeneralResults_row17 As String
    Dim SELGeneralResults_row18 As String
    Dim SELGeneralResults_row19 As String



    ''' <summary>
    ''' These Short fields start at 0, so 0 is their value before any assignment.
    ''' </summary>
    Dim MyStartDocType As Short
    Dim MyStartDocCount As Short
    Dim loadStatus As Short

    Dim AR As Short  'Top Gear/ gear array counter

    ''' <summary>
    ''' Dimension fields are Doubles that start at 0.0. Any division by one of them before it is
    ''' assigned yields Infinity or NaN rather than an exception.
    ''' </summary>
    Dim ToothRootThk As Double
    Dim ToothBottomClearance As Double
    Dim RootChordLength As Double
    Dim InvoluteToothHeight As Double
    Dim CircularPitch As Double
    Dim CriticalHoleDiaP As Double
    Dim CriticalHoleDiaG As Double


    'Array used to store the critical failure reasons to display on the failure  display form
    Dim ComponentName As String

    ''' <summary>
    ''' Unlike the private fields above, these strings are Public, so code outside the form can read
    ''' or set them directly.
    ''' </summary>
    Public DensityCaption As String
    Public MaterialCaption As String
    Public strReport As String
    Public strStandard As String
    Public strStandard1 As String
    Public strStandard2 As String
    Public strStandard3 As String
    Public strStandard4 As String

    ''' <summary>
    ''' Declared As Object, so it can hold a value of any type, and member access on it is resolved
    ''' at run time.
    ''' </summary>
    Dim tempData As Object
    Dim strErrRelatedPairMissing As String

End Class
End Namespace
