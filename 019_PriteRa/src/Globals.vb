Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Shared helpers that give buttons and text boxes the same look on every screen.
''' </summary>
Module Globals

#Region "Subs"
    'Sub to set the flatstyle as system for all the buttons in the passed control
    Public Sub SetFlatStyleForAllButtons(ByVal parent As Control)
        ' Recurses through any control with children, so buttons inside panels and group boxes
        ' are reached too. TypeOf matches Button and its subclasses only, not CheckBox or
        ' RadioButton. Controls added after the call are not restyled.
        For Each ctrl As Control In parent.Controls
            If TypeOf ctrl Is Button Then
                CType(ctrl, Button).FlatStyle = FlatStyle.System
            End If
            If ctrl.HasChildren Then SetFlatStyleForAllButtons(ctrl)
        Next
    End Sub

    'Sub to set the back color for all the textboxes in the passed control to SystemColors.Window
    Public Sub SetBackColorForAllTextBoxes(ByVal parent As Control)
        'Get the ARGB value for SystemColors.Window - For some reason, using SystemColors.Window still sets the textbox back color as white   
        Dim SystemWindow As Integer
        Dim tempColor As Color = SystemColors.Window
        ' Round-tripping through ToArgb gives a plain colour with the same value, rather than
        ' the system colour itself.
        SystemWindow = tempColor.ToArgb()
        For Each ctrl As Control In parent.Controls
            ' MaskedTextBox and RichTextBox do not derive from TextBox, so they are left
            ' unchanged.
            If TypeOf ctrl Is TextBox Then
                CType(ctrl, TextBox).BackColor = Color.FromArgb(SystemWindow)
            End If
            If ctrl.HasChildren Then SetBackColorForAllTextBoxes(ctrl)
        Next
    End Sub
#End Region

End Module
