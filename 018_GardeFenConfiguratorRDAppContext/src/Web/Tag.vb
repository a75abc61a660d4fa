Namespace Web

  Public Class Tag

    Public Shared Function TAG_STRING(ByVal value As Enumerate.Web.E_TAGTYPE) As String
      ' The marker comes from the enum member name via ToString, so renaming a member changes the
      ' marker text.
      Return "##### " & value.ToString & " #####"
    End Function

    ''' <summary>
    '''preparo una stringa javascript contenente tutti piú oggetti
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WRJScriptTag() As String
      Dim str As String = "<SCRIPT language=""JavaScript"">"
      For Each itm As Enumerate.Web.E_TAGTYPE In System.Enum.GetValues(GetType(Enumerate.Web.E_TAGTYPE))
        ' Emits one JavaScript var per member, named after it, so every member name must be a
        ' valid JavaScript identifier.
        str &= "var " & itm.ToString & " = '" & TAG_STRING(itm) & "';" & System.Environment.NewLine
      Next
      str &= "</SCRIPT>"
      Return str
    End Function

    ''' <summary>
    ''' We need to add <script></script> tags
    ''' to the generic javascript block to our client
    ''' </summary>
    ''' <param name="sJavaScriptBlock"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InjectJScriptTag(ByVal sJavaScriptBlock As String) As String
      ' The block is inserted unchanged. A closing script tag inside it would end the element
      ' early.
      Dim ret As String = "<SCRIPT language=""JavaScript"">"
      ret &= sJavaScriptBlock
      ret &= "</SCRIPT>" 'chiude il blocco java script
      Return ret
    End Function
  End Class

End Namespace
