Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility

''' <summary>
''' Shared helpers that copy runtime variables to and from an XML node. Each one builds its name
''' filter and reads its options from AdvancedOptions the same way.
''' </summary>
Public Class BLFMRuntimeEnv

 '---------------------------------------------------------
 ' Returns a xml node containing the current var values
 ' If VarFilterRegExp is specified, only variables which match this Regular Expression,will be returned.
 ' The filter can contain jokers (?,*) or a list of names separated with commas
 ' OutIsEmptyData is set to False when at least one variable is returned
 '---------------------------------------------------------
 Public Shared Function GetVarsToXml(nodeName As String, oRuntimeEnv As FMRuntimeEnv,
                              ByVal VarFilterRegExp As String, ByVal AdvancedOptions As String, byVal OnlyBaseTypes As Boolean, ByRef OutIsEmptyData As Boolean) As Xml.XmlNode
   Dim newXmlDoc As Xml.XmlDocument
   Dim value As FMValue
   Dim varname As String
   Dim oVarNames() As String
   Dim xmlRootNode As Xml.XmlNode
   Dim reg As Regex
   Dim AllMatchingsVarsStr As String
   Dim OneMatchingVarsStr As String
   Dim SubParts() As String
   Dim k As Int32
   Dim SkipVarName As String
   Dim SkipVar As Boolean
   Dim MatchType As Boolean  ' True means that we also check the name of the structure type
   Dim exclude As String

   Try
     newXmlDoc = New Xml.XmlDocument()
     reg = Nothing
     OutIsEmptyData = True

10:   newXmlDoc.PreserveWhitespace = True
20:   newXmlDoc.AppendChild(newXmlDoc.CreateXmlDeclaration("1.0", Nothing, Nothing))
     xmlRootNode = newXmlDoc.CreateElement(nodeName)

90:   newXmlDoc.AppendChild(xmlRootNode)

     ' With no runtime environment, an empty root element comes back and OutIsEmptyData stays
     ' True.
     If oRuntimeEnv Is Nothing Then
       Return xmlRootNode
     End If

     SkipVarName = ""
100:  SkipVar = VBNetUtility.DecodeTagInString(AdvancedOptions, "(SKIPVAR=", SkipVarName)
105:  MatchType = VBNetutility.IsTagInString(AdvancedOptions, "(MATCHTYPES)")
     exclude = ""
     ' The exclusion list is tested before the name filter, so an excluded name is dropped even
     ' when it matches.
     VBNetUtility.DecodeTagInString(AdvancedOptions, "(EXCLUDE=", exclude)

110:  If VarFilterRegExp <> "" Then
       If VarFilterRegExp.Contains(",") Then
         AllMatchingsVarsStr = ""
         OneMatchingVarsStr = ""
         ' Each part is trimmed, so a space after a comma does not become part of that name
         ' pattern. For example "A*,B" becomes "^A*$|^B$", and later "^A.*$|^B$".
         SubParts = VarFilterRegExp.Split(","c)
         For k = 0 To SubParts.Length - 1
           OneMatchingVarsStr = SubParts(k)
           If AllMatchingsVarsStr <> "" Then
             AllMatchingsVarsStr = AllMatchingsVarsStr & "|"  ' Joker between two different matches
           End If
           ' We can't add a joker at the begin and at the end of each match, because the searched expression could be multiline xml part.
           ' So instead, we anchore the expression with a begin character and a end character
           AllMatchingsVarsStr = AllMatchingsVarsStr & "^" & OneMatchingVarsStr.Trim() & "$"
         Next
         VarFilterRegExp = AllMatchingsVarsStr
       End If

       ' A leading "*" gets no "^" because it turns into ".*" below. For example "*Id" becomes
       ' ".*Id$".
       If Not VarFilterRegExp.StartsWith("*") Then
         If Not VarFilterRegExp.StartsWith("^") Then
           VarFilterRegExp = "^" & VarFilterRegExp  ' We need to anchore the expression with the beginning of the name
         End If
       End If
       If Not VarFilterRegExp.EndsWith("*") Then
         If Not VarFilterRegExp.EndsWith("$") Then
           VarFilterRegExp = VarFilterRegExp & "$"  ' We need to anchore the expression with the end of the match
         End If
       End If

       ' Only "[", "{" and "+" are escaped, and this happens after anchoring, so "^", "$", "|",
       ' "(" and "." stay live. A "." in a name matches any character.
       VarFilterRegExp = VarFilterRegExp.Replace("[", "\[").Replace("{", "\{").Replace("+", "\+")
       ' If IsTagInString finds "!", then "?" and "*" are kept as raw regex quantifiers and are
       ' not converted to wildcards.
       If Not VBNetUtility.IsTagInString(VarFilterRegExp, "!") Then
         ' Allow to use regexp *,? and convert it for regexp when the ! character is not used
         VarFilterRegExp = VarFilterRegExp.Replace("?", ".")
         VarFilterRegExp = VarFilterRegExp.Replace("*", ".*")
       End If

       ' Matching ignores case, and Singleline lets "." match line breaks.
       reg = new Regex(VarFilterRegExp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
     End If

200:  oVarNames = oRuntimeEnv.GetInScopeVarNames()
     For Each varname In oVarNames
       If exclude <> "" Then
         If VBNetUtility.IsTagInList(varname, exclude, ",") Then Continue For
       End If

210:    If VarFilterRegExp <> "" Then
         ' With MatchTypes, a variable whose name fails still passes if it holds a structure
         ' whose type name matches the same pattern.
         If reg.IsMatch(varname) Then
         ElseIf MatchType Then
           value = oRuntimeEnv.GetVar(varname)
           If value IsNot Nothing AndAlso value.IsStructureType AndAlso reg.IsMatch(value.TypeName) Then
           Else
             Continue For
           End If
         Else
           Continue For
         End If
       End If
220:    If SkipVar Then
         If VBNetUtility.IsSameString(varname, SkipVarName, true) Then
           Continue For
         End If
       End If
250:      value = oRunTimeEnv.GetVar(varname)
300:      xmlRootNode.AppendChild(BLFMValues.CreateNodeNamedValue(newXmlDoc, new SFMNamedValue(varname, value), "", OnlyBaseTypes))
         OutIsEmptyData = False
     Next

     ' The root already hangs under a document with an XML declaration, which callers can reach
     ' through OwnerDocument.
     Return xmlRootNode
   Catch ex As Exception
     VBNetUtility.ErrHandlerRaise(ex, "")
   End Try

   ' Reached only when ErrHandlerRaise returns instead of throwing.
   Return Nothing
 End Function

       '---------------------------------------------------------
       ' Set current var value with values contained in xml
       '---------------------------------------------------------
       Public Shared Function SetVarsFromXml(nodeName As String, XMLVarDump As String, oSemanticEnv As FMSemanticEnv, oRuntimeEnv As FMRuntimeEnv, ByVal VarFilterRegExp As String, ByVal AdvancedOptions As String, ByRef OutIsEmptyData As Boolean) As GardeFen.Configurator.RDAppContext.ResultItem
   Dim xmlNewDoc As Xml.XmlDocument
   Dim result As ResultItem
   Dim value As FMValue
   Dim xmlRootNode As Xml.XmlNode
   Dim reg As Regex
   Dim AllMatchingsVarsStr As String
   Dim OneMatchingVarsStr As String
   Dim SubParts() As String
   Dim k As Int32
   Dim SkipVarName As String
   Dim SkipVar As Boolean
   Dim varname As String
   Dim nv As SFMNamedValue
   Dim RenameVar As String
   Dim MatchType As Boolean
   Dim exclude As String


   Try
     Dim xmlElement As Xml.XmlElement
     xmlNewDoc = New Xml.XmlDocument()
     reg = Nothing
     result = ResultItem.Ok()
     OutIsEmptyData = True

10:   xmlNewDoc.PreserveWhitespace = False
     ' Whitespace is dropped on load, so ChildNodes holds no whitespace text nodes to break the
     ' XmlElement loop variable.
     xmlNewDoc.LoadXml(XMLVarDump)

     SkipVarName = ""
100:  If VBNetUtility.DecodeTagInString(AdvancedOptions, "(SKIPVAR=", SkipVarName) Then SkipVar = True

     RenameVar = ""
     VBNetUtility.DecodeTagInString(AdvancedOptions, "(VARNAME=", RenameVar)

     exclude = ""
     VBNetUtility.DecodeTagInString(AdvancedOptions, "(EXCLUDE=", exclude)

     ' This flag comes from "(NOTYPECHECK)", not from "(MATCHTYPES)" as in GetVarsToXml.
     MatchType = VBNetUtility.IsTagInString(AdvancedOptions, "(NOTYPECHECK)")

110:  If VarFilterRegExp <> "" Then
       If VarFilterRegExp.Contains(",") Then
         AllMatchingsVarsStr = ""
         OneMatchingVarsStr = ""
         SubParts = VarFilterRegExp.Split(","c)
         For k = 0 To SubParts.Length - 1
           OneMatchingVarsStr = SubParts(k)
           If AllMatchingsVarsStr <> "" Then
             AllMatchingsVarsStr = AllMatchingsVarsStr & "|"  ' Joker between two different matches
           End If
           ' We can't add a joker at the begin and at the end of each match, because the searched expression could be multiline xml part.
           ' So instead, we anchore the expression with a begin character and a end character
           AllMatchingsVarsStr = AllMatchingsVarsStr & "^" & OneMatchingVarsStr.Trim() & "$"
         Next
         VarFilterRegExp = AllMatchingsVarsStr
       End If

       If Not VarFilterRegExp.StartsWith("*") Then
         If Not VarFilterRegExp.StartsWith("^") Then
           VarFilterRegExp = "^" & VarFilterRegExp  ' We need to anchore the expression with the beginning of the name
         End If
       End If
       If Not VarFilterRegExp.EndsWith("*") Then
         If Not VarFilterRegExp.EndsWith("$") Then
           VarFilterRegExp = VarFilterRegExp & "$"  ' We need to anchore the expression with the end of the match
         End If
       End If

       VarFilterRegExp = VarFilterRegExp.Replace("[", "\[").Replace("{", "\{").Replace("+", "\+")
       If Not VBNetUtility.IsTagInString(VarFilterRegExp, "!") Then
         ' Allow to use regexp *,? and convert it for regexp when the ! character is not used
         VarFilterRegExp = VarFilterRegExp.Replace("?", ".")
         VarFilterRegExp = VarFilterRegExp.Replace("*", ".*")
       End If

       reg = new Regex(VarFilterRegExp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
     End If

     nv = NOTHING ' dim nv better outside the loop
200:  xmlRootNode = xmlNewDoc.FirstChild
     ' FirstChild must be the root element. Input that starts with an XML declaration fails here,
     ' because the declaration's Name is "xml".
     If nodeName <> xmlRootNode.Name Then
       return ResultItem.Fail("XML data should start with a node named " & nodeName)
     End If

     ' Analyse each item
250:  For Each xmlElement In xmlRootNode.ChildNodes
260:    BLFMValues.GetSFMNamedValueFromNode(oSemanticEnv, xmlElement, nv)

270:    varname = nv.Name
       If exclude <> "" Then
         If VBNetUtility.IsTagInList(varname, exclude, ",") Then Continue For
       End If

300:    If VarFilterRegExp <> "" Then
         If Not reg.IsMatch(varname) Then Continue For
       End If

310:    If SkipVar Then
         ' The skip test compares the name read from XML, before any rename.
         If (varname = SkipVarName) Then Continue For
       End If

       If RenameVar <> "" Then
         ' Every element that passes is copied onto this one name, one after another.
         varname = RenameVar
       End If

325:    If oRuntimeEnv.ContainsVar(varname) Then
330:      value = oRuntimeEnv.GetVar(varname)
         If MatchType Then nv.Value.SetCopyByRef(True)  ' In that case, the value will be fully replaced
340:      value.CopyFrom(nv.Value, oSemanticEnv, result)
         ' Variables updated before a failing copy keep their new values. The rest of the XML is
         ' not applied.
         If result.IsFail Then Return result
         OutIsEmptyData = False
       Else
350:      oRuntimeEnv.AddVar(varname, nv.Value)
         OutIsEmptyData = False
       End If
     Next

     Return ResultItem.Ok()
   Catch ex As Exception
     VBNetUtility.ErrHandlerRaise(ex, "")
   End Try

   ' Reached only when ErrHandlerRaise returns instead of throwing.
   Return ResultItem.Fail("Unknown error")

 End Function

 ''' <summary>
 ''' Adds every child element as a variable, with no filter or options.
 ''' </summary>
 Public Shared Sub FromXML(semEnv As FMSemanticEnv, runEnv As FMRuntimeEnv, node As Xml.XmlNode)
   Dim xmlElem As Xml.XmlElement
   Dim nv As SFMNamedValue

   try
     ' Analyse each variables
100:  for each xmlElem in node.ChildNodes
       ' Reset each pass so the previous variable is never handed back to
       ' GetSFMNamedValueFromNode.
       nv = Nothing
       BLFMValues.GetSFMNamedValueFromNode(semEnv, xmlElem, nv)
       runEnv.AddVar(nv.Name, nv.Value)
     Next
   Catch ex As Exception
     VBNetUtility.ErrHandlerRaise(ex, "")
   End Try
 End Sub

 Public Shared Function GetNamedValuesFromXml(nodeName As String, XMLVarDump As String, ByVal VarFilterRegExp As String, ByVal Compressed As Boolean, ByVal AdvancedOptions As String) As List(Of SFMNamedValue)
   Dim xmlNewDoc As Xml.XmlDocument
   Dim result As ResultItem
   Dim xmlRootNode As Xml.XmlNode
   Dim reg As Regex
   Dim AllMatchingsVarsStr As String
   Dim OneMatchingVarsStr As String
   Dim SubParts() As String
   Dim k As Int32
   Dim SkipVarName As String
   Dim SkipVar As Boolean
   Dim varname As String
   Dim nv As SFMNamedValue
   Dim RenameVar As String
   dim theVars As List(Of SFMNamedValue)
   Dim exclude As String


   Try
     Dim xmlElement As Xml.XmlElement
     xmlNewDoc = New Xml.XmlDocument()
     reg = Nothing
     result = ResultItem.Ok()

     ' An empty node name falls back to the generic vars node name.
     if nodeName = "" then
       nodeName = GardeFen.Configurator.RDAppContext.GlobalsRD.XMLConst.XMLGeneric.VARS
     end if

     theVars = new Generic.list(Of SFMNamedValue)()

10:   if Compressed then
       ' Compressed input is unzipped before parsing, so XMLVarDump must then be the zipped
       ' string.
       XMLVarDump = ZipUtility.unzipString(XMLVarDump)
     end if

20:   xmlNewDoc.PreserveWhitespace = False
30:   xmlNewDoc.LoadXml(XMLVarDump)

     SkipVarName = ""
100:  If VBNetUtility.DecodeTagInString(AdvancedOptions, "(SKIPVAR=", SkipVarName) Then SkipVar = True

     RenameVar = ""
     VBNetUtility.DecodeTagInString(AdvancedOptions, "(VARNAME=", RenameVar)

     exclude = ""
     VBNetUtility.DecodeTagInString(AdvancedOptions, "(EXCLUDE=", exclude)

110:  If VarFilterRegExp <> "" Then
       If VarFilterRegExp.Contains(",") Then
         AllMatchingsVarsStr = ""
         OneMatchingVarsStr = ""
         SubParts = VarFilterRegExp.Split(","c)
         For k = 0 To SubParts.Length - 1
           OneMatchingVarsStr = SubParts(k)
           If AllMatchingsVarsStr <> "" Then
             AllMatchingsVarsStr = AllMatchingsVarsStr & "|"  ' Joker between two different matches
           End If
           ' We can't add a joker at the begin and at the end of each match, because the searched expression could be multiline xml part.
           ' So instead, we anchore the expression with a begin character and a end character
           AllMatchingsVarsStr = AllMatchingsVarsStr & "^" & OneMatchingVarsStr.Trim() & "$"
         Next
         VarFilterRegExp = AllMatchingsVarsStr
       End If

       If Not VarFilterRegExp.StartsWith("*") Then
         If Not VarFilterRegExp.StartsWith("^") Then
           VarFilterRegExp = "^" & VarFilterRegExp  ' We need to anchore the expression with the beginning of the name
         End If
       End If
       If Not VarFilterRegExp.EndsWith("*") Then
         If Not VarFilterRegExp.EndsWith("$") Then
           VarFilterRegExp = VarFilterRegExp & "$"  ' We need to anchore the expression with the end of the match
         End If
       End If

       VarFilterRegExp = VarFilterRegExp.Replace("[", "\[").Replace("{", "\{").Replace("+", "\+")
       If Not VBNetUtility.IsTagInString(VarFilterRegExp, "!") Then
         ' Allow to use regexp *,? and convert it for regexp when the ! character is not used
         VarFilterRegExp = VarFilterRegExp.Replace("?", ".")
         VarFilterRegExp = VarFilterRegExp.Replace("*", ".*")
       End If

       reg = new Regex(VarFilterRegExp, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
     End If

     nv = NOTHING ' dim nv better outside the loop
200:  xmlRootNode = xmlNewDoc.FirstChild
     ' FirstChild must be the root element, so input that starts with an XML declaration throws
     ' here.
     If nodeName <> xmlRootNode.Name Then Throw new Exception("XML data should start with a node named " & nodeName)

     ' Analyse each item
250:  For Each xmlElement In xmlRootNode.ChildNodes
260:    BLFMValues.GetSFMNamedValueFromNode(NOTHING, xmlElement, nv)

270:    varname = nv.Name
       If exclude <> "" Then
         If VBNetUtility.IsTagInList(varname, exclude, ",") Then Continue For
       End If

300:    If VarFilterRegExp <> "" Then
         If Not reg.IsMatch(varname) Then Continue For
       End If

310:    If SkipVar Then
         If (varname = SkipVarName) Then Continue For
       End If

       If RenameVar <> "" Then
         ' A new named value is built instead of changing the parsed one. If several elements
         ' pass, the list holds several entries under the same name.
         nv = New SFMNamedValue(RenameVar, nv.Value)
       End If

       theVars.Add(nv)

     Next

     Return theVars
   Catch ex As Exception
     VBNetUtility.ErrHandlerRaise(ex, "")
   End Try

   ' Reached only when ErrHandlerRaise returns instead of throwing.
   Return NOTHING

 End Function
End Class
