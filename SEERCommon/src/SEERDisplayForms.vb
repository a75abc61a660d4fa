''' <summary>
''' Dialogs shared by the calculators: the list of reasons a design failed, and the choice of the
''' service (application) factor from the working characteristics of the driving and the driven
''' machine.
''' </summary>
Public Class SEERDisplayForms

    ''' <summary>
    ''' Service factors by driving machine (rows) and driven machine (columns), each from uniform
    ''' through light and moderate to heavy shocks: the application factor table of the gear
    ''' standards (e.g. ISO 6336-6).
    ''' </summary>
    Public Shared ReadOnly ServiceFactors(,) As Double = { _
        {1.0, 1.25, 1.5, 1.75}, _
        {1.1, 1.35, 1.6, 1.85}, _
        {1.25, 1.5, 1.75, 2.0}, _
        {1.5, 1.75, 2.0, 2.25}}

    ''' <summary>
    ''' Only used to build the settings object that formats the factor shown in the service-factor
    ''' dialog.
    ''' </summary>
    Private mPassword As String

    ' The callers pass the password; it is kept as given.
    Public Sub New(ByVal Password As String)
        mPassword = Password
    End Sub

    '***************************************************************************
    ' Shows the reasons a design failed in a list, until the user closes it.
    '***************************************************************************
    Public Sub DisplayFailReasons(ByVal FontName As String, ByVal FontSize As Single, ByVal Caption As String, ByVal ListHeading As String, ByVal FailReasons() As String, ByVal CloseText As String)
        ' The Using block disposes the form and every control added to it once ShowDialog returns.
        Using lForm As New Form()
            lForm.Text = Caption
            ' DialogFont returns the form's own default font when no usable name or size is given.
            lForm.Font = DialogFont(FontName, FontSize, lForm.Font)
            lForm.FormBorderStyle = FormBorderStyle.FixedDialog
            lForm.MaximizeBox = False : lForm.MinimizeBox = False : lForm.ShowInTaskbar = False
            lForm.StartPosition = FormStartPosition.CenterParent
            ' The sizes are for 96 dpi and are scaled to the screen: at 144 dpi, 460 by 260
            ' becomes 690 by 390.
            lForm.ClientSize = New Drawing.Size(FileUtils.SEDPIHelperScalePixelsX(460), FileUtils.SEDPIHelperScalePixelsX(260))
            Dim lHeading As New Label With {.Text = ListHeading, .AutoSize = False, .Dock = DockStyle.Top, .Height = FileUtils.SEDPIHelperScalePixelsX(24), .TextAlign = Drawing.ContentAlignment.MiddleLeft}
            Dim lList As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .HorizontalScrollbar = True}
            If FailReasons IsNot Nothing Then
                For Each lReason As String In FailReasons
                    ' Null and empty entries are skipped, so the list shows no blank rows.
                    If Not String.IsNullOrEmpty(lReason) Then lList.Items.Add(lReason)
                Next
            End If
            Dim lPanel As New Panel With {.Dock = DockStyle.Bottom, .Height = FileUtils.SEDPIHelperScalePixelsX(36)}
            Dim lClose As New Button With {.Text = CloseText, .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Right Or AnchorStyles.Top}
            ' The X position comes from the panel's width before docking widens it; the right
            ' anchor then keeps the scaled 10-pixel gap to the right edge.
            lClose.SetBounds(lPanel.Width - FileUtils.SEDPIHelperScalePixelsX(90), FileUtils.SEDPIHelperScalePixelsX(6), FileUtils.SEDPIHelperScalePixelsX(80), FileUtils.SEDPIHelperScalePixelsX(24))
            lPanel.Controls.Add(lClose)
            ' The Fill list is added first because docking lays out the last-added controls first;
            ' this way the list gets only the space the bottom panel and the top heading leave.
            lForm.Controls.Add(lList)
            lForm.Controls.Add(lHeading)
            lForm.Controls.Add(lPanel)
            ' Clicking the button closes the dialog through its Cancel DialogResult, and as
            ' CancelButton it also answers the Esc key.
            lForm.CancelButton = lClose
            lForm.ShowDialog()
        End Using
    End Sub

    '***************************************************************************
    ' Lets the user pick the working characteristics of the driving and the
    ' driven machine and returns the service factor they give; Cancel returns
    ' the current factor.
    '***************************************************************************
    Public Function DisplayServiceFactor(ByVal FontName As String, ByVal FontSize As Single, ByVal Caption As String, ByVal FactorLabel As String, ByVal DrivingLabel As String, ByVal DrivenLabel As String, ByVal Option1 As String, ByVal Option2 As String, ByVal Option3 As String, ByVal Option4 As String, ByVal OkText As String, ByVal HelpText As String, ByVal HelpFile As String, ByVal HelpTopic As String, ByVal CurrentFactor As Double) As Double
        ' Both boxes get the same four texts in this order, so the index picked in each is the row
        ' or column of ServiceFactors.
        Dim lOptions() As String = {Option1, Option2, Option3, Option4}
        Using lForm As New Form()
            lForm.Text = Caption
            lForm.Font = DialogFont(FontName, FontSize, lForm.Font)
            lForm.FormBorderStyle = FormBorderStyle.FixedDialog
            lForm.MaximizeBox = False : lForm.MinimizeBox = False : lForm.ShowInTaskbar = False
            lForm.StartPosition = FormStartPosition.CenterParent
            Dim s As Func(Of Integer, Integer) = AddressOf FileUtils.SEDPIHelperScalePixelsX
            lForm.ClientSize = New Drawing.Size(s(420), s(170))
            Dim lDriving As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            Dim lDriven As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            lDriving.Items.AddRange(lOptions)
            lDriven.Items.AddRange(lOptions)
            Dim lFactor As New TextBox With {.ReadOnly = True}
            Dim lLabel1 As New Label With {.Text = DrivingLabel, .AutoSize = False}
            Dim lLabel2 As New Label With {.Text = DrivenLabel, .AutoSize = False}
            Dim lLabel3 As New Label With {.Text = FactorLabel, .AutoSize = False}
            lLabel1.SetBounds(s(10), s(14), s(190), s(20)) : lDriving.SetBounds(s(205), s(10), s(205), s(24))
            lLabel2.SetBounds(s(10), s(48), s(190), s(20)) : lDriven.SetBounds(s(205), s(44), s(205), s(24))
            lLabel3.SetBounds(s(10), s(82), s(190), s(20)) : lFactor.SetBounds(s(205), s(78), s(80), s(24))
            Dim lOk As New Button With {.Text = OkText, .DialogResult = DialogResult.OK}
            Dim lHelp As New Button With {.Text = HelpText}
            lOk.SetBounds(s(230), s(130), s(85), s(26)) : lHelp.SetBounds(s(325), s(130), s(85), s(26))
            AddHandler lHelp.Click, Sub() SEERHelp.ShowHtmlHelp(lForm, HelpFile, HelpTopic)
            ' The factor text is recomputed whenever either box changes, but only once both boxes
            ' have a selection.
            Dim lShow As EventHandler = Sub()
                                            If lDriving.SelectedIndex >= 0 AndAlso lDriven.SelectedIndex >= 0 Then
                                                ' For example, driving index 1 with driven index 1
                                                ' shows the table value 1.35 in the "0.00" format.
                                                lFactor.Text = New SEERReginalSetttingsClass(mPassword).FormatNumber(ServiceFactors(lDriving.SelectedIndex, lDriven.SelectedIndex), "0.00")
                                            End If
                                        End Sub
            AddHandler lDriving.SelectedIndexChanged, lShow
            AddHandler lDriven.SelectedIndexChanged, lShow
            ' Start from the combination that gives the current factor, else the first one.
            Dim lRow As Integer = 0, lCol As Integer = 0
            ' The loops run backwards, so the last match written is the first in row-major order.
            ' For example, 1.5 matches (0,2), (2,1) and (3,0), and the loops end on (0,2). When
            ' nothing matches, both boxes start at index 0, which shows 1.0. The tolerance absorbs
            ' floating-point noise in the passed factor.
            For i As Integer = 3 To 0 Step -1
                For j As Integer = 3 To 0 Step -1
                    If Math.Abs(ServiceFactors(i, j) - CurrentFactor) < 0.0001 Then lRow = i : lCol = j
                Next
            Next
            ' Setting the driving box first fires lShow while the driven box is still at -1, so
            ' nothing is shown. Setting the driven box next fills the factor box.
            lDriving.SelectedIndex = lRow
            lDriven.SelectedIndex = lCol
            lForm.Controls.AddRange(New Control() {lLabel1, lDriving, lLabel2, lDriven, lLabel3, lFactor, lOk, lHelp})
            lForm.AcceptButton = lOk
            ' Both indexes are at least 0 here, because they were set above and a DropDownList box
            ' cannot be cleared by the user.
            If lForm.ShowDialog() = DialogResult.OK Then
                Return ServiceFactors(lDriving.SelectedIndex, lDriven.SelectedIndex)
            End If
        End Using
        ' Closing the dialog any other way returns CurrentFactor unchanged, even when it is not
        ' one of the table's values.
        Return CurrentFactor
    End Function

    ''' <summary>
    ''' Fallback is the font the form already had, so a bad name or size only leaves the default
    ''' font in place.
    ''' </summary>
    Private Shared Function DialogFont(ByVal FontName As String, ByVal FontSize As Single, ByVal Fallback As Drawing.Font) As Drawing.Font
        If String.IsNullOrEmpty(FontName) OrElse FontSize <= 0 Then Return Fallback
        ' The Font constructor can throw for an unusable name or size; the catch turns that into
        ' the fallback.
        Try
            Return New Drawing.Font(FontName, FontSize)
        Catch ex As Exception
            Return Fallback
        End Try
    End Function

End Class
