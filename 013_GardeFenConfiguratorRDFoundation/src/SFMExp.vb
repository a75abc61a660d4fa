Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext
''' <summary>
''' Expression Structure (not only IExpression.Exp). IMPORTANT: take always care of the Favor 
''' </summary>
''' <remarks></remarks>
Public Structure SFMExp
    ''' <summary>
    ''' Fields are written only by the constructors. Every member that changes text or type
    ''' returns a new value instead.
    ''' </summary>
    Private m_Text As String
    Private m_ExpType As GlobalsRD.Enumerate.E_EXP_TYPE

    ''' <summary>
    ''' Never returns Nothing: a default-constructed structure has no text yet and reads as "".
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            If m_Text Is Nothing Then Return ""
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property ExpType() As GlobalsRD.Enumerate.E_EXP_TYPE
        Get
            Return m_ExpType
        End Get
    End Property

    ''' <summary>
    ''' When no branch matches, the getter falls through to the implicit False. The same holds
    ''' for the other Is... properties below.
    ''' </summary>
    Public ReadOnly Property IsConstant() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Constant Then Return True
        End Get
    End Property

    Public ReadOnly Property IsEmptyConstant() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Constant AndAlso m_Text = "" Then Return True
        End Get
    End Property

    Public ReadOnly Property IsEmptyExpression() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Expression AndAlso m_Text = "" Then Return True
        End Get
    End Property

    Public ReadOnly Property IsEmptyVarRef() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.VarRef AndAlso m_Text = "" Then Return True
        End Get
    End Property

    ''' <summary>
    '''  Return true for value "True" "Vero" "1" "yes" "on"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsTrueConstant() As Boolean
        Get
            If ExpType <> GlobalsRD.Enumerate.E_EXP_TYPE.Constant Then Return False
            If m_Text = "" Then Return False
            Select Case m_Text.ToLowerInvariant()
                Case "true", "vero", "1", "yes", "on"
                    Return True
            End Select
            Return False
        End Get
    End Property

    ''' <summary>
    '''  Return true for value "False" "Falso" "0" "no" "off" "empty"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFalseConstant() As Boolean
        Get
            If ExpType <> GlobalsRD.Enumerate.E_EXP_TYPE.Constant Then Return False
            ' Empty text counts as false, unlike IsTrueConstant, so an empty constant is both
            ' IsEmptyConstant and IsFalseConstant.
            If m_Text = "" Then Return True
            Select Case m_Text.ToLowerInvariant()
                Case "false", "falso", "0", "no", "off"
                    Return True
            End Select
            Return False
        End Get
    End Property

    Public ReadOnly Property IsExpression() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Expression Then Return True
        End Get
    End Property

    Public ReadOnly Property IsVarReference() As Boolean
        Get
            If ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.VarRef Then Return True
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' Checks text only, whatever the type. Nothing text in a default structure
            ' compares equal to "" here.
            If m_Text = "" Then Return True
        End Get
    End Property

    Public Function ReplaceText(ByVal oldText As String, ByVal newText As String) As SFMExp
        ' String.Replace is case-sensitive and throws if oldText is Nothing or empty.
        Return New SFMExp(Text.Replace(oldText, newText), ExpType)
    End Function

    Public Function ChangeText(ByVal newText As String) As SFMExp
        Return New SFMExp(newText, ExpType)
    End Function

    Public Function ChangeExpType(ByVal newExpType As GlobalsRD.Enumerate.E_EXP_TYPE) As SFMExp
        Return New SFMExp(Text, newExpType)
    End Function

    Public Function Clone() As SFMExp
        Return New SFMExp(Text, ExpType)
    End Function

    ''' <summary>
    ''' Construct a SFMExp based on expType and Text without expType tag.
    ''' E.g. (Contant,"Ciao");
    ''' </summary>
    ''' <param name="textWithoutTagForExpType"></param>
    ''' <param name="expType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal textWithoutTagForExpType As String, ByVal expType As GlobalsRD.Enumerate.E_EXP_TYPE)
        ' Nothing is stored as "", so every constructed instance has non-null text.
        m_Text = If(textWithoutTagForExpType, "")
        m_ExpType = expType
    End Sub

    Public Sub New(ByVal oldExp As SFMExp)
        Me.New(oldExp.Text, oldExp.ExpType)
    End Sub

    Public Sub New(ByVal textWithTagForExpType As String)
        ' Empty input becomes "$C$", so the result is an empty constant.
        If textWithTagForExpType = "" Then
            textWithTagForExpType = "$C$"
        End If
        SetExpFromCompleteString(textWithTagForExpType)
    End Sub

    Public Shared Function GetExpFromCompleteString(ByVal textWithTagForExpType As String) As SFMExp
        Return New SFMExp(textWithTagForExpType)
    End Function

    ''' <summary>
    ''' Costruisce una espressione a partire da un testo e un Favor (con quest'ultimo di default)
    ''' </summary>
    ''' <param name="textWithOrWithoutTagForExpType"></param>
    ''' <param name="Favor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpFromCompleteString(ByVal textWithOrWithoutTagForExpType As String, ByVal Favor As GlobalsRD.Enumerate.E_EXP_TYPE) As SFMExp
        ' Text starting with "$" is treated as already tagged. Any other text, empty included,
        ' gets the Favor's description as a prefix, so "Width" with Favor VarRef is read as a
        ' variable reference.
        If textWithOrWithoutTagForExpType = "" OrElse textWithOrWithoutTagForExpType.StartsWith("$") = False Then
            textWithOrWithoutTagForExpType = EnumUtility.GetDescriptionFromEnum(Favor) & textWithOrWithoutTagForExpType
        End If
        Return New SFMExp(textWithOrWithoutTagForExpType)
    End Function

    ''' <summary>
    ''' Accepts bare boolean words or tagged text. Nothing or whitespace gives False, and so
    ''' does "-1". "yes" and "on" are not matched here; they fall through to parsing and become
    ''' constants with that text.
    ''' </summary>
    Public Shared Function GetExpFromCompleteString_Bool(ByVal textWithTagForExpType As String) As SFMExp
        If textWithTagForExpType Is Nothing OrElse textWithTagForExpType.Trim() = "" Then
            Return FalseConstant()
        End If
        Select Case textWithTagForExpType.ToLowerInvariant()
            Case "true", "vero", "1"
                Return TrueConstant()
            Case "false", "falso", "0", "-1"
                Return FalseConstant()
            Case Else
                Return New SFMExp(textWithTagForExpType)
        End Select
    End Function

    ''' <summary>
    ''' Order matters. The three common tags are matched first. In the generic scan below, the
    ''' first enum value whose description is a prefix wins. Text with no known tag becomes a
    ''' constant holding the whole string.
    ''' </summary>
    Private Sub SetExpFromCompleteString(ByVal sString As String)

        Try
10:             If sString = "" Then
                m_ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Constant
                m_Text = ""
                Exit Sub
            End If

20:             If sString.StartsWith("$=$") Then
                m_ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Expression
                ' Drops the three-character tag, so "$V$Width" gives VarRef "Width".
                m_Text = sString.Substring(3)
                Exit Sub
            End If
            If sString.StartsWith("$C$") Then
                m_ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Constant
                m_Text = sString.Substring(3)
                Exit Sub
            End If
            If sString.StartsWith("$V$") Then
                m_ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.VarRef
                m_Text = sString.Substring(3)
                Exit Sub
            End If

            'l'elemento potrebbe anche non contenere il favor. In questo caso è una costante.
            'Per gestirlo va in ricerca dei vari Favor fino a che individua il testo
30:             For Each eFav As GlobalsRD.Enumerate.E_EXP_TYPE In [Enum].GetValues(GetType(GlobalsRD.Enumerate.E_EXP_TYPE))
                ' Picks up the remaining types, such as TExpression and TConstant, by the
                ' description attached to each enum value.
                If sString.StartsWith(GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(eFav)) Then
                    m_ExpType = eFav
40:                     m_Text = sString.Substring(GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(eFav).Length)
                    If m_Text Is Nothing Then
                        m_Text = ""
                    End If
                    Exit Sub
                End If
            Next

            'Se arriva qui significa che è una costante senza favor
50:             m_ExpType = GlobalsRD.Enumerate.E_EXP_TYPE.Constant
            ' Text that starts with "$" but matches no tag also ends here, and keeps its tag
            ' characters.
            m_Text = sString
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Transforms the content of the current exp (Text/ExpType) into a string with appropriate tag
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCompleteStringFromExp() As String
        ' This is the inverse of the string constructor: VarRef "Width" becomes "$V$Width",
        ' and an empty constant becomes "$C$". TExpression and TConstant use fixed tags; other
        ' types use their enum description.
        Dim sString As String = ""
        Try
            Select Case ExpType
                Case GlobalsRD.Enumerate.E_EXP_TYPE.Expression
                    sString = "$=$"
                Case GlobalsRD.Enumerate.E_EXP_TYPE.Constant
                    sString = "$C$"
                Case GlobalsRD.Enumerate.E_EXP_TYPE.VarRef
                    sString = "$V$"
                Case GlobalsRD.Enumerate.E_EXP_TYPE.TExpression
                    sString = "$=T$"
                Case GlobalsRD.Enumerate.E_EXP_TYPE.TConstant
                    sString = "$CT$"
                Case Else
                    sString = GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(ExpType)
            End Select
            sString &= Text
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return sString
    End Function

    ''' <summary>
    ''' Return the given constant in text form (without the tag $C$) if the exp is a constant.
    ''' Otherwise it will return the complete string from exp with the appropriate tag.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConstantTextOrTaggedExpression() As String

        ' Only constants lose their tag. A constant whose text itself begins with a tag would
        ' therefore be read back by the string constructor as that other type.
        If Me.IsConstant Then
            Return Text
        Else
            Return GetCompleteStringFromExp()
        End If

    End Function

    Public Function CheckEquals(ByVal exp As SFMExp) As Boolean

        If exp.ExpType <> Me.ExpType Then
            Return False
        End If
        ' The type must match exactly, but text is compared ignoring case, so constants "True"
        ' and "true" are equal.
        If String.Compare(exp.Text, Me.Text, True) <> 0 Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' If the actual exp is a constant with boolean value, change it to with the opposite value 
    ''' (e.g. $C$True ->$C$False).
    ''' Return always a copy of Exp
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToggleBoolConstant() As SFMExp
        ' Non-constants come back unchanged, as a copy since this is a structure. Any constant
        ' text outside the true list toggles to True, including empty or non-boolean text.
        If Me.IsConstant = False Then Return Me
        Select Case Text.ToLowerInvariant()
            Case "true", "vero", "1", "yes", "on"
                Return FalseConstant()
            Case Else
                Return TrueConstant()
        End Select
    End Function

    Public Shared Function TrueConstant() As SFMExp
        Return New SFMExp("True", GlobalsRD.Enumerate.E_EXP_TYPE.Constant)
    End Function

    Public Shared Function FalseConstant() As SFMExp
        Return New SFMExp("False", GlobalsRD.Enumerate.E_EXP_TYPE.Constant)
    End Function

    Public Shared Function BoolConstant(ByVal value As Boolean) As SFMExp
        Return If(value, TrueConstant(), FalseConstant())
    End Function

    Public Shared Function EmptyConstant() As SFMExp
        Return New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.Constant)
    End Function

    ''' <summary>
    '''Gets a constant with the string value.
    ''' </summary>
    Public Shared Function NewConstant(ByVal value As String) As SFMExp
        Return New SFMExp(value, GlobalsRD.Enumerate.E_EXP_TYPE.Constant)
    End Function

    Public Shared Function EmptyVarRef() As SFMExp
        Return New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.VarRef)
    End Function

    Public Shared Function EmptyExpression() As SFMExp
        Return New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.Expression)
    End Function

    ''' <summary>
    '''Gets an VB-Expression with the given expression.
    ''' </summary>
    Public Shared Function NewExpression(ByVal expr As String) As SFMExp
        Return New SFMExp(expr, GlobalsRD.Enumerate.E_EXP_TYPE.Expression)
    End Function

    ''' <summary>
    '''Gets a VarRef with the given name.
    ''' </summary>
    Public Shared Function NewVarRef(ByVal expr As String) As SFMExp
        Return New SFMExp(expr, GlobalsRD.Enumerate.E_EXP_TYPE.VarRef)
    End Function

    ''' <summary>
    ''' Returns the text without its tag; use GetCompleteStringFromExp to keep the type.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function

    ''' <summary>
    ''' Reads only Text; ExpType is not consulted.
    ''' </summary>
    Public Function ToBool() As Boolean
        Return VBNetUtility.Str2Bool(Text)
    End Function

End Structure
