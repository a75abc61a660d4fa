' Thin wrappers that pass text straight to System.Net.WebUtility HTML encoding and decoding.
Imports System.Net


Public Module EncodingUtil

Public Function HtmlEncode(text As String) As String
Return WebUtility.HtmlEncode(text)
End Function

Public Function HtmlDecode(text As String) As String
Return WebUtility.HtmlDecode(text)
End Function

End Module
