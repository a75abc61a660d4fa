Imports System.Resources
Imports SELISTCTRLXLib

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

End Class
End Namespace
