' Builds the candidate lists an expression editor can offer, and provides a bounded undo/redo
' history. Each Util method returns a ListDictionary of ValueInfo entries keyed by display text:
' the possible values of a type, the fields of a type found through the semantic environment, or
' the registered functions whose names match a template. LimitedSizeStack keeps the newest entry
' first in its linked list, moves undone entries into a separate redo buffer, and clears that
' buffer on every new Push. UndoTextPoint is the snapshot of text, position and scroll offset that
' such a history can hold.
Option Explicit On

Imports System.Collections.Specialized
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.SyntaxRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Constants
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDBusinessLogic
Imports GardeFen.ExpressionLanguage.ELCommand
Imports GardeFen.ExpressionLanguage.ELOpcode
Imports GardeFen.ExpressionLanguage.TypeSystem
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.TranslatorMessages
Imports GardeFen.ExpressionLanguage.ELUtil


Public Class Util


    Public Shared Function GetValuesInfos(ByVal oType As FMType) As ListDictionary
        Const STACKNAME As String = "GetValuesInfos"

        Try
            Dim Name As String = EMPTY_STRING
            Dim Expression As String = EMPTY_STRING
            Dim vInfos As New ListDictionary
            Dim vi As ValueInfo
30:             Dim baseType As TypeRD.E_BASETYPE = oType.baseType


            'build the list of values' elements
            '(we should have a list of possible values)
            For Each vitm As SFMValItem In oType.typeValues.ValItemArrayList
                ' Name and Expression are reset on each pass, so an item whose expression type
                ' matches no Case below gets an empty Name.
                Name = EMPTY_STRING
                Expression = EMPTY_STRING
                Select Case vitm.ValueExp.ExpType
                    Case Enumerate.E_EXP_TYPE.Constant

                        ' String constants are quoted with inner quotes doubled, so the text ab"c
                        ' becomes "ab""c" and reads back as the same literal.
                        If baseType = TypeRD.E_BASETYPE.bString Then
55:                             Name = AUX_DOUBLE_QUOTE + vitm.ValueExp.Text.Replace("""", """""") + AUX_DOUBLE_QUOTE
                        Else
60:                             Name = vitm.ValueExp.Text
                        End If
                    Case Enumerate.E_EXP_TYPE.Field
70:                         Name = vitm.ValueExp.Text
                    Case Enumerate.E_EXP_TYPE.SystemVariable
90:                         Name = vitm.ValueExp.Text
                End Select

                ' The alias becomes the entry's Expression: a constant alias is used as written,
                ' and any other alias is quoted the same way string constants are.
                If vitm.AliasExp.IsEmpty Then
                    Expression = EMPTY_STRING
                Else
                    If vitm.AliasExp.IsConstant Then
                        Expression = vitm.AliasExp.Text
                    Else
                        Expression = AUX_DOUBLE_QUOTE + vitm.AliasExp.Text.Replace("""", """""") + AUX_DOUBLE_QUOTE
                    End If
                End If
100:                vi = New ValueInfo(Name, Expression, RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.CONSTANT))
110:                If Not vInfos.Contains(vi.Text) Then
                    ' Entries are keyed by display text; when two items produce the same text,
                    ' only the first one is kept.
                    vInfos.Add(vi.Text, vi)
                End If
            Next

            ' Three-state types also get the undefined, true and false descriptions, even when the
            ' type's own value list holds none of them; duplicates are skipped by text as above.
            If oType.baseType = TypeRD.E_BASETYPE.bThreeState Then
200:                Name = Support.GetDescriptionFromEnum(E_THREESTATE_VALUE.undefined)
                vi = New ValueInfo(Name, RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.CONSTANT))
                If Not vInfos.Contains(vi.Text) Then
                    vInfos.Add(vi.Text, vi)
                End If
220:                Name = Support.GetDescriptionFromEnum(E_THREESTATE_VALUE.true)
                vi = New ValueInfo(Name, RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.CONSTANT))
                If Not vInfos.Contains(vi.Text) Then
                    vInfos.Add(vi.Text, vi)
                End If
240:                Name = Support.GetDescriptionFromEnum(E_THREESTATE_VALUE.false)
                vi = New ValueInfo(Name, RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.CONSTANT))
                If Not vInfos.Contains(vi.Text) Then
                    vInfos.Add(vi.Text, vi)
                End If
            End If

            Return vInfos
        Catch ex As Exception
            ErrHandlerRaise(ex)
        End Try

        ' Reached only if ErrHandlerRaise returns instead of throwing, so callers can receive
        ' Nothing.
        Return Nothing
    End Function


    ''' <summary>
    ''' Lists the fields that semEnv reports for oType's name, each shown with the field image;
    ''' names that would not parse bare are wrapped in braces.
    ''' </summary>
    Public Shared Function GetFieldInfos(ByVal semEnv As FMSemanticEnv, ByVal oType As FMType) As ListDictionary
        Const STACKNAME As String = "GetFieldInfos"

        Try
10:             Dim FldName As String
            Dim fInfos As New ListDictionary
            Dim fi As ValueInfo
            'look up all the fields for the passed type
            For Each fld As FMField In semEnv.LookupFields(oType.Name)
                'the name can have spaces therefore it must be enclosed in { }
                FldName = fld.Name
                ' Braces are added whenever an illegal character appears at any index.
                If FldName.IndexOfAny(IllegalFieldChars.ToCharArray) >= 0 Then
                    ' For example, if the space character is among IllegalFieldChars, the field
                    ' Unit Price is listed as {Unit Price}. The braced form is also the duplicate
                    ' key checked below.
                    FldName = AUX_CURLY_BRACKETS_OPEN & FldName & AUX_CURLY_BRACKETS_CLOSE
                End If
50:                 fi = New ValueInfo(FldName, RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.TYPE_FIELD))
60:                 If Not fInfos.Contains(fi.Text) Then
                    fInfos.Add(fi.Text, fi)
                End If
            Next
            Return fInfos
        Catch ex As Exception
            ErrHandlerRaise(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Matches on the plain function name but displays the name with its argument list, plus the
    ''' description. Unlike the other two methods, this one has no Try block.
    ''' </summary>
    Public Shared Function GetFunctionInfos(ByVal FuncTemplate As String, ByVal semEnv As FMSemanticEnv) As ListDictionary
        Dim funcInfos As New ListDictionary
        Dim fi As ValueInfo

        For Each t As FunctionEntry In SymbolTableUtil.GetFunctions
            If StringsUtil.Contains(t.Name, FuncTemplate, True) Then
                fi = New ValueInfo(t.NameWithArgs, t.Description,
                                   RDImageListManager.GetImageIndex(Enumerate.E_ELEMENT_IMGKEY.CALLFUNC))
                ' There is no Contains check here, so a second function with the same Name makes
                ' ListDictionary.Add throw ArgumentException.
                funcInfos.Add(t.Name, fi)
            End If
        Next
        Return funcInfos
    End Function

End Class

#Region "Util classes"
''' <summary>
''' The list's First node is the current state, and older states follow it. Popped states go to the
''' front of _PopBuffer, so Redo restores them newest-first.
''' </summary>
Public Class LimitedSizeStack(Of T)
    Inherits LinkedList(Of T)

    Private ReadOnly _maxSize As Integer

    Private _PopBuffer As LinkedList(Of T)
    Public Sub New(ByVal MaxSize As Integer)
        Me._maxSize = MaxSize
        _PopBuffer = New LinkedList(Of T)
    End Sub

    ''' <summary>
    ''' Push adds the new state at the front and drops the oldest one once the count goes over the
    ''' limit. With a limit of 3 and [C,B,A], pushing D gives [D,C,B] after A is removed. A new
    ''' state makes every pending redo invalid.
    ''' </summary>
    Public Sub Push(ByVal item As T)

        MyBase.AddFirst(item)
        If Me.Count() > _maxSize Then
            Me.RemoveLast()
        End If
        _PopBuffer.Clear()

    End Sub

    ''' <summary>
    ''' On an empty list this returns Nothing (the default of T). A single remaining entry is
    ''' returned without being removed, so the base state can never be popped away.
    ''' </summary>
    Public Function Pop() As T
        If (Me.Count() <= 0) Then
            Return Nothing
        ElseIf Me.Count() = 1 Then
            Return PeekFirst()
        End If
        Dim res As T = Me.First.Value
        Me.RemoveFirst()
        _PopBuffer.AddFirst(res)
        Return res
    End Function

    Public Function PeekFirst() As T
        If (Me.Count() <= 0) Then
            Return Nothing
        End If
        Return Me.First.Value
    End Function

    Public ReadOnly Property CanUndo() As Boolean
        Get
            If Me.Count >= 2 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Discards the current state and returns the one before it. Starting from [C,B,A], C moves to
    ''' the redo buffer and B is returned. With one entry, that entry is returned unchanged.
    ''' </summary>
    Public Function Undo() As T

        If Me.Count = 1 Then
            Return Me.PeekFirst()
        Else
            Me.Pop()
            Return Me.PeekFirst()
        End If

    End Function


    Public ReadOnly Property CanRedo() As Boolean
        Get
            If _PopBuffer Is Nothing Then
                Return False
            End If


            If _PopBuffer.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the most recently undone entry and moves it from the redo buffer back onto this
    ''' stack.
    ''' </summary>
    Public Function Redo() As T
        If Not CanRedo Then
            Return Nothing
        Else
            Dim res As T = _PopBuffer.First.Value
            _PopBuffer.RemoveFirst()
            ' Adds through MyBase.AddFirst rather than Push, so the remaining redo entries
            ' survive. Every restored entry was popped from this list earlier, so the count never
            ' goes over the limit.
            MyBase.AddFirst(res)
            Return res
        End If
    End Function
End Class


''' <summary>
''' One history entry for an editor: the full text, the position within it, and the scroll offset,
''' as passed to the constructor.
''' </summary>
Public Class UndoTextPoint
    Public text As String
    Public pos As Integer
    Public scroll As Drawing.Point


    Public Sub New(ByVal text As String, ByVal pos As Integer, ByVal scroll As Drawing.Point)
        Me.text = text
        Me.pos = pos
        Me.scroll = scroll
    End Sub

End Class


#End Region
