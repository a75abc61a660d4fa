' Opens the bevel gear dialog modally after storing the chosen standard, with EditFlag False for a
' new design or True for editing; Using disposes the form once it closes.
Option Strict Off
Option Explicit On

Namespace BevelGear
Public Class clsBevelGear

    Public Sub StartBevelGear(ByRef StandardChoosen As Short)
        Using frm As New BevelGear.frmBevelGear
            stdChoosen = StandardChoosen
            EditFlag = False
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub UpdateBevelGear(ByRef StandardChoosen As Short)
        Using frm As New BevelGear.frmBevelGear
            stdChoosen = StandardChoosen
            EditFlag = True
            frm.ShowDialog()
        End Using
    End Sub

End Class
End Namespace
