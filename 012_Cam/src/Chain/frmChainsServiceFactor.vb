' Dialog that derives a chain drive service factor from dropdown choices and hands it back through
' the ApplicationFactor and ServiceFactor properties. On load it localizes captions, fills the
' five combo boxes and copies both property values into their text boxes, so the properties must
' be set before the form loads. Any combo change first looks up an application factor from the
' driving and driven sprocket choices, then multiplies it by lubrication, temperature and service
' life factors to fill the service factor text. The OK button and leaving the service factor box
' parse that text and store it in ServiceFactor only when it lies from 1 to 7.
Imports SEERCommon
Imports SEERCommon.SEERHelp
Imports SEERCommon.SEERReginalSetttingsClass
Imports SEERModel.Variables


Namespace Chain
Friend Class frmChainsServiceFactor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Backing stores for the two properties; they are shown in the text boxes on load, and
    ''' mServiceFactor is updated by OK or lost focus.
    ''' </summary>
    Private mApplicationFactor As Double
    Private mServiceFactor As Double


    Public Property ApplicationFactor() As Double

        Get
            ApplicationFactor = mApplicationFactor

        End Get

        Set(ByVal Value As Double)

            mApplicationFactor = Value

        End Set

    End Property

    Public Property ServiceFactor() As Double

        Get
            ServiceFactor = mServiceFactor

        End Get

        Set(ByVal Value As Double)

            mServiceFactor = Value

        End Set

    End Property

    Private Sub frmChainsServiceFactor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mapStrings()
        SetFlatStyleForAllButtons(Me)
        SetBackColorForAllTextBoxes(Me)

    End Sub

    ''' <summary>
    ''' Fills captions and lists, then puts the stored property values into the text boxes; those
    ''' assignments come after the combo selections, so on load the stored values replace whatever
    ''' the recalculation wrote.
    ''' </summary>
    Private Sub mapStrings()

        Dim nFont As System.Drawing.Font

        ' The form font is built from Font_Name and Font_Size, and child controls that inherit the
        ' form font use it too.
        nFont = New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = nFont

        Me.Text = ServiceFactorFormCaption
        lblServiceFactor.Text = lblServiceFactorCaption
        lblApplicationFactor.Text = lblApplicationFactorCaption
        lbDrivingSprocket.Text = lbDrivingSprocketCaption
        lblDrivenSprocket.Text = lblDrivenSprocketCaption
        lblLubricationFactor.Text = lblLubricationFactorCaption
        lblTemperatureFactor.Text = lblTemperatureFactorCaption
        lblServiceLifeFactor.Text = lblServiceLifeFactorCaption

        ' Clearing first leaves each list with exactly its added entries; each SelectedIndex = 0
        ' below raises SelectedIndexChanged, so the factor recalculation already runs while the
        ' lists are still being filled.
        comboDrivingSprocket.Items.Clear()
        comboDrivenSprocket.Items.Clear()
        comboLubriFactor.Items.Clear()
        comboTempFactor.Items.Clear()
        comboServiceLifeFactor.Items.Clear()
        comboDrivingSprocket.Items.Add(AppFactorStr1)
        comboDrivingSprocket.Items.Add(AppFactorStr2)
        comboDrivingSprocket.Items.Add(AppFactorStr3)
        comboDrivingSprocket.Items.Add(AppFactorStr4)
        comboDrivingSprocket.SelectedIndex = 0
        comboDrivenSprocket.Items.Add(AppFactorStr1)
        comboDrivenSprocket.Items.Add(AppFactorStr2)
        comboDrivenSprocket.Items.Add(AppFactorStr3)
        comboDrivenSprocket.Items.Add(AppFactorStr4)
        comboDrivenSprocket.SelectedIndex = 0
        comboLubriFactor.Items.Add(LubriFactorStr1)
        comboLubriFactor.Items.Add(LubriFactorStr2)
        comboLubriFactor.Items.Add(LubriFactorStr3)
        comboLubriFactor.SelectedIndex = 0
        comboTempFactor.Items.Add(TempFactorStr1)
        comboTempFactor.Items.Add(TempFactorStr2)
        comboTempFactor.Items.Add(TempFactorStr3)
        comboTempFactor.SelectedIndex = 0
        comboServiceLifeFactor.Items.Add(ServiceFactorStr1)
        comboServiceLifeFactor.Items.Add(ServiceFactorStr2)
        comboServiceLifeFactor.Items.Add(ServiceFactorStr3)
        comboServiceLifeFactor.SelectedIndex = 0

        'Buttons.
        btnOk.Text = ButtonOK
        btnHelp.Text = ButtonHelp
        'TEXTBOX

        'Application factor.
        txtApplicationFactor.Text = ApplicationFactor
        'Service factor.
        txtServiceFactor.Text = ServiceFactor


    End Sub

    ''' <summary>
    ''' Parses the typed service factor and closes the dialog; ServiceFactor changes only for values
    ''' from 1 to 7 inclusive, so 7 is kept and 7.5 leaves the old value.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' If the parse throws, execution moves on with servicefactorNumber still 0, which fails
        ' the range test and keeps the stored value.
        On Error Resume Next
        Dim servicefactorNumber As Double
        Dim localizer As New SEERReginalSetttingsClass("DTSEERV19")
        servicefactorNumber = localizer.FormatNumber(localizer.Get_ValidLocalValue(ServiceFactor, txtServiceFactor.Text, ""), "")
        If servicefactorNumber >= 1 And servicefactorNumber <= 7 Then ServiceFactor = servicefactorNumber
        txtServiceFactor.Text = ServiceFactor
        localizer = Nothing
        ' The result is OK even when the typed value was rejected.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    ''' <summary>
    ''' Looks up the application factor in a 4x4 table, with the driven index choosing the row and
    ''' the driving index the column. Each row rises by 0.25 per driving step from a start of 1,
    ''' 1.1, 1.25 or 1.5, so driven 3 with driving 2 gives 2. With no driven selection the stored
    ''' ApplicationFactor is shown.
    ''' </summary>
    Private Sub GetApplicationFactorValue()
        Select Case comboDrivenSprocket.SelectedIndex
            Case -1
                txtApplicationFactor.Text = ApplicationFactor
            Case 0
                If comboDrivingSprocket.SelectedIndex = 0 Then txtApplicationFactor.Text = 1
                If comboDrivingSprocket.SelectedIndex = 1 Then txtApplicationFactor.Text = 1.25
                If comboDrivingSprocket.SelectedIndex = 2 Then txtApplicationFactor.Text = 1.5
                If comboDrivingSprocket.SelectedIndex = 3 Then txtApplicationFactor.Text = 1.75
            Case 1
                If comboDrivingSprocket.SelectedIndex = 0 Then txtApplicationFactor.Text = 1.1
                If comboDrivingSprocket.SelectedIndex = 1 Then txtApplicationFactor.Text = 1.35
                If comboDrivingSprocket.SelectedIndex = 2 Then txtApplicationFactor.Text = 1.6
                If comboDrivingSprocket.SelectedIndex = 3 Then txtApplicationFactor.Text = 1.85
            Case 2
                If comboDrivingSprocket.SelectedIndex = 0 Then txtApplicationFactor.Text = 1.25
                If comboDrivingSprocket.SelectedIndex = 1 Then txtApplicationFactor.Text = 1.5
                If comboDrivingSprocket.SelectedIndex = 2 Then txtApplicationFactor.Text = 1.75
                If comboDrivingSprocket.SelectedIndex = 3 Then txtApplicationFactor.Text = 2
            Case 3
                If comboDrivingSprocket.SelectedIndex = 0 Then txtApplicationFactor.Text = 1.5
                If comboDrivingSprocket.SelectedIndex = 1 Then txtApplicationFactor.Text = 1.75
                If comboDrivingSprocket.SelectedIndex = 2 Then txtApplicationFactor.Text = 2
                If comboDrivingSprocket.SelectedIndex = 3 Then txtApplicationFactor.Text = 2.25
        End Select
    End Sub
    ''' <summary>
    ''' Service factor = AF * LF * TF * SLF, with AF read back from the application factor text.
    ''' Example: driven 2 and driving 1 give AF 1.5; lube index 1, temperature index 2 and life
    ''' index 1 then give 1.5 * 1.0 * 1.2 * 1.25 = 2.25.
    ''' </summary>
    Private Sub GetServiceFactorValue()
        Dim AF As Double
        Dim LF As Double
        Dim TF As Double
        Dim SLF As Double
        AF = Convert.ToDouble(txtApplicationFactor.Text)
        ' A combo with no selection leaves its factor at the Double default of 0, which makes the
        ' product 0.
        Select Case comboLubriFactor.SelectedIndex
            Case 0  'periodic (grease lube)
                LF = 0.8
            Case 1
                LF = 1.0
            Case 2  ' frequent (drip feed)
                LF = 1.5
        End Select
        Select Case comboTempFactor.SelectedIndex
            Case 0  ' -10 to 150 F
                TF = 1
            Case 1  ' 210 to 280 F
                TF = 1.1
            Case 2  ' > 280 F
                TF = 1.2
        End Select
        Select Case comboServiceLifeFactor.SelectedIndex
            Case 0  ' up to 15,000 hr
                SLF = 1.0
            Case 1  ' 15,000 to 25,000 hr
                SLF = 1.25
            Case 2  ' 25,000 to 40,000 hr
                SLF = 1.5
        End Select
        ' A blank or zero service factor box shows the stored ServiceFactor instead of the
        ' product; only a nonzero entry is overwritten by the recalculated value.
        If Val(txtServiceFactor.Text) = 0 Then
            txtServiceFactor.Text = ServiceFactor
        Else : txtServiceFactor.Text = AF * LF * TF * SLF
        End If
    End Sub

    ''' <summary>
    ''' All five combo handlers make the same two calls, and the order matters because
    ''' GetServiceFactorValue reads the text that GetApplicationFactorValue has just written.
    ''' </summary>
    Private Sub comboDrivingSprocket_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboDrivingSprocket.SelectedIndexChanged
        GetApplicationFactorValue()
        GetServiceFactorValue()
    End Sub
    Private Sub comboDrivenSprocket_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboDrivenSprocket.SelectedIndexChanged
        GetApplicationFactorValue()
        GetServiceFactorValue()
    End Sub
    Private Sub comboLubriFactor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboLubriFactor.SelectedIndexChanged
        GetApplicationFactorValue()
        GetServiceFactorValue()
    End Sub
    Private Sub comboTempFactor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboTempFactor.SelectedIndexChanged
        GetApplicationFactorValue()
        GetServiceFactorValue()
    End Sub
    Private Sub comboServiceLifeFactor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboServiceLifeFactor.SelectedIndexChanged
        GetApplicationFactorValue()
        GetServiceFactorValue()
    End Sub

    ''' <summary>
    ''' The Help button and F1 (through HelpRequested) open the same topic in the same help file.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
    End Sub

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

    End Sub

    ''' <summary>
    ''' Handling HelpRequested makes F1 anywhere on the form open the sprocket design topic.
    ''' </summary>
    Private Sub frmChainsServiceFactor_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
    End Sub

    Private Sub txtServiceFactor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtServiceFactor.LostFocus
        ' The localizer reads the decimal separator of the current locale, as in btnOk_Click.
        ' Out-of-range input reverts the text to the stored value.
        On Error Resume Next
        ' As in btnOk_Click, a parse failure leaves servicefactorNumber at 0, so the stored value
        ' is kept.
        Dim servicefactorNumber As Double
        Dim localizer As New SEERReginalSetttingsClass("DTSEERV19")
        servicefactorNumber = localizer.FormatNumber(localizer.Get_ValidLocalValue(ServiceFactor, txtServiceFactor.Text, ""), "")
        If servicefactorNumber >= 1 And servicefactorNumber <= 7 Then
            ServiceFactor = servicefactorNumber
        End If
        ' Writing the value back also replaces accepted input with the Double's own string form,
        ' so the box always matches ServiceFactor after focus leaves.
        txtServiceFactor.Text = ServiceFactor
    End Sub
End Class
End Namespace
