''' <summary>
''' Constructs the class by running InitializeComponent, its only setup step.
''' </summary>
Public Class progressCTR

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
