''' <summary>
''' Document type whose constructors pass straight through to StdDocument and whose overrides for
''' writing the document and its property values have empty bodies, so nothing is written to the
''' database.
''' </summary>
Public Class UGSDocument : Inherits BRIDAVEX.Document.StdDocument
    Friend Sub New()
    End Sub

    Public Sub New(ByVal PropDef As BRIDAVEX.Base.I_PropArray)
        MyBase.New(PropDef)

    End Sub

    Public Sub New(ByVal aFilepath As String)
        MyBase.New(aFilepath)

    End Sub

    Public Sub New(ByVal aFilepath As String, ByVal PropDef As BRIDAVEX.Base.I_PropArray)
        MyBase.New(aFilepath, PropDef)

    End Sub

    Friend Overrides Sub DB_Write()

    End Sub


    Public Overrides Sub DB_Write_PropVals()

    End Sub


End Class
