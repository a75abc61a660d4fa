' A modal calendar dialog returns the date the user clicks, or Nothing when the dialog is
' cancelled. The constructor is private, so GetDate is the only way in. Picking a date stores it,
' sets OK and closes the form.
Imports GardeFen.VisualBasic.Utility
Public Class frmDate

  Private Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private m_DateSelected As Date
  Public Shared Function GetDate() As Date?
    Try
10:   Dim res As New frmDate
      Dim frc As DialogResult
20:   frc = res.ShowDialog
      res.Dispose()

      ' Only Cancel yields Nothing. Any other result returns m_DateSelected, which still holds the
      ' default Date if no day was picked.
      If frc = Windows.Forms.DialogResult.Cancel Then
        Return Nothing
      End If

40:   Return New Date?(res.m_DateSelected)

    Catch ex As Exception
      ErrHandlerRaise(ex, "")
    End Try
  End Function
  Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
    m_DateSelected = e.Start
    DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub frmDate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.ClientSize = MonthCalendar1.Size

  End Sub
End Class
