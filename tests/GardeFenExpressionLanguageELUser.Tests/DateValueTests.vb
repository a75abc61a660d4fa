Imports System.Reflection
Imports Xunit
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELUserInterface

''' <summary>
''' The editor's Date... button: the date picked in frmDate goes in as a date value of the language.
''' </summary>
Public Class DateValueTests

    <Fact>
    Public Sub PickedDateChecksAgainstADateVariable()
        ' Delivery is declared as a date, so the inserted text must type-check as a date
        ' comparison.
        Dim semEnv As New FMSemanticEnv()
        semEnv.AddVar(New FMVar("Delivery", "date"))
        Using form As New Form(), editor As New ucExpressionEditor()
            form.Controls.Add(editor)
            ' The editor starts with "Delivery > ", so the picked date completes the expression.
            editor.Init(New EditorContext(semEnv, True, E_EXP_TYPE.EXP_EXPRESSION), 1, False, "Delivery > ")
            form.Show()
            ' The user clicks a day in the calendar, which raises DateSelected.
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' Polls every 100 ms until the dialog is visible, then
                                       ' stops itself so the date is picked only once.
                                       Dim dlg = Application.OpenForms.OfType(Of frmDate)().FirstOrDefault(Function(f) f.Visible)
                                       If dlg Is Nothing Then Return
                                       timer.Stop()
                                       ' Invokes MonthCalendar's protected OnDateSelected through
                                       ' reflection, raising DateSelected as a click on a day
                                       ' would.
                                       GetType(MonthCalendar).GetMethod("OnDateSelected", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg.MonthCalendar1, {New DateRangeEventArgs(#12/23/2026#, #12/23/2026#)})
                                   End Sub
            timer.Start()
            DirectCast(editor.Controls.Find("btn" & state.CMD_GET_DATE, True)(0), Button).PerformClick()
            timer.Dispose()

            Assert.True(editor.CheckExpression(), editor.lblStatus.Text)
            ' The date is inserted as a NewDate call with year, month and day.
            Assert.Equal("Delivery > NewDate(2026, 12, 23)", editor.Text)
        End Using
    End Sub

End Class
