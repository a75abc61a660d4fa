' Modal dialog that sets its font and captions from named string values when it loads, and returns
' OK when Generate is pressed.
Namespace ExtensionSpring
Friend Class frmCreateModel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception during setup shows a generic message instead of propagating, and the form
    ''' still opens.
    ''' </summary>
    Private Sub frmCreateModel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Mapstrings()
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub


    ''' <summary>
    ''' Setting DialogResult on a modal form closes it and returns OK to the ShowDialog caller.
    ''' </summary>
    Private Sub btnGenerate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnGenerate.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Mapstrings()
        Dim f1 As Font = New Font(Font_Name, Font_Size)
        Font = f1

        Text = CreateModelformCaption
        frmModeler.Text = CreateModelFrameModeler
        optionView_0.Text = CreateModelOptionView1
        optionView_1.Text = CreateModelOptionView2
        btnGenerate.Text = ButtonGenerate
        btnCancel.Text = ButtonCancel

    End Sub
End Class
End Namespace
