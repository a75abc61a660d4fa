Namespace SyncBelt
'--------------------------------------------------------------------------------------------
'clsSyncBelt.vb - VB file to start the Class for SyncBelt
'--------------------------------------------------------------------------------------------
Public Class clsSyncBelt
    ''' <summary>
    ''' New design: EditFlag is cleared before the modal ShowDialog, which returns only when the
    ''' dialog closes.
    ''' </summary>
    Public Sub StartSyncBelt(ByRef StandardChoosen As Short)
        Dim objSyncBelt As New frmSyncBelt

        EditFlag = False
        'Standard Bezeichnungen / Bezeichnungen = 0, Teile = 1, Systeme = 2
        StdChoosen = StandardChoosen

        objSyncBelt.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same as StartSyncBelt except that EditFlag is True, for editing an existing design.
    ''' </summary>
    Public Sub UpdateSyncBelt(ByRef StandardChoosen As Short)
        Dim objSyncBelt As New frmSyncBelt

        'Standard Bezeichnungen / Bezeichnungen = 0, Teile = 1, Systeme = 2
        StdChoosen = StandardChoosen

        EditFlag = True

        objSyncBelt.ShowDialog()
    End Sub
End Class
End Namespace
