' Concrete subclass adding only a public constructor, so the MustInherit FMTable can be
' instantiated.
#Region " Imports "

    Imports System.Collections
    Imports System.Collections.Specialized

#End Region

Public Class FMSymbolTable : Inherits FMTable

    Public Sub New()
        MyBase.New()
    End Sub

End Class
