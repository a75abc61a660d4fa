Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

' The host stand-in of a test class whose active document is a saved assembly, with the last inputs
' kept in a file of the test; the dialogs left open, the host and the file go when the test ends.
Public MustInherit Class RunningHost
    Implements IDisposable

    Protected ReadOnly mHost As New SolidEdgeHost.Application()
    Protected ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "SEERSprings.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly mLastCommands As String = SEERCommon.SEERIOProperties.StoreFile

    Protected Sub New()
        Directory.CreateDirectory(mFolder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(mFolder, "LastCommands.txt")
        mHost.Documents.Add("SolidEdge.AssemblyDocument").SaveAs(Path.Combine(mFolder, "Springs.asm"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each lForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            lForm.Dispose()
        Next
        mHost.Quit()
        SEERCommon.SEERIOProperties.StoreFile = mLastCommands
        Directory.Delete(mFolder, True)
    End Sub

    Protected Shared Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Owner)
    End Function

    Protected Shared Sub Press(ByVal Dialog As Form, ByVal ButtonName As String)
        CType(Dialog.Controls.Find(ButtonName, True)(0), Button).PerformClick()
        Application.DoEvents()
    End Sub
End Class
