' A modal dialog lets the user pick a kind of constant literal and returns the sample text for it:
' a list, a vector, a matrix, a table, an empty value or a structure. GetValue creates the form,
' selects the number list option, sets the captions and shows the form modally. Each option's
' CheckedChanged handler writes its template into txtPreview. The OK button copies the preview
' into m_Res and sets m_Ok. GetValue hands the text back through its ByRef argument only when m_Ok
' is True.
Imports System.Environment
Imports GardeFen.Widgets.CSControls
Imports GardeFen.VisualBasic.Utility
Public Class frmConstants

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private Sub InitLanguage()
    ' Each caption is fetched by a resource key, with the English text passed as the second
    ' argument.
    Me.Text = LanguageContext.LNG("formConstants_text", "Constants")
    lblPreview.Text = LanguageContext.LNG("formConstants_lblPreview", "Format preview")
    OptNumList.Text = LanguageContext.LNG("formConstants_optNumList", "List of numbers")
    OptStrList.Text = LanguageContext.LNG("formConstants_optStrList", "List of strings")
    Opt3DVec.Text = LanguageContext.LNG("formConstants_opt3DVec", "3D Vector")
    Opt4Mx.Text = LanguageContext.LNG("formConstants_opt4Mx", "4x4 Matrix")
    OptNumTab.Text = LanguageContext.LNG("formConstants_optNumTab", "Table of numbers")
    OptStrTab.Text = LanguageContext.LNG("formConstants_optStrTab", "Table of strings")
    OptEmpty.Text = LanguageContext.LNG("formConstants_optEmpty", "Clear list / structure")
    OptStructure.Text = LanguageContext.LNG("formConstants_optStructure", "Initialized Structure")
    btnOK.Text = LanguageContext.LNG("cmn_ok", "Ok")
  End Sub

  ''' <summary>
  ''' m_Ok stays False unless btnOK_Click runs, so closing the window any other way makes GetValue
  ''' report a cancel.
  ''' </summary>
  Dim m_Res As String
  Dim m_Ok As Boolean
  'serve ad invocare la finestra per scegliere un tipo di costante
  Public Shared Function GetValue(ByRef OutConst As String) As Boolean
    Dim f As New frmConstants
    Try
10:   f.OptNumList.Checked = True
      f.m_Ok = False
20:   f.InitLanguage()
30:   f.ShowDialog()
      If (f.m_Ok) Then
        OutConst = f.m_Res
        f.Dispose()
50:     Return True
      Else
        f.Dispose()
        Return False
      End If
    Catch ex As Exception
      ' After the error is passed on, no Return runs, so the function yields VB's default False
      ' unless ErrHandlerRaise throws.
      ErrHandlerRaise(ex, "")
    End Try
  End Function

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    ' The text box is read at click time, so the returned constant is whatever text it holds at
    ' that moment.
    m_Res = txtPreview.Text
    m_Ok = True
    ' Closing ends ShowDialog in GetValue, which then reads m_Ok and m_Res.
    Me.Close()
  End Sub
  'seguono tutte le procedure che devono scegliere il tipo della costante
  Private Sub OptNumList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptNumList.CheckedChanged
    txtPreview.Text = "{ 1, 2, 3, 4, 5 }"
  End Sub

  Private Sub OptStrList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptStrList.CheckedChanged
    txtPreview.Text = "{ ""one"", ""two"", ""three"", ""four"" }"
  End Sub

  Private Sub Opt3DVec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt3DVec.CheckedChanged
    txtPreview.Text = "VECTOR { 10.0 , 20.0, 30.0 }"
  End Sub

  Private Sub Opt4Mx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt4Mx.CheckedChanged
    ' The sample is the identity matrix, written one row per line with Environment.NewLine between
    ' the lines.
    txtPreview.Text = "MATRIX {" + Environment.NewLine + _
     "1 , 0 , 0 , 0" + Environment.NewLine + _
     "0 , 1 , 0 , 0" + Environment.NewLine + _
     "0 , 0 , 1 , 0" + Environment.NewLine + _
     "0 , 0 , 0 , 1" + Environment.NewLine + _
     "}"
  End Sub

  Private Sub OptNumTab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptNumTab.CheckedChanged
    ' The sample has two rows of three numbers, with a line break after "TABLE {" and after each
    ' row.
    txtPreview.Text = "TABLE {" + Environment.NewLine + _
     "1 , 2 , 3" + Environment.NewLine + _
     "4 , 5 , 6" + Environment.NewLine + _
     "}"
  End Sub

  Private Sub OptStrTab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptStrTab.CheckedChanged
    txtPreview.Text = "TABLE {" + Environment.NewLine + _
     """A"" , ""B"" , ""C""" + Environment.NewLine + _
     """D"" , ""E"" , ""F""" + Environment.NewLine + _
     "}"
  End Sub

  Private Sub OptEmpty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptEmpty.CheckedChanged
    txtPreview.Text = "NOTHING"
  End Sub

  ''' <summary>
  ''' OptStructure is wired here through Handles despite the handler's name. Its lines are joined
  ''' with vbLf rather than Environment.NewLine, so the returned text has bare line feeds.
  ''' </summary>
  Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptStructure.CheckedChanged
    txtPreview.Text = "STRUCTURE {" + _
    vbLf + "Field1=Value1" + _
    vbLf + "Field2=Value2" + _
    vbLf + "Field3=Value3" + _
    vbLf + "Field4=Value4" + _
    vbLf + "Field5=Value5" + _
    vbLf + "}"
  End Sub
End Class
