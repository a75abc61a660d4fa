Namespace Chain
Partial Class frmChains
    Inherits System.Windows.Forms.Form

    Friend WithEvents groupDimensions1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureCalculatedresults As System.Windows.Forms.PictureBox
    Private WithEvents TabControl1 As TabControl
    Friend WithEvents groupDesignParameters As GroupBox
    Friend WithEvents groupDesignParameters2 As GroupBox
    Friend WithEvents groupDesignParameters1 As GroupBox
    Friend WithEvents SEListControl1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListControl2 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListControl3 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListControl5 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListControl6 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEListControl8 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SeListControl9 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SeListControl10 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents groupDesignParameters3 As GroupBox
    Friend WithEvents groupCalculatedResults3 As GroupBox
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents groupDimensions3 As System.Windows.Forms.GroupBox
End Class
End Namespace
