' Writes an attribute through an XmlWriter only when its value differs from the default for its
' type, so empty strings, False, zero numbers and unset dates never appear in the output; readers
' must treat a missing attribute as that default.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection

Public Module UtilXMLTextWriter
    '\\檢查Attribute值若為空字串則不寫入XML中。
    Public Sub SafeSetAttribute(ByVal writer As XmlWriter, ByVal AttributeName As String, ByVal AttributeValue As String)
        ' VB string equality treats Nothing as equal to "", so a null value is skipped as well.
        If AttributeValue = "" Then Exit Sub
        writer.WriteAttributeString(AttributeName, AttributeValue)
    End Sub

    Public Sub SafeSetAttribute(ByVal writer As XmlWriter, ByVal AttributeName As String, ByVal AttributeValue As Boolean)
        ' Only True is ever written, as the literal text "True".
        If AttributeValue = False Then Exit Sub
        writer.WriteAttributeString(AttributeName, "True")
    End Sub

    Public Sub SafeSetAttribute(ByVal writer As XmlWriter, ByVal AttributeName As String, ByVal AttributeValue As Integer)
        ' Comparing an Integer with Nothing tests for 0, so a real zero is omitted too; the Long
        ' overload behaves the same.
        If AttributeValue = Nothing Then Exit Sub
        writer.WriteAttributeString(AttributeName, CStr(AttributeValue))
    End Sub

    Public Sub SafeSetAttribute(ByVal writer As XmlWriter, ByVal AttributeName As String, ByVal AttributeValue As Long)
        If AttributeValue = Nothing Then Exit Sub
        writer.WriteAttributeString(AttributeName, CStr(AttributeValue))
    End Sub

    Public Sub SafeSetAttribute(ByVal writer As XmlWriter, ByVal AttributeName As String, ByVal AttributeValue As Date)
        If AttributeValue = Nothing Then Exit Sub
        ' The "s" format is the sortable pattern yyyy-MM-ddTHH:mm:ss with no time zone.
        writer.WriteAttributeString(AttributeName, AttributeValue.ToString("s"))
    End Sub
End Module
