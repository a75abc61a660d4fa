' Dialog that edits six length values, three for the pinion and three for the gear, using the
' active Solid Edge document's unit conversion. Load sets captions and control styling, then seeds
' the stored values from the text boxes. It then attaches to the running application and its
' active document. When the user leaves a box, its handler parses the entry through the document,
' keeps it only if it is positive, and rewrites the box from the stored value; OK closes with
' DialogResult.OK.
Namespace SpurGear
Friend Class frmSpurGearKDiagram
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The six org_ fields hold the last accepted value for each text box. InitAll seeds them from
    ''' the boxes' startup text, and each Leave handler replaces one only when a new entry parses as
    ''' positive.
    ''' </summary>
    Private org_PitchOfBearingP As Double
    Private org_PitchOfBearingG As Double
    Private org_MoveFromShaftCenterP As Double
    Private org_MoveFromShaftCenterg As Double
    Private org_MediumShaftDiaP As Double
    Private org_MediumShaftDiaG As Double
    '-------------------------------------------------------------------------
    Public mLengthPrecision As Short
    ''' <summary>
    ''' lApp and lDoc are attached in Load and released on FormClosed; every Leave handler needs
    ''' lDoc for parsing and formatting.
    ''' </summary>
    Dim lApp As SolidEdge.Framework.Interop.Application
    Dim lDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
    ''' <summary>
    ''' Scratch result shared by all Leave handlers; it only ever holds the latest parse.
    ''' </summary>
    Dim temp As Double
    '--------------------------------------------------------------------
    ' Show HTML help for input parameters specified in CHM file
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click

        ' Calls ShowHtmlHelp Sub to display information, using
        ' the specific CHM file name, and a topic HTM file name.

        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")

    End Sub

    Private Sub frmSpurGearKDiagram_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        lApp = Nothing
        lDoc = Nothing
    End Sub

    Private Sub frmSpurGearKDiagram_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        ' Calls ShowHtmlHelp Sub to display information, using
        ' the specific CHM file name, and a topic HTM file name.

        ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
    End Sub

    ''' <summary>
    ''' MapStrings, and so InitAll, runs before the document is attached, so the startup values come
    ''' from Val on the designer text rather than from unit parsing.
    ''' </summary>
    Private Sub frmSpurGearKDiagram_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call MapStrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)

        ' GetObject with an empty path attaches to a Solid Edge instance that is already running
        ' instead of starting a new one.
        lApp = GetObject(, "SolidEdge.Application")
        lDoc = lApp.ActiveDocument
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub MapStrings()
        Dim lFont As New Font(Font_Name, Font_Size)

        Font = lFont
        Text = PMCFormCaption
        lblPinion.Text = PMCPinion
        lblGear.Text = PMCGear
        lblPitchOfBearing.Text = PMCPitchOfBearing
        lblMoveFromShaftCenter.Text = PMCMoveFromShaftCenter
        lblMediumShaftDia.Text = PMCMediumShaftDia
        btnOk.Text = PMCBtnOk
        btnHelp.Text = PMCBtnHelp
        Call InitAll()
    End Sub
    Private Sub InitAll()
        On Error Resume Next
        ' Each startup value is the box's number divided by 1000; for example, text "25" gives
        ' 0.025. Under On Error Resume Next a failing line is skipped, which leaves its field at
        ' zero.
        org_MediumShaftDiaG = Val(txtMediumShaftDiaG.Text) / 1000
        org_MediumShaftDiaP = Val(txtMediumShaftDiaP.Text) / 1000
        org_MoveFromShaftCenterg = Val(txtMoveFromShaftCenterG.Text) / 1000
        org_MoveFromShaftCenterP = Val(txtMoveFromShaftCenterP.Text) / 1000
        org_PitchOfBearingG = Val(txtPitchOfBearingG.Text) / 1000
        org_PitchOfBearingP = Val(txtPitchOfBearingP.Text) / 1000
    End Sub
    ''' <summary>
    ''' The slider position indexes ImageList1 directly, so the slider's range must stay within the
    ''' list's image count; the value is also kept in PMCSliderValue.
    ''' </summary>
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        PMCSliderValue = TrackBar1.Value
        Image1.Image = ImageList1.Images(PMCSliderValue)
    End Sub
    ''' <summary>
    ''' This is the pattern shared by all six Leave handlers. Val screens the text first, so "0",
    ''' "-3" or "abc" skip parsing. The box is then always reformatted from the stored field, which
    ''' puts a rejected entry back to the last accepted value.
    ''' </summary>
    Private Sub txtMediumShaftDiaG_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMediumShaftDiaG.Leave

        If Val(txtMediumShaftDiaG.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtMediumShaftDiaG.Text)
            ' A parse that returns zero or less also leaves the stored value unchanged.
            If temp > 0 Then org_MediumShaftDiaG = temp
        End If
        ' Reformatting also rewrites an accepted entry in the document's display form at
        ' mLengthPrecision digits.
        txtMediumShaftDiaG.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_MediumShaftDiaG, mLengthPrecision)
    End Sub

    Private Sub txtMediumShaftDiaP_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMediumShaftDiaP.Leave

        If Val(txtMediumShaftDiaP.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtMediumShaftDiaP.Text)
            If temp > 0 Then org_MediumShaftDiaP = temp
        End If
        txtMediumShaftDiaP.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_MediumShaftDiaP, mLengthPrecision)
    End Sub

    Private Sub txtMoveFromShaftCenterG_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMoveFromShaftCenterG.Leave

        If Val(txtMoveFromShaftCenterG.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtMoveFromShaftCenterG.Text)
            If temp > 0 Then org_MoveFromShaftCenterg = temp
        End If
        txtMoveFromShaftCenterG.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_MoveFromShaftCenterg, mLengthPrecision)

    End Sub

    Private Sub txtMoveFromShaftCenterP_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMoveFromShaftCenterP.Leave

        If Val(txtMoveFromShaftCenterP.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtMoveFromShaftCenterP.Text)
            If temp > 0 Then org_MoveFromShaftCenterP = temp
        End If
        txtMoveFromShaftCenterP.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_MoveFromShaftCenterP, mLengthPrecision)
    End Sub

    Private Sub txtPitchOfBearingG_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPitchOfBearingG.Leave

        If Val(txtPitchOfBearingG.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtPitchOfBearingG.Text)
            If temp > 0 Then org_PitchOfBearingG = temp
        End If
        txtPitchOfBearingG.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_PitchOfBearingG, mLengthPrecision)
    End Sub

    Private Sub txtPitchOfBearingP_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPitchOfBearingP.Leave

        If Val(txtPitchOfBearingP.Text) > 0 Then
            temp = lDoc.UnitsOfMeasure.ParseUnit( _
             1, _
             txtPitchOfBearingP.Text)

            If temp > 0 Then org_PitchOfBearingP = temp
        End If
        txtPitchOfBearingP.Text = lDoc.UnitsOfMeasure.FormatUnit( _
             1, _
             org_PitchOfBearingP, mLengthPrecision)
    End Sub

    Private Sub txtMediumShaftDiaP_TextChanged(sender As Object, e As EventArgs) Handles txtMediumShaftDiaP.TextChanged

    End Sub
End Class
End Namespace
