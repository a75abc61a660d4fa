Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The host stand-in of a test class with a saved assembly active in a folder of the test; the host
' and the folder go when the test ends.
Public MustInherit Class RunningHost
    Implements IDisposable

    Protected ReadOnly mHost As New SolidEdgeHost.Application()
    Protected ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "SEERGearsTests_" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(mFolder)
        ' No last inputs: every calculator starts from its default design.
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(mFolder, "LastCommands.txt")
        CType(mHost.Documents.Add("SolidEdge.AssemblyDocument"), Object).SaveAs(Path.Combine(mFolder, "Gears.asm"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
        Directory.Delete(mFolder, True)
    End Sub

    Protected Shared Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Owner)
    End Function

    ''' <summary>Shows the dialog (its Load runs), hands it to the check, closes it.</summary>
    Protected Shared Sub WithDialog(ByVal Dialog As Form, ByVal Check As Action(Of Form))
        Try
            Dialog.Show()
            Application.DoEvents()
            Check(Dialog)
        Finally
            Dialog.Dispose()
        End Try
    End Sub

    ''' <summary>A clock that, started before a modal dialog opens, hands the open forms to Answer every 200 ms until Answer takes one (returns True); stopped and disposed by the caller.</summary>
    Protected Shared Function Answering(ByVal Answer As Func(Of Form, Boolean)) As Timer
        Dim Clock As New Timer() With {.Interval = 200}
        AddHandler Clock.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms
                                       If Answer(Open) Then Exit For
                                   Next
                               End Sub
        Return Clock
    End Function
End Class
