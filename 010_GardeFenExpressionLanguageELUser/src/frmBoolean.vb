''' <summary>
''' Shows a modal True/False choice. GetValue preselects True, shows the dialog and returns True
''' only if btnOK was clicked, and only then writes the chosen value to OutBool. Closing the dialog
''' any other way returns False and leaves OutBool unchanged.
''' </summary>
Public Class frmBoolean
	Private m_Res As Boolean
	Private m_Ok As Boolean

	Private Sub InitLanguage()
		Me.btnOK.Text = LanguageContext.LNG("cmn_ok", "Ok")
	End Sub

	Public Shared Function GetValue(ByRef OutBool As Boolean) As Boolean
		Dim f As New frmBoolean
		Try
10:			f.rbTrue.Checked = True
			f.m_Ok = False
20:			f.InitLanguage()
30:			f.ShowDialog()
			If f.m_Ok Then
				OutBool = f.m_Res
				f.Dispose()
50:				Return True
			Else
				f.Dispose()
				Return False
			End If
		Catch ex As Exception
			GardeFen.VisualBasic.Utility.VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
	End Function

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		m_Res = rbTrue.Checked
		m_Ok = True
		Me.Close()
	End Sub
End Class
