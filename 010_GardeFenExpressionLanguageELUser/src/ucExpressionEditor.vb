Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Widgets.CSControls.CommandManagement

''' <summary>
''' The expression editor: the coloured editor box (ucRTB) with operator and value buttons above
''' it, and below a splitter the variables (ucVars), the functions up to the caller's tier
''' (ucFunctions) and, when tags are given, the constant tags (ucConstantTags). Check shows the
''' expression's type or its error; OK and Cancel end the edit through ResultEvent.
''' </summary>
Public Class ucExpressionEditor

    ''' <summary>
    ''' Tells the ResultEvent handler whether the edit ended with OK or Cancel.
    ''' </summary>
    Public Class ResultEventArgs
        Inherits EventArgs

        Public Enum E_RESULT
            OK
            CANCEL
        End Enum

        Private ReadOnly m_Result As E_RESULT
        Public Sub New(ByVal result As E_RESULT)
            m_Result = result
        End Sub
        Public ReadOnly Property Result() As E_RESULT
            Get
                Return m_Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised by the OK and Cancel buttons only; OK does not run CheckExpression first.
    ''' </summary>
    Public Event ResultEvent As EventHandler(Of ResultEventArgs)

    ''' <summary>
    ''' Its command manager binds each operator and value button to its handler through the button's
    ''' tag.
    ''' </summary>
    Private ReadOnly m_State As New state()
    ''' <summary>
    ''' This same instance is given to rtbExpression in Init, so the errors CheckExpression collects
    ''' are the ones the editor box underlines.
    ''' </summary>
    Private ReadOnly m_ErrorManager As New ELErrorManager()
    ''' <summary>
    ''' Set by Init; CheckExpression reads its Env and the function filter reuses m_TierLevel, so
    ''' Init must run before either.
    ''' </summary>
    Private m_EditorContext As EditorContext
    Private m_TierLevel As Integer

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent because the buttons go into pnlOperators, which it
        ' creates.
        AddCommandButtons()
    End Sub

    ''' <summary>
    ''' Height of the part above the splitter (the buttons and the editor box).
    ''' </summary>
    Public Property TopPanelHeight() As Integer
        Get
            Return pnlTop.Height
        End Get
        Set(ByVal value As Integer)
            pnlTop.Height = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Text() As String
        Get
            Return rtbExpression.Text
        End Get
        Set(ByVal value As String)
            rtbExpression.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The tags the Tags page offers, in ucConstantTags' text form; set before the editor is
    ''' shown. Without tags the page stays hidden.
    ''' </summary>
    Public Property ConstantTags() As String

    ''' <summary>
    ''' Always returns True; a Nothing initText is treated as empty.
    ''' </summary>
    Public Function Init(ByVal oEditorContext As EditorContext, ByVal tierLevel As Integer, ByVal hideExtraCtxMenu As Boolean, ByVal initText As String) As Boolean
        m_EditorContext = oEditorContext
        m_TierLevel = tierLevel
        If initText Is Nothing Then initText = ""

        rtbExpression.Init(oEditorContext, m_ErrorManager, hideExtraCtxMenu, initText)
        ' Puts the caret after the initial text, so the first insert appends to it.
        rtbExpression.SelectionStart = initText.Length
        rtbExpression.SelectionLength = 0

        Dim vars As New List(Of FMVar)
        ' With no environment the variable list stays empty.
        If oEditorContext.Env IsNot Nothing Then vars.AddRange(oEditorContext.Env.AllVarInScope(True))
        ucVars1.Init(vars, oEditorContext.Env, True)
        ' An empty filter lists every function up to the tier.
        ucFunctions1.Init(ELUtil.SymbolTableUtil.GetFunctions(), tierLevel, "")

        If Not String.IsNullOrEmpty(ConstantTags) Then
            ucConstantTags1.Init(ConstantTags, initText)
            ' The Contains check keeps a repeated Init from adding the page twice; a later Init
            ' without tags leaves the page as it was.
            If Not tabLists.TabPages.Contains(tabTags) Then tabLists.TabPages.Add(tabTags)
        End If

        lblStatus.Text = ""
        Return True
    End Function

    ''' <summary>
    ''' Checks the expression against the editor's semantic environment. The error, if any, is
    ''' underlined in the editor box and shown below it; otherwise the type is shown.
    ''' </summary>
    Public Function CheckExpression() As Boolean
        Dim sText As String = rtbExpression.Text
        ' The selection is saved so the Finally block can put the caret back after the check and
        ' the error underlining.
        Dim iStart As Integer = rtbExpression.SelectionStart
        Dim iLength As Integer = rtbExpression.SelectionLength
        ' Clears the previous error and underline first, so a fixed expression does not keep
        ' showing an old error.
        m_ErrorManager.ClearError()
        rtbExpression.ClearHighlightError()
        ' A blank expression counts as valid.
        If sText.Trim() = "" Then
            lblStatus.Text = ""
            Return True
        End If
        ' The two-character prefix is replaced by two spaces, not removed, so an error's line and
        ' column still match the text in the box.
        If sText.StartsWith("E$") Then sText = "  " & sText.Substring(2)
        Dim ast As Object = Nothing
        Dim oType As FMType = Nothing
        Try
            ' An error reaches the editor box through the error manager's notification, which
            ' underlines it there.
            oType = New EL().SemanticCheck(sText, m_EditorContext.Env, False, False, m_ErrorManager, ast)
        Catch ex As Exception
            ' An exception from the check is shown in red and counts as invalid; the Finally block
            ' still restores the selection.
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = ex.Message
            Return False
        Finally
            rtbExpression.Select(iStart, iLength)
        End Try
        Dim oErr As ELError = m_ErrorManager.ELError
        If oErr IsNot Nothing Then
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = String.Format("{0} (line {1}, col {2})", oErr.Message, oErr.Line, oErr.Col)
            Return False
        End If
        lblStatus.ForeColor = SystemColors.ControlText
        ' The type name is appended only when the check returned one.
        lblStatus.Text = LanguageContext.LNG("exped_ok", "OK") & If(oType Is Nothing, "", ": " & oType.Name)
        Return True
    End Function

#Region "Buttons"

    ''' <summary>
    ''' Buttons appear in this order in pnlOperators. OperatorText also handles tags with no button
    ''' here (ELEV3, EXP, LOG, SIN, COS, TAN).
    ''' </summary>
    Private Shared ReadOnly OperatorCommands() As String = {
        state.CMD_OPER_PLUS, state.CMD_OPER_MINUS, state.CMD_OPER_MULT, state.CMD_OPER_DIV,
        state.CMD_OPER_EQUAL, state.CMD_OPER_NOTEQUAL, state.CMD_OPER_LESS, state.CMD_OPER_GREATER,
        state.CMD_OPER_LESSEQUAL, state.CMD_OPER_GREATEREQUAL, state.CMD_OPER_BRACKETS,
        state.CMD_OPER_AND, state.CMD_OPER_OR, state.CMD_OPER_XOR, state.CMD_OPER_NOT,
        state.CMD_OPER_ELEV2, state.CMD_OPER_ELEVY, state.CMD_OPER_SQRT, state.CMD_OPER_COMMENT}

    Private Shared ReadOnly ValueCommands() As String = {state.CMD_GET_DATE, state.CMD_GET_BOOLEAN, state.CMD_GET_CONSTANTS}

    Private Sub AddCommandButtons()
        For Each sTag As String In OperatorCommands
            ' The comment button's caption is a single quote; every other operator button shows
            ' its tag as caption.
            AddCommandButton(sTag, If(sTag = state.CMD_OPER_COMMENT, "'", sTag), AddressOf OperatorCommand_Execute)
        Next
        AddCommandButton(state.CMD_GET_DATE, LanguageContext.LNG("exped_date", "Date..."), AddressOf ValueCommand_Execute)
        AddCommandButton(state.CMD_GET_BOOLEAN, LanguageContext.LNG("exped_boolean", "Boolean..."), AddressOf ValueCommand_Execute)
        AddCommandButton(state.CMD_GET_CONSTANTS, LanguageContext.LNG("exped_constants", "Constants..."), AddressOf ValueCommand_Execute)
    End Sub

    Private Sub AddCommandButton(ByVal sTag As String, ByVal sCaption As String, ByVal handler As Command.ExecuteHandler)
        Dim btn As New Button()
        btn.Text = sCaption
        btn.AutoSize = True
        btn.AutoSizeMode = AutoSizeMode.GrowAndShrink
        btn.Margin = New Padding(1)
        ' Buttons are named "btn" plus their tag.
        btn.Name = "btn" & sTag
        ' Keeps the buttons out of the tab order, so Tab moves between the editor and the lists.
        btn.TabStop = False
        pnlOperators.Controls.Add(btn)
        ' A click runs the handler with this command, whose Tag is sTag; the handlers choose the
        ' text to insert from that tag.
        Dim cmd As Command = m_State.CmdManager.Add(New Command(sTag, handler))
        cmd.AddInstance(btn)
    End Sub

    ''' <summary>
    ''' The text an operator button puts in at the caret: function names get their brackets,
    ''' powers their operator, words spaces around them.
    ''' </summary>
    Friend Shared Function OperatorText(ByVal sTag As String) As String
        Select Case sTag
            Case state.CMD_OPER_ELEV2 : Return "^2"
            Case state.CMD_OPER_ELEV3 : Return "^3"
            Case state.CMD_OPER_ELEVY : Return "^"
            Case state.CMD_OPER_SQRT, state.CMD_OPER_EXP, state.CMD_OPER_LOG, state.CMD_OPER_SIN, state.CMD_OPER_COS, state.CMD_OPER_TAN
                Return sTag & "()"
            Case state.CMD_OPER_AND, state.CMD_OPER_OR, state.CMD_OPER_XOR
                Return " " & sTag & " "
            Case state.CMD_OPER_NOT
                Return sTag & " "
            Case state.CMD_OPER_COMMENT
                ' The newline puts the comment marker at the start of a new line.
                Return vbLf & sTag
            Case Else
                Return sTag
        End Select
    End Function

    Private Sub OperatorCommand_Execute(ByVal cmd As Command)
        rtbExpression.InsertText(OperatorText(cmd.Tag))
        ' Gives the focus back to the editor box so typing continues at the caret.
        rtbExpression.SetFocus()
    End Sub

    Private Sub ValueCommand_Execute(ByVal cmd As Command)
        Dim sText As String = Nothing
        ' Each value dialog can be cancelled; sText then stays Nothing and nothing is inserted,
        ' though the focus still goes back to the box.
        Select Case cmd.Tag
            Case state.CMD_GET_DATE
                Dim d As Date? = frmDate.GetDate()
                ' The date is written as a NewDate call with unpadded year, month and day.
                If d.HasValue Then sText = String.Format("NewDate({0}, {1}, {2})", d.Value.Year, d.Value.Month, d.Value.Day)
            Case state.CMD_GET_BOOLEAN
                Dim b As Boolean
                If frmBoolean.GetValue(b) Then sText = If(b, "True", "False")
            Case state.CMD_GET_CONSTANTS
                Dim s As String = Nothing
                If frmConstants.GetValue(s) Then sText = s
        End Select
        If sText IsNot Nothing Then rtbExpression.InsertText(sText)
        rtbExpression.SetFocus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        RaiseEvent ResultEvent(Me, New ResultEventArgs(ResultEventArgs.E_RESULT.OK))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        RaiseEvent ResultEvent(Me, New ResultEventArgs(ResultEventArgs.E_RESULT.CANCEL))
    End Sub

    Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheck.Click
        CheckExpression()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        ' Raises HelpRequested at the mouse position.
        OnHelpRequested(New HelpEventArgs(MousePosition))
    End Sub

#End Region

#Region "Lists"

    Private Sub ucVars1_ItemDblClick(ByVal sender As Object, ByVal e As ucVars.ItemDblClickArgs) Handles ucVars1.ItemDblClick
        rtbExpression.InsertText(e.Text)
        rtbExpression.SetFocus()
    End Sub

    Private Sub ucFunctions1_ItemDblClick(ByVal sender As Object, ByVal e As ucFunctions.ItemDblClickArgs) Handles ucFunctions1.ItemDblClick
        rtbExpression.InsertText(e.Text)
        rtbExpression.SetFocus()
    End Sub

    Private Sub txtFunctionFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFunctionFilter.TextChanged
        ' Rebuilds the whole function list at each keystroke; a non-empty filter expands every
        ' node so the matches are visible.
        ucFunctions1.Init(ELUtil.SymbolTableUtil.GetFunctions(), m_TierLevel, txtFunctionFilter.Text.Trim())
        If txtFunctionFilter.Text.Trim() <> "" Then ucFunctions1.ExpandAll()
    End Sub

    Private Sub ucConstantTags1_ItemChecked(ByVal sender As Object, ByVal e As ucConstantTags.ItemCheckedArgs) Handles ucConstantTags1.ItemChecked
        ' Checking a tag inserts its text at the caret.
        rtbExpression.InsertText(e.Text)
    End Sub

    Private Sub ucConstantTags1_ItemUnChecked(ByVal sender As Object, ByVal e As ucConstantTags.ItemCheckedArgs) Handles ucConstantTags1.ItemUnChecked
        ' Unchecking a tag removes that text again, so the expression follows the checked tags.
        rtbExpression.RemoveText(e.Text)
    End Sub

#End Region

End Class
