' Implements a rich-text expression editor that colors tokens, highlights errors and brackets,
' records undo snapshots and pops up an intellisense list. User edits raise TextChanged, which
' pushes an undo point and calls DoRefreshTextFormat, which in turn runs RefreshTextFormat,
' directly for short text or by timer for long text. RefreshTextFormat lexes the text, colors each
' token from the editor context, notifies the error manager, and hands the token before the caret
' to DoIntellisense. The flags m_LockEvents and Formatting are shared by all these paths to
' silence the event handlers while the control rewrites its own text or selection. Init must
' succeed first, because formatting, undo recording, selection handling and notify handling all
' return early while m_Init is False. Option Compare Text makes every = and Select Case string
' comparison in the file case-insensitive.
Option Compare Text

Imports antlr
Imports GardeFen.Widgets.CSControls.Controls
Imports GardeFen.Widgets.CSControls.Controls.AdvRichTextBox
Imports GardeFen.ExpressionLanguage.ELLogic
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.VBNetUtility.StringUtil
Imports System.Math

Public Class ucRTB

#Region "Declarations"
    ''' <summary>
    ''' Supplies colors, intellisense token tests, the evaluation environment and the menu
    ''' callbacks; it stays Nothing until Init, and both public properties fall back to defaults
    ''' while it is.
    ''' </summary>
    Private m_EditorContext As EditorContext
    ''' <summary>
    ''' Declared WithEvents so that the manager's NotifyEvent reaches m_EditorContext_NotifyEvent,
    ''' which redraws the error underline.
    ''' </summary>
    Private WithEvents m_ELErrorManager As ELLogic.ELErrorManager
    ''' <summary>
    ''' Becomes True only at the end of a successful Init; RefreshTextFormat, BusyOrNotInitialized,
    ''' SelectionChanged and the notify handler all do nothing while it is False.
    ''' </summary>
    Private m_Init As Boolean

    Private m_Formatting As Boolean
    ''' <summary>
    ''' True while a format or highlight pass moves the selection around; DoRefreshTextFormat, the
    ''' timer tick, ClearHighlightError and BusyOrNotInitialized test it to avoid re-entering
    ''' formatting or recording undo points for formatting-only changes.
    ''' </summary>
    Private Property Formatting() As Boolean
        Get
            Return Me.m_Formatting
        End Get
        Set(ByVal Value As Boolean)
            m_Formatting = Value
        End Set
    End Property

    ''' <summary>
    ''' Set in the Finally of the first RefreshTextFormat pass that gets past its early guards,
    ''' after which VisibleChanged no longer requests a format.
    ''' </summary>
    Private m_FormattedOnce As Boolean
    ''' <summary>
    ''' Text snapshots for undo and redo, created with a capacity argument of 64; ucRTB_TextChanged
    ''' pushes one per user edit with the text, caret and scroll position.
    ''' </summary>
    Private undoList As New LimitedSizeStack(Of UndoTextPoint)(64)
    ''' <summary>
    ''' Set around every programmatic change of text or selection so that OnTextChanged,
    ''' TextChanged, SelectionChanged and the notify handler ignore it; each setter clears it again
    ''' in a Finally.
    ''' </summary>
    Private m_LockEvents As Boolean
    Private WithEvents oList As GListBox
    Private BracketColor_Def As Color = Color.LightSalmon
    ''' <summary>
    ''' Characters whose deletion by Backspace closes the list in ucRTB_KeyDown; HaveToAttachList
    ''' recognises the same three characters as triggers.
    ''' </summary>
    Private oEnableIntelliSense() As Char = {"."c, "="c, "("c}
    ''' <summary>
    ''' Typing one of these while the list is open commits the selected item.
    ''' </summary>
    Private oExitWithInsertChar() As Char = {ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}
    ''' <summary>
    ''' Function name that was the context of a "(" trigger; InsertIntelliSenseText deletes it
    ''' together with the "(" before inserting the chosen item.
    ''' </summary>
    Private sIntelliTypedContext As String
    ''' <summary>
    ''' Text typed after the trigger character, rebuilt on every KeyPress; it filters the list and
    ''' is deleted before the chosen item is inserted.
    ''' </summary>
    Private sIntelliTypedText As String
    ''' <summary>
    ''' Taken from the single-character token in DoIntellisense; it selects the key-handling branch
    ''' in KeyPress and the deletion rule in InsertIntelliSenseText.
    ''' </summary>
    Private cEnableChar As Char ' the char that enables intellisense
    ''' <summary>
    ''' Absolute index of the trigger character, so the typed text always begins at this index plus
    ''' one.
    ''' </summary>
    Private iIntellisenseEnabledPos As Integer
    ''' <summary>
    ''' AcceptsTab as it was before the list opened; HideList puts it back.
    ''' </summary>
    Private OldAcceptTab As Boolean
    ''' <summary>
    ''' Parent window handle returned by SetParent when the list is moved to the desktop; a non-zero
    ''' value means the list must be given that parent back before it is repositioned.
    ''' </summary>
    Private OldP As Integer

#End Region

#Region "Properties"
    ''' <summary>
    ''' Delegates to the editor context; reads False and ignores assignments before Init.
    ''' </summary>
    Public Property ExpEditingEnabled() As Boolean
        Get
            If m_EditorContext Is Nothing Then
                Return False
            Else
                Return m_EditorContext.ExpEditingEnabled
            End If
        End Get
        Set(ByVal value As Boolean)
            If m_EditorContext Is Nothing Then Return
            m_EditorContext.ExpEditingEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Reads ALL_TYPES_DISABLED before Init, and that is also the mode in which RefreshTextFormat
    ''' paints everything black and stops.
    ''' </summary>
    Public Property ExpMode() As Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE
        Get
            If m_EditorContext Is Nothing Then
                Return Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE.ALL_TYPES_DISABLED
            Else
                Return m_EditorContext.ExpMode
            End If
        End Get
        Set(ByVal value As Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE)
            If m_EditorContext Is Nothing Then Return
            m_EditorContext.ExpMode = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Builds the popup list and the formatting timer only; the context menu, initial text and DPI
    ''' adjustment wait for Init.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        MyBase.SuspendLayout()

        ' Lets Tab reach KeyDown and KeyPress, where it becomes four spaces or commits the list,
        ' instead of moving focus.
        MyBase.AcceptsTab = True
        ' Keeps the selection drawn while focus is briefly elsewhere, such as on the popup list.
        MyBase.HideSelection = False
        Me.ShortcutsEnabled = True

        Me.oList = New GListBox()
        Me.oList.ImageList = Configurator.RDAppContext.RDImageListManager.GetImageList
        Me.oList.Visible = False
        Me.oList.Font = MyBase.Font
        ' Fixed row height of 16; Init replaces it with the font's pixel height on screens above
        ' 100 DPI.
        Me.oList.ItemHeight = 16

        Me.TimerTextFormat = New Timer
        ' Long texts are formatted through this timer, so their recoloring runs one second after
        ' DoRefreshTextFormat starts it.
        Me.TimerTextFormat.Interval = 1000

        MyBase.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The displayed shortcut strings are labels only, because the keys are handled in
    ''' ucRTB_KeyDown. When hideExtraCtxMenu is True, only the edit and undo items are shown, but
    ''' Search, Definition, Evaluate and Encrypt are still created because ctxMenu_Opening and the
    ''' click handlers refer to them.
    ''' </summary>
    Private Sub AddContextualMenu(ByVal hideExtraCtxMenu As Boolean)
        Try
            MyBase.SuspendLayout()

            Me.ctxMenu = New System.Windows.Forms.ContextMenuStrip
            MyBase.ContextMenuStrip = ctxMenu

            Me.mnuCtxCopy = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxCut = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxPaste = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxClear = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxUndo = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxRedo = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxSearch = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxDefinition = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxEncrypt = New System.Windows.Forms.ToolStripMenuItem
            Me.mnuCtxEval = New System.Windows.Forms.ToolStripMenuItem

            Me.mnuCtxCopy.Text = "Copy"
            Me.mnuCtxCopy.ShortcutKeyDisplayString = "Ctrl+C"
            Me.mnuCtxCut.Text = "Cut"
            Me.mnuCtxCut.ShortcutKeyDisplayString = "Ctrl+X"
            Me.mnuCtxPaste.Text = "Paste"
            Me.mnuCtxPaste.ShortcutKeyDisplayString = "Ctrl+V"
            Me.mnuCtxClear.Text = "Clear"
            Me.mnuCtxClear.ShortcutKeyDisplayString = "Ctrl+B"
            Me.mnuCtxUndo.Text = "Undo"
            Me.mnuCtxUndo.ShortcutKeyDisplayString = "Ctrl+Z"
            Me.mnuCtxRedo.Text = "Redo"
            Me.mnuCtxRedo.ShortcutKeyDisplayString = "Ctrl+Y"
            Me.mnuCtxSearch.Text = "Search"
            Me.mnuCtxSearch.ShortcutKeyDisplayString = "Ctrl+F"
            Me.mnuCtxDefinition.Text = "Definition"
            Me.mnuCtxDefinition.ShortcutKeyDisplayString = "Ctrl+D"
            Me.mnuCtxEncrypt.Text = "Encrypt"
            Me.mnuCtxEncrypt.ShortcutKeyDisplayString = "Alt+E"
            Me.mnuCtxEval.Text = "Evaluate"
            Me.mnuCtxEval.ShortcutKeyDisplayString = "Ctrl+E"

            Me.ctxMenu.Items.Add(mnuCtxCopy)
            Me.ctxMenu.Items.Add(mnuCtxCut)
            Me.ctxMenu.Items.Add(mnuCtxPaste)
            Me.ctxMenu.Items.Add(mnuCtxClear)
            Me.ctxMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            Me.ctxMenu.Items.Add(mnuCtxUndo)
            Me.ctxMenu.Items.Add(mnuCtxRedo)
            If (hideExtraCtxMenu = False) Then
                Me.ctxMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
                Me.ctxMenu.Items.Add(mnuCtxSearch)
                Me.ctxMenu.Items.Add(mnuCtxDefinition)
                Me.ctxMenu.Items.Add(mnuCtxEval)
                Me.ctxMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
                Me.ctxMenu.Items.Add(mnuCtxEncrypt)
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Balances the SuspendLayout above whether or not building the menu throws.
            MyBase.ResumeLayout(False)
        End Try
    End Sub

    ''' <summary>
    ''' Each menu click handler forwards to the same public method that the matching keyboard
    ''' shortcut in ucRTB_KeyDown calls.
    ''' </summary>
    Private Sub mnuCtxCopy_Copy(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxCopy.Click
        Me.CopySelectedText()
    End Sub

    Private Sub mnuCtxCut_Cut(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxCut.Click
        Me.CutSelectedText()
    End Sub

    Private Sub mnuCtxPaste_Paste(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxPaste.Click
        Me.PasteSelectedText()
    End Sub

    Private Sub mnuCtxClear_Clear(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxClear.Click
        Me.ClearSelectedText()
    End Sub

    Private Sub mnuCtxUndo_Undo(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxUndo.Click
        Me.UndoText()
    End Sub

    Private Sub mnuCtxRedo_Redo(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxRedo.Click
        Me.RedoText()
    End Sub

    Private Sub mnuCtxSearch_Search(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxSearch.Click
        Me.SearchSelectedText()
    End Sub

    Private Sub mnuCtxDefinition_Definition(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxDefinition.Click
        Me.DefinitionSelectedText()
    End Sub

    Private Sub mnuCtxEncrypt_Encrypt(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxEncrypt.Click
        Me.EncryptSelectedText()
    End Sub

    Private Sub mnuCtxEval_Eval(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtxEval.Click
        Me.EvalSelectedText()
    End Sub

#End Region

#Region "Public Members"

    ''' <summary>
    ''' Returns False and leaves the control inert when no context is given. Because m_Init is set
    ''' only at the end, the TextChanged raised by SetInitText records nothing, so the single undo
    ''' point pushed by SetInitText is the base of the stack.
    ''' </summary>
    Public Function Init(ByVal oEditorContext As EditorContext, ByVal oELErrorManager As ELErrorManager, ByVal hideExtraCtxMenu As Boolean, ByVal initText As String) As Boolean
        If oEditorContext Is Nothing Then Return False

        m_EditorContext = oEditorContext
        Me.m_ELErrorManager = oELErrorManager

        AddContextualMenu(hideExtraCtxMenu)
        SetInitText(initText)

        'DPI
        If VisualBasic.Utility.WindowsUtil.GetDPI(Me) > 100 Then
            Me.oList.Font = MyBase.Font
            ' Sizes rows to the editor font's pixel height so that items are not clipped at high
            ' DPI.
            Me.oList.ItemHeight = VisualBasic.Utility.WindowsUtil.GetFontHeightInPixel(Me, MyBase.Font)
        End If

        m_Init = True
        Return True
    End Function

    ''' <summary>
    ''' True for any caret position after the first character, including the very end of the text;
    ''' the selection length is not considered.
    ''' </summary>
    Public Function IsCursorBetweenText() As Boolean
        If MyBase.SelectionStart > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    ''' <summary>
    ''' Replaces the selection, or inserts at the caret, by rebuilding the whole Text through
    ''' StringReplace or StringInsertAt. Because m_LockEvents is not set here, the assignment passes
    ''' through OnTextChanged, so an undo point is recorded and reformatting is scheduled. The iKind
    ''' values only mark which step was reached.
    ''' </summary>
    Public Sub InsertText(ByVal sText As String)
        Dim iPos, iLen As Integer, sRtb As String
        Dim parFound As Boolean
        Dim iKind As Integer
        Try
            iKind = 10

            iPos = MyBase.SelectionStart
            iLen = MyBase.SelectionLength

            iKind = 30
            sRtb = MyBase.Text

            If sText.Length >= 2 Then
                iKind = 40
                ' An inserted text ending in "()" puts the caret between the parentheses; for
                ' example, inserting "Sum()" at index 3 leaves the caret at 3 + 5 - 1 = 7.
                If sText.Substring(sText.Length - 2) = "()" Then
                    parFound = True
                End If
            End If

            If iLen > 0 Then
                iKind = 50
                MyBase.Text = StringReplace(sRtb, sText, iPos, iLen)
            Else
                iKind = 60
                MyBase.Text = StringInsertAt(sRtb, sText, iPos)
            End If

            iKind = 100
            'restore cursor position and text selection
            MyBase.SelectionStart = iPos + sText.Length
            If parFound Then MyBase.SelectionStart -= 1

            ' Processes pending window messages, among them a RefreshTextFormat posted by
            ' BeginInvoke, before control returns to the caller.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes every occurrence of sText anywhere in the text with String.Replace, not only within
    ''' the selection. The caret is then put back at its old index, which points at different
    ''' characters if occurrences before it were removed.
    ''' </summary>
    Public Sub RemoveText(ByVal sText As String)
        Dim iPos, iLen As Integer, sRtb As String
        Dim parFound As Boolean
        Dim iKind As Integer
        Try
            iKind = 10
            iPos = MyBase.SelectionStart
            iKind = 20
            iLen = MyBase.SelectionLength

            iKind = 30
            sRtb = MyBase.Text

            iKind = 40
            MyBase.Text = sRtb.Replace(sText, "")

            iKind = 100
            'restore cursor position and text selection
            MyBase.SelectionStart = iPos
            If parFound Then MyBase.SelectionStart -= 1

            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Events are locked so that restoring a snapshot does not push a new undo point. For the same
    ''' reason the format must be requested explicitly here, and because it is posted by BeginInvoke
    ''' or the timer, it runs after the lock is released.
    ''' </summary>
    Public Sub UndoText()
        Try
            Me.m_LockEvents = True

            ' Receives Nothing when there is nothing to undo; the text then stays unchanged, but a
            ' format is still requested.
            Dim up As UndoTextPoint = Me.undoList.Undo()
            If up IsNot Nothing Then
                Me.SuspendLayout()
                MyBase.Text = up.text
                MyBase.SelectionStart = up.pos

                ' A last remaining point with caret 0 and non-empty text matches the point
                ' SetInitText pushes, so the caret goes to the end of the text instead of its
                ' start.
                If (Me.undoList.Count = 1 AndAlso up.pos = 0 AndAlso MyBase.Text <> "") Then
                    MyBase.SelectionStart = MyBase.Text.Length
                End If

                Me.ResumeLayout()
            End If

            Me.DoRefreshTextFormat()

        Catch ex As Exception
        Finally
            Me.m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' The early Return on an empty redo side still passes through Finally, so the lock is always
    ''' released; any exception is swallowed.
    ''' </summary>
    Public Sub RedoText()
        Try
            Me.m_LockEvents = True

            If Not Me.undoList.CanRedo Then Return

            Dim up As UndoTextPoint = Me.undoList.Redo()
            MyBase.Text = up.text
            MyBase.SelectionStart = up.pos

            Me.DoRefreshTextFormat()

        Catch ex As Exception
        Finally
            Me.m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' With nothing selected this clears the whole text, and ClearSelectedText shares this fallback
    ''' with copy and cut.
    ''' </summary>
    Public Sub ClearSelectedText()
        If MyBase.SelectedText <> "" Then
            MyBase.SelectedText = ""
        Else
            MyBase.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Hands the selection to the context's search callback; nothing happens with an empty
    ''' selection or when no callback is set.
    ''' </summary>
    Public Sub SearchSelectedText()
        If MyBase.SelectedText = "" Then Return
        If Me.m_EditorContext.SearchMenuClick Is Nothing Then Return

        Me.m_EditorContext.SearchMenuClick.Invoke(MyBase.SelectedText)
    End Sub

    ''' <summary>
    ''' Copies the whole text when nothing is selected.
    ''' </summary>
    Public Sub CopySelectedText()
        If MyBase.SelectedText <> "" Then
            Clipboard.SetDataObject(MyBase.SelectedText)
        Else
            Clipboard.SetDataObject(MyBase.Text)
        End If
    End Sub

    ''' <summary>
    ''' With nothing selected, the whole text is cut.
    ''' </summary>
    Public Sub CutSelectedText()
        If MyBase.SelectedText <> "" Then
            Clipboard.SetDataObject(MyBase.SelectedText)
            MyBase.SelectedText = ""
        Else
            Clipboard.SetDataObject(MyBase.Text)
            MyBase.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Prefers Unicode text and falls back to plain text; any other clipboard format is ignored.
    ''' Assigning SelectedText replaces the selection, so the paste produces an undo point and a
    ''' format like a typed edit.
    ''' </summary>
    Public Sub PasteSelectedText()
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.UnicodeText, True) Then
            MyBase.SelectedText = Clipboard.GetDataObject().GetData(DataFormats.UnicodeText, True).ToString()
        ElseIf Clipboard.GetDataObject().GetDataPresent(DataFormats.Text, True) Then
            MyBase.SelectedText = Clipboard.GetDataObject().GetData(DataFormats.Text, True).ToString()
        Else
        End If

    End Sub

    Public Sub DefinitionSelectedText()
        If MyBase.SelectedText = "" Then Return
        If Me.m_EditorContext.DefinitionMenuClick Is Nothing Then Return

        Me.m_EditorContext.DefinitionMenuClick.Invoke(MyBase.SelectedText)
    End Sub

    ''' <summary>
    ''' Replaces the selection with the CryptUtility.Encrypt result wrapped in "{{" and "}}"; it
    ''' does nothing without a selection.
    ''' </summary>
    Public Sub EncryptSelectedText()
        If MyBase.SelectedText = "" Then Return
        MyBase.SelectedText = "{{" & CryptUtility.Encrypt(MyBase.SelectedText) & "}}"
    End Sub

    ''' <summary>
    ''' mnuCtxEval.Enabled is the state computed when the context menu last opened, so Ctrl+E is
    ''' refused while that check last failed.
    ''' </summary>
    Public Sub EvalSelectedText()
        If MyBase.SelectedText = "" Then Return
        If mnuCtxEval.Enabled = False Then Return
        If Me.m_EditorContext.EvalMenuClick Is Nothing Then Return

        Me.m_EditorContext.EvalMenuClick.Invoke(MyBase.SelectedText, False)
    End Sub

#End Region

#Region "Private Methods"

#Region "Undo/Redo"

    ''' <summary>
    ''' Events are locked so that the assignment does not reach the undo or format handlers. The one
    ''' undo point is pushed by hand with caret 0 and an empty scroll point, and only for non-empty
    ''' text.
    ''' </summary>
    Private Sub SetInitText(ByVal text As String)
        Dim kind As Integer
        Try
            Me.m_LockEvents = True

            kind = 10
            MyBase.Text = text
            kind = 20
            MyBase.SelectionLength = text.Length

            kind = 30
            If text <> "" Then
                kind = 40
                Me.undoList.Push(New UndoTextPoint(text, 0, New Point()))
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            Me.m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Formats by selecting the range and setting the selection attributes, so callers must save
    ''' and restore SelectionStart and SelectionLength themselves. A length of zero or less does
    ''' nothing. Events are locked so that the Select call does not trigger bracket matching.
    ''' </summary>
    Private Sub FormatText(ByRef oRtb As AdvRichTextBox, ByVal iPos As Integer, ByVal iLen As Integer, ByVal col As Color, ByVal font As Font, ByVal bError As Boolean)
        Dim iKind As Integer
        Try
            If iLen <= 0 Then Return

            Me.m_LockEvents = True

            iKind = 10
            oRtb.Select(iPos, iLen)
            iKind = 20
            oRtb.SelectionColor = col
            iKind = 30
            oRtb.SelectionFont = font

            ' Error ranges additionally get a red wavy underline on top of the color and font.
            If bError Then
                iKind = 50
                oRtb.SelectionUnderlineStyle = UnderlineStyle.Wavy
                iKind = 60
                oRtb.SelectionUnderlineColor = UnderlineColor.Red
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            Me.m_LockEvents = False
        End Try
    End Sub

#End Region

#Region "Formatting"
    Private Function GetAbsolutePositionFromLineCol(ByVal iLine As Integer, ByVal iCol As Integer) As Integer
        Dim iKind As Integer
        Dim i As Integer, pos As Integer
        Try
            iKind = 10
            Dim s() As String = Me.Lines()

            iKind = 20
            If s.GetUpperBound(0) < 0 Then Return -1

            iKind = 30
            If iLine - 1 > s.GetUpperBound(0) Then Return -1

            pos = 0
            If iLine > 1 Then
                For i = 0 To iLine - 2
                    pos += Me.Lines(i).Length + 1
                Next
            End If

            iKind = 100
            pos += iCol - 1

            Return pos
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Takes a 0-based line index, unlike the 1-based line of GetAbsolutePositionFromLineCol, and
    ''' returns 0 when there are no lines or the index is past the last line.
    ''' </summary>
    Private Function GetCharsInLine(ByVal iLine As Integer) As Integer
        Dim iKind As Integer
        Try
            iKind = 20
            Dim s() As String = Me.Lines

            iKind = 30
            If s.GetUpperBound(0) < 0 Then Return 0

            iKind = 40
            If iLine > s.GetUpperBound(0) Then Return 0

            iKind = 50
            Return s(iLine).Length

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Recolors the whole text one token at a time, and along the way captures the token that
    ''' starts just before the caret and the run of context tokens before it for intellisense. The
    ''' selection, scroll position and redraw state are always restored in Finally.
    ''' </summary>
    Private Sub RefreshTextFormat()
        Dim iPos As Integer, iLen As Integer, absPos As Integer
        Dim col As Color
        Dim tokenSimple As Token = Nothing, tokenAtCurrentPosition As Token = Nothing
        Dim tokenStream As ELLogic.ELTokenStream
        Dim sIntellisenseContext As String = ""
        Dim elxpr As EL = Nothing
        Dim endPos As Integer
        Dim iLenEnd As Integer
        Dim sp As Point
        Dim kind As Integer

        kind = 10

        ' These guards return before the Try block, so nothing is restored and m_FormattedOnce
        ' stays False.
        If m_Init = False Then Return
        If MyBase.Disposing Then Return

        kind = 15
        If m_EditorContext Is Nothing Then Return

        kind = 20
        If m_EditorContext.ExpEditingEnabled = False Then Return

        ' Saved because selecting each token to color it would otherwise scroll the view.
        sp = MyBase.ScrollPosition

        Try
            kind = 30
            ' Cleared before lexing so that any error reported during this pass belongs to the
            ' current text.
            m_ELErrorManager.ClearError()

            Dim sOld As String = MyBase.Text()
            If sOld Is Nothing Then sOld = ""

            kind = 40
            iPos = MyBase.SelectionStart
            iLen = MyBase.SelectionLength

            kind = 50
            ' Whitespace-only text returns inside the Try block, so Finally still marks the
            ' control as formatted once and restores the selection.
            If sOld.Trim = "" Then Return

            ' Marks the pass as running so that the TextChanged raised while recoloring records no
            ' undo point and starts no second format.
            Formatting = True

            SetRedrawOff()

            kind = 70
            ' With every expression type disabled, the whole text is painted black and no lexing
            ' is done.
            If m_EditorContext.ExpMode = Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE.ALL_TYPES_DISABLED Then
                FormatText(Me, 0, sOld.Length, Color.Black, MyBase.Font, False)
                Return
            End If

            kind = 80
            ' With only conditions enabled, everything is reset to black first; lexing and token
            ' coloring then continue as in the other modes.
            If m_EditorContext.ExpMode = Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE.ONLY_CONDITIONS_ENABLED Then
                FormatText(Me, 0, sOld.Length, Color.Black, MyBase.Font, False)
            End If

            kind = 90
            elxpr = New EL()

            kind = 95
            ' Two spaces replace the "E$" prefix, so the prefix is not lexed while all token lines
            ' and columns still line up with the control's real text.
            If sOld.StartsWith("E$") Then
                sOld = "  " + sOld.Substring(2)
            End If

            kind = 100
            tokenStream = elxpr.TokenStream(sOld, m_ELErrorManager)

            kind = 110
            tokenSimple = tokenStream.NextToken()

            kind = 120
            ' Walks the tokens up to EOF; a token whose line or column cannot be mapped stops the
            ' walk, and everything after the last mapped token is painted black below.
            While Not tokenSimple Is Nothing AndAlso tokenSimple.Type <> Token.EOF_TYPE
                kind = 130
                absPos = GetAbsolutePositionFromLineCol(tokenSimple.getLine, tokenSimple.getColumn)
                If absPos < 0 Then Exit While

                kind = 140
                ' The token that starts at the character just before the caret; for example, after
                ' typing "." at index 4 the caret is at 5, and the "." token is picked.
                If absPos = iPos - 1 Then
                    tokenAtCurrentPosition = tokenSimple
                End If

                kind = 150
                ' Only tokens starting before that position build the context; consecutive context
                ' tokens are concatenated, and any other token resets the run, so only the chain
                ' directly before the trigger remains.
                If absPos < iPos - 1 Then
                    If m_EditorContext.IsIntellisenseContextToken(tokenSimple) Then
                        sIntellisenseContext &= tokenSimple.getText
                    Else
                        sIntellisenseContext = ""
                    End If
                End If

                kind = 160
                col = m_EditorContext.GetColorForToken(tokenSimple)

                kind = 170
                FormatText(Me, absPos, tokenSimple.getText.Length, col, MyBase.Font, False)

                ' Records the end of the latest token, so that after the loop endPos marks where
                ' uncolored trailing text begins, or 0 when no token was read.
                endPos = absPos + tokenSimple.getText.Length

                kind = 180
                tokenSimple = tokenStream.NextToken()
            End While

            ' The trailing text after the last token is painted black; FormatText ignores the call
            ' when the computed length is zero or less.
            iLenEnd = CZ(Me.Text.Length - endPos)
            kind = 190
            FormatText(Me, endPos, iLenEnd, Color.Black, MyBase.Font, False)

            kind = 200
            ' Raised only after all tokens are colored, so that an error highlight drawn in
            ' response is not painted over by token colors.
            Me.m_ELErrorManager.OnNotify(New ELErrorManager.NotifyEventArgs(ELErrorManager.Action.Format))

            '-----highlights we want----------------------
            kind = 210
            ' Runs after coloring, using the token and context gathered in the loop; it opens the
            ' list only when the context yields items.
            DoIntellisense(tokenAtCurrentPosition, sIntellisenseContext)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            Me.Formatting = False
            Me.m_FormattedOnce = True

            ' The selection is restored with events locked so that moving it back does not start
            ' bracket highlighting or the text handlers.
            m_LockEvents = True

            If iPos <> -1 Then
                MyBase.SelectionStart = iPos
            End If

            If iLen <> -1 Then
                MyBase.SelectionLength = iLen
            End If

            ' Puts the view back where it was before the selection jumped from token to token.
            MyBase.ScrollPosition = sp

            SetRedrawOnAndRefresh()

            m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Text under 256 characters is formatted through BeginInvoke, so the pass runs after the
    ''' current event handler returns. Longer text waits for the one-second timer. Nothing happens
    ''' while a pass is already running or while the list is open, so that recoloring cannot move
    ''' the caret under the popup.
    ''' </summary>
    Public Sub DoRefreshTextFormat()
        Dim kind As Integer
        Try
            If Me.Formatting = True Then Return

            kind = 10
            If IsIntellisenseListActive() Then Return

            If MyBase.Text.Length = 0 Then Return

            kind = 20
            If MyBase.Text.Length < 256 Then
                kind = 25
                MyBase.BeginInvoke(New MethodInvoker(AddressOf RefreshTextFormat))
                kind = 30
            Else
                kind = 40
                Me.TimerTextFormat.Start()
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each start of the timer produces at most one format pass.
    ''' </summary>
    Private Sub TimerTextFormat_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerTextFormat.Tick
        Me.TimerTextFormat.Stop()

        If Me.Formatting = True Then Return

        RefreshTextFormat()
    End Sub

#End Region

#Region "Intellisense"

    ''' <summary>
    ''' Selects the first item whose text starts with the trimmed typed text, ignoring case, and
    ''' clears the selection when none matches. An empty typed text matches the first item, since
    ''' every string starts with "". For example, typing "cu" selects the first item starting with
    ''' "Cu".
    ''' </summary>
    Private Sub MatchTextInList(ByVal oList As ListBox, ByVal sText As String)
        Dim i As Integer
        Dim found As Boolean
        Dim lbi As GListBoxItem
        If oList Is Nothing Then Return

        sText = sText.Trim.ToLowerInvariant

        For i = 0 To oList.Items.Count - 1
            lbi = oList.Items.Item(i)
            If lbi.Text.ToLowerInvariant.StartsWith(sText) Then
                oList.SelectedIndex = i
                found = True
                Exit For
            End If
        Next

        If found = False Then
            oList.SelectedItem = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the list for the trigger token and returns True only when it ends up with items. A "."
    ''' lists the fields of the type that SemanticCheck returns for the context, "=" lists that
    ''' type's values, and "(" lists the infos for the function named by the context. Any other
    ''' token text leaves okList as Nothing and yields False.
    ''' </summary>
    Private Function HaveToAttachList(ByRef oList As GListBox, ByVal tokenAtCurrentPosition As Token, ByVal sIntellisenseContext As String) As Boolean
        Dim iKind As Integer
        Dim okList As System.Collections.Specialized.ListDictionary = Nothing
        Dim vi As ValueInfo
        Dim elxpr As ELLogic.EL
        Dim fmt As Configurator.RDFoundationModel.FMType
        Dim maxWidth As Single, textSize As SizeF
        Dim iWidth As Integer
        Dim g As Graphics = Nothing

        Try
            iKind = 10
            If tokenAtCurrentPosition Is Nothing Then Return False

            iKind = 20
            If sIntellisenseContext = "" Then Return False

            iKind = 30
            If m_EditorContext.IsIntellisenseToken(tokenAtCurrentPosition) = False Then Return False

            iKind = 40
            Me.oList.Items.Clear()
            maxWidth = 0

            iKind = 50
            elxpr = New ELLogic.EL()
            Select Case tokenAtCurrentPosition.getText
                Case "."
                    'provide all members for field expression passed as context
                    iKind = 100
                    fmt = elxpr.SemanticCheck(sIntellisenseContext, m_EditorContext.Env)
                    If fmt Is Nothing Then Return False
                    iKind = 110
                    okList = Util.GetFieldInfos(m_EditorContext.Env, fmt)

                Case "="
                    'provide all members for values of field expression passed as context
                    iKind = 200
                    fmt = elxpr.SemanticCheck(sIntellisenseContext, m_EditorContext.Env)
                    If fmt Is Nothing Then Return False
                    iKind = 210
                    okList = Util.GetValuesInfos(fmt)

                Case "("
                    'provide all members for function which name is passed as context
                    okList = Util.GetFunctionInfos(sIntellisenseContext, m_EditorContext.Env)
                    If okList.Count > 0 Then
                        ' Remembered only when the function has entries, so that committing an
                        ' item later removes exactly "name(".
                        sIntelliTypedContext = sIntellisenseContext
                    End If
            End Select

            iKind = 500
            g = Me.CreateGraphics()
            If okList IsNot Nothing Then
                iKind = 510
                For Each vi In okList.Values
                    iKind = 520
                    Me.oList.Items.Add(New GListBoxItem(vi.Text, vi.Icon))
                    textSize = g.MeasureString(vi.Text, oList.Font)
                    If textSize.Width > maxWidth Then maxWidth = textSize.Width
                Next
            End If

            iKind = 530
            ' The width is the widest measured text plus the image width plus 25 pixels of
            ' padding; for example, 120.4 + 16 rounds to 136, giving 161. The result is capped at
            ' 500 below. The height is set later in DoIntellisense.
            iWidth = CInt(maxWidth + oList.ImageList.ImageSize.Width) + 25

            iKind = 540
            iWidth = Min(iWidth, 500)

            iKind = 550
            oList.Size = New Size(iWidth, oList.Height)

            iKind = 600
            Return Me.oList.Items.Count > 0

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            ' The Graphics object from CreateGraphics is released on every path, including an
            ' early Return inside the Select.
            If g IsNot Nothing Then g.Dispose()
            g = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Visibility alone defines an active list.
    ''' </summary>
    Public Function IsIntellisenseListActive() As Boolean

        If Me.oList Is Nothing Then Return False

        If Me.oList.Visible = True Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Opens the list under the trigger character when HaveToAttachList produced items. The trigger
    ''' token must be exactly one character, because that character becomes cEnableChar. A list
    ''' still open from an earlier trigger has its selection committed and is closed before the new
    ''' one is placed.
    ''' </summary>
    Private Sub DoIntellisense(ByVal tokenAtCurrentPosition As Token, ByVal sIntellisenseContext As String)
        Dim pt As Point
        Dim sTokenText As String
        Dim Height As Integer
        Dim kind As Integer

        Try
            kind = 20
            If HaveToAttachList(Me.oList, tokenAtCurrentPosition, sIntellisenseContext) Then
                kind = 30
                ' The trigger's absolute index; KeyPress measures the typed text from here.
                Me.iIntellisenseEnabledPos = GetAbsolutePositionFromLineCol(tokenAtCurrentPosition.getLine, tokenAtCurrentPosition.getColumn)

                sTokenText = tokenAtCurrentPosition.getText
                kind = 35
                If sTokenText.Length > 1 Or sTokenText.Length = 0 Then
                    Throw New Exception("DoIntellisense")
                End If

                kind = 40
                Me.cEnableChar = sTokenText(0)

                Height = MyBase.Font.Height + 2

                If Me.oList.Visible = True Then ' Visible
                    Me.InsertIntelliSenseText(CType(Me.oList.SelectedItem, GListBoxItem))
                    Me.HideList()
                End If

                If Me.oList.Visible = False Then
                    ' AcceptsTab is forced on while the list is shown so that Tab reaches KeyPress
                    ' and commits the selection; HideList restores the saved value.
                    Me.OldAcceptTab = MyBase.AcceptsTab
                    MyBase.AcceptsTab = True

                    kind = 80
                    pt = MyBase.GetPositionFromCharIndex(Me.iIntellisenseEnabledPos)

                    ' Places the list 2 pixels right of the trigger and one line (font height + 2)
                    ' below it; the list is 8 such lines tall.
                    pt.X += 2
                    pt.Y += Height

                    If Me.oList.Items.Count > 0 Then ' sistema la selezione sulla prima istanza presente in lista
                        Me.oList.SelectedIndex = 0
                    End If

                    ' Integer handles are compared with Nothing, which means 0 here; a list moved
                    ' to the desktop earlier gets its previous parent back before it is
                    ' repositioned.
                    If OldP <> Nothing Then
                        VisualBasic.Utility.API_Win.SetParent(Me.oList.Handle, OldP)
                        OldP = Nothing
                    End If

                    kind = 100
                    Me.oList.Location = pt
                    Me.oList.Size = New Size(oList.Width, Height * 8)

                    ' The list stays hidden while it is reparented and moved, and is shown only
                    ' once it is in place.
                    Me.oList.Visible = False

                    ' Uses the list's window rectangle top-left, passed through ClientToScreen for
                    ' the editor's handle, as the target. The list is then reparented to the
                    ' desktop, with the previous parent kept in OldP, and moved there 40 pixels
                    ' higher.
                    If OldP = Nothing Then
                        Dim plist As API_Win.RECTAPI
                        Dim ptlist As API_Win.POINTAPI

                        Try
                            VisualBasic.Utility.API_Win.GetWindowRect(Me.oList.Handle, plist)

                            ptlist.x = plist.left
                            ptlist.y = plist.top

                            VisualBasic.Utility.API_Win.ClientToScreen(Me.Handle, ptlist)
                            OldP = VisualBasic.Utility.API_Win.SetParent(Me.oList.Handle, VisualBasic.Utility.API_Win.GetDesktopWindow())

                            'sposta la finestra senza modificare le sue dimensioni
                            VisualBasic.Utility.API_Win.MoveWindow(Me.oList.Handle, ptlist.x, ptlist.y - 40, Me.oList.Width, Me.oList.Height, 0)
                        Catch exApi As Exception When TypeOf exApi Is DllNotFoundException OrElse TypeOf exApi Is EntryPointNotFoundException
                            ' Without user32 (Mono) the list is shown on the editor's form, at the
                            ' same place below the trigger character.
                            Dim host As Control = Me.FindForm()
                            If host Is Nothing Then host = Me.Parent
                            If host IsNot Nothing Then
                                If Me.oList.Parent IsNot host Then host.Controls.Add(Me.oList)
                                Me.oList.Location = host.PointToClient(Me.PointToScreen(pt))
                                Me.oList.BringToFront()
                            End If
                        End Try
                    End If

                    Me.oList.Visible = True

                    ' Focus goes back to the editor so that typing continues in the text while the
                    ' list filters.
                    MyBase.Focus()
                End If

                Return
            End If

        Catch ex As Exception
            ErrHandler(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Tab, CR and LF always commit. With a "." trigger a space also commits, after the typed text
    ''' is trimmed.
    ''' </summary>
    Private Function HaveToHideListAndInsertText(ByVal oChar As Char) As Boolean
        If Array.IndexOf(Me.oExitWithInsertChar, oChar) <> -1 Then
            Return True
        ElseIf Me.cEnableChar = "."c And oChar = " "c Then
            Select Case oChar
                Case ControlChars.Tab, ControlChars.Cr, " "
                    Me.sIntelliTypedText = Me.sIntelliTypedText.Trim
                    Return True
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns without touching AcceptsTab when the list is already hidden, so the saved value is
    ''' restored only once per opening.
    ''' </summary>
    Private Sub HideList()
        Dim kind As Integer
        Try
            If Me.oList.Visible = False Then Exit Sub

            If Me.oList.Visible Then  ' Visible
                kind = 20
                Me.oList.Hide()

                ' azzera le typed variables
                Me.sIntelliTypedText = ""
                Me.sIntelliTypedContext = ""
            End If

            MyBase.AcceptsTab = Me.OldAcceptTab

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the typed text just before the caret, then inserts the chosen text through
    ''' InsertText, so the item replaces what was typed. For example, with "Order.cu" and the caret
    ''' at 8, "cu" is removed, the caret goes to 6, and inserting "Customer" gives "Order.Customer".
    ''' Both Text assignments pass through OnTextChanged, so undo first returns to the text without
    ''' the typed part.
    ''' </summary>
    Private Overloads Sub InsertIntelliSenseText(ByVal sTextToInsert As String, Optional ByVal sTypedText As String = "")
        Dim iPos As Integer
        Dim iKind As Integer

        Try


            If sTextToInsert <> "" Then

                ' qualche volta può accadere che il selection start venga portato un carattere più in dietro
                If sTypedText <> "" Then
                    iKind = 50
                    iPos = MyBase.SelectionStart - sTypedText.Length

                    iKind = 60
                    MyBase.Text = MyBase.Text.Remove(MyBase.SelectionStart - sTypedText.Length, sTypedText.Length)

                    iKind = 70
                    MyBase.SelectionStart = iPos
                End If

                iKind = 100
                Me.InsertText(sTextToInsert)

            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' For a "(" trigger, the function name and its "(" are deleted so that the item replaces them;
    ''' "Sum(" with context "Sum" removes 4 characters. For other triggers only the typed text is
    ''' deleted. It does nothing when no item is selected.
    ''' </summary>
    Private Overloads Sub InsertIntelliSenseText(ByVal selItem As GListBoxItem)
        Dim sTextToInsert As String

        If selItem Is Nothing Then Exit Sub

        sTextToInsert = selItem.Text
        Select Case Me.cEnableChar
            Case "("
                Me.InsertIntelliSenseText(sTextToInsert, Me.sIntelliTypedContext & "(")
            Case Else
                Me.InsertIntelliSenseText(sTextToInsert, Me.sIntelliTypedText)
        End Select
    End Sub
#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' Editor shortcuts are handled first whether or not the list is open; Alt+E is tested before
    ''' Ctrl+E on the same key. Keys that steer the list are considered only while it is visible.
    ''' </summary>
    Private Sub ucRTB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim c As String
        Dim kind As Integer

        Try

            Select Case e.KeyCode
                Case Keys.Tab
                    ' Below 32 pixels of height, Tab is left to default handling; otherwise it
                    ' inserts four spaces, unless the list is open, in which case KeyPress uses it
                    ' to commit.
                    If MyBase.Height < 32 Then Return
                    e.Handled = True
                    If Not Me.IsIntellisenseListActive() Then
                        Me.InsertText("    ")
                    End If
                Case Keys.X
                    ' Ctrl+X is built from copy and clear, so without a selection the whole text
                    ' is copied and erased.
                    If e.Control Then
                        Me.CopySelectedText()
                        Me.ClearSelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.C
                    If e.Control Then
                        Me.CopySelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.V
                    If e.Control Then
                        Me.PasteSelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.Z
                    If e.Control Then
                        Me.UndoText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.Y
                    If e.Control Then
                        Me.RedoText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.F
                    If e.Control Then
                        Me.SearchSelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.D
                    If e.Control Then
                        Me.DefinitionSelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.E
                    If e.Alt Then
                        Me.EncryptSelectedText()
                        e.Handled = True
                        Return
                    ElseIf e.Control Then
                        Me.EvalSelectedText()
                        e.Handled = True
                        Return
                    End If
                Case Keys.W
            End Select

            If Me.oList.Visible = False Then Exit Sub

            Select Case e.KeyCode
                Case Keys.Up
                    e.Handled = True
                    ' Up and Down stop at the first and last items rather than wrapping.
                    If Me.oList.SelectedIndex > 0 Then
                        kind = 50
                        oList.SelectedIndex -= 1
                    End If
                Case Keys.Down
                    e.Handled = True
                    If Me.oList.SelectedIndex < Me.oList.Items.Count - 1 Then
                        kind = 70
                        oList.SelectedIndex += 1
                    End If
                Case Keys.Back
                    ' Backspace over a trigger character closes the list, because the context it
                    ' was opened for is being deleted.
                    If MyBase.SelectionStart > 0 Then
                        kind = 100
                        c = MyBase.Text.Substring(MyBase.SelectionStart - 1, 1)

                        If Array.IndexOf(Me.oEnableIntelliSense, c.Chars(0)) <> -1 Then
                            kind = 120
                            Me.HideList()
                        End If
                    End If
                Case Keys.Left
                    kind = 140
                    Me.HideList()
                Case Keys.Right
                    kind = 150
                    Me.HideList()
                Case Keys.Escape
                    kind = 200
                    Me.HideList()
                Case Keys.Enter
                    ' Enter is marked handled here; committing on the carriage return is done in
                    ' ucRTB_KeyPress.
                    e.Handled = True
            End Select

        Catch ex As Exception
            ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' KeyPress fires before the typed character enters the text, so the typed text is rebuilt from
    ''' the text between the trigger and the caret, and then the new key is applied to it by hand.
    ''' </summary>
    Private Sub ucRTB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim p As Integer
        Dim kind As Integer
        Try

            If Me.IsIntellisenseListActive Then
                ' For function lists, an exit character commits, and any other printable character
                ' closes the list without inserting anything.
                If Me.cEnableChar = "(" Then ' case function parameter intellisense
                    If Me.HaveToHideListAndInsertText(e.KeyChar) Then
                        Me.InsertIntelliSenseText(CType(Me.oList.SelectedItem, GListBoxItem))
                        Me.HideList()
                        e.Handled = True
                    Else
                        If Not Char.IsControl(e.KeyChar) Then Me.HideList()
                    End If
                Else
                    ' Gives the number of characters typed after the trigger; for example, with
                    ' the trigger at 5 and the caret at 8, p is 2 and the typed text is
                    ' Substring(6, 2).
                    p = MyBase.SelectionStart - Me.iIntellisenseEnabledPos - 1

                    If p >= 0 Then
                        kind = 60
                        Me.sIntelliTypedText = MyBase.Text.Substring(Me.iIntellisenseEnabledPos + 1, (MyBase.SelectionStart - Me.iIntellisenseEnabledPos - 1))
                    Else
                        Me.sIntelliTypedText = ""
                    End If

                    ' Backspace has not deleted its character yet, so the last typed character is
                    ' dropped here to match.
                    If e.KeyChar = Chr(Keys.Back) Then   ' Keys.Back
                        kind = 80
                        If Me.sIntelliTypedText.Length > 0 Then
                            kind = 90
                            Me.sIntelliTypedText = Me.sIntelliTypedText.Substring(0, Me.sIntelliTypedText.Length - 1)
                        End If
                    End If

                    If Not Char.IsControl(e.KeyChar) Then
                        kind = 100
                        Me.sIntelliTypedText &= e.KeyChar
                    End If

                    kind = 120
                    If Me.HaveToHideListAndInsertText(e.KeyChar) Then
                        kind = 130
                        Me.InsertIntelliSenseText(CType(Me.oList.SelectedItem, GListBoxItem))

                        Me.HideList()
                        e.Handled = True
                    End If

                    kind = 160
                    Me.MatchTextInList(Me.oList, Me.sIntelliTypedText)

                    ' With an "=" trigger, a space with nothing typed yet moves the list to follow
                    ' the caret, while a space after typed text closes the list.
                    If Me.cEnableChar = "="c And e.KeyChar = " "c Then

                        kind = 200
                        If Me.sIntelliTypedText.Trim = "" Then

                            kind = 210
                            Dim pt As Point = MyBase.GetPositionFromCharIndex(MyBase.SelectionStart)

                            pt.X += 2
                            pt.Y += (MyBase.Font.Height + 2)
                            kind = 230
                            Me.oList.Location = pt
                        Else
                            kind = 240
                            Me.HideList()
                        End If

                    End If
                End If

            End If

            ' Once KeyDown has inserted spaces for Tab, the tab character itself is suppressed and
            ' any selection is collapsed.
            If e.KeyChar = vbTab Then   ' Keys.Tab
                If MyBase.Height < 32 Then Return
                e.KeyChar = " "
                e.Handled = True
                MyBase.SelectionLength = 0
            End If

        Catch ex As Exception
            ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The list stays open when focus moved to the list itself.
    ''' </summary>
    Private Sub RTBExpression_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If Not Me.oList.Focused Then
            Me.HideList()
        End If
    End Sub

    ''' <summary>
    ''' Clicking or resizing moves the caret or layout away from where the list is anchored, so the
    ''' list is closed.
    ''' </summary>
    Private Sub ucRTB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Me.HideList()
    End Sub

    Private Sub ucRTB_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.HideList()
    End Sub

    ''' <summary>
    ''' The lock check comes before MyBase.OnTextChanged, so locked changes never raise TextChanged
    ''' at all, and ucRTB_TextChanged records no undo point for them.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Try
            If Me.m_LockEvents = True Then Return

            MyBase.OnTextChanged(e)

            If Me.BusyOrNotInitialized Then Return

            Me.DoRefreshTextFormat()

        Catch ex As Exception
            ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps keyboard focus in the editor so that typing keeps filtering while the list selection
    ''' changes.
    ''' </summary>
    Private Sub oList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oList.SelectedIndexChanged
        Me.Focus()
    End Sub

    Private Sub oList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oList.DoubleClick
        Me.InsertIntelliSenseText(CType(Me.oList.SelectedItem, GListBoxItem))
        Me.HideList()
    End Sub

    Private Sub oList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles oList.MouseMove
        'Select the item that the mouse is over
        'due to limitations where List.ItemFromPoint is not accurate with owner draw controls
        'I determined the item based on the Y value and the Item height

        Dim P2 As Point
        Dim ClientRect As API_Win.RECTAPI
        Dim ItemUnderMouseY As Integer
        Dim ItemUnderMouseIndex As Integer
        ' Static, so it holds the last processed mouse position across calls; it is zero on the
        ' first call, which is therefore always processed.
        Static P1 As Point

        Try
            P2 = Control.MousePosition

            If P1.X Then
                ' don't do this if the mouse is just sitting still.
                If Math.Abs(P1.Y - P2.Y) < 3 And Math.Abs(P1.X - P2.X) < 3 Then Exit Sub
            End If
            ' get absolute coordinates of ListBox using API calls
            VisualBasic.Utility.API_Win.GetWindowRect(Me.oList.Handle, ClientRect)

            ' determine which Item the mouse is over based on y-coordinate and Item height
            ItemUnderMouseY = P2.Y - ClientRect.top
            ' Assumes every row has the height of item 0. Both MousePosition and the window
            ' rectangle are in screen coordinates, so their difference is the offset into the
            ' list.
            ItemUnderMouseIndex = ItemUnderMouseY \ Me.oList.GetItemHeight(0)

            ItemUnderMouseIndex = ItemUnderMouseIndex + Me.oList.TopIndex
            ' fix boundaries
            If ItemUnderMouseIndex < 0 Then
                ItemUnderMouseIndex = 0
            End If
            ' With an empty list the index is clamped to -1, which clears the selection; any
            ' exception is swallowed.
            If ItemUnderMouseIndex >= Me.oList.Items.Count Then
                ItemUnderMouseIndex = Me.oList.Items.Count - 1
            End If

            Me.oList.SelectedIndex = ItemUnderMouseIndex

            P1 = P2
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records one snapshot per user edit; edits made under the lock or during formatting are
    ''' skipped.
    ''' </summary>
    Private Sub ucRTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        If Me.BusyOrNotInitialized Then Return
        If Me.m_LockEvents = True Then Return

        Me.undoList.Push(New UndoTextPoint(MyBase.Text, MyBase.SelectionStart, MyBase.ScrollPosition))
    End Sub

    ''' <summary>
    ''' True during initialization, locked updates or a format pass, which are exactly the states in
    ''' which text changes must not be recorded or reformatted.
    ''' </summary>
    Private Function BusyOrNotInitialized() As Boolean
        If Me.m_Init = False Then Return True
        If Me.m_LockEvents = True Then Return True
        If Me.Formatting = True Then Return True
        Return False
    End Function

#Region "Error Manager Events"
    ''' <summary>
    ''' Works only with a positive 1-based line and column, and underlines oError.ErrLength
    ''' characters from that point. Formatting is held so that the selection changes do not start a
    ''' new format.
    ''' </summary>
    Public Sub HighlightError(ByVal oError As ELError)
        Dim absPos As Integer, iKind As Integer
        Try
            If oError.Line > 0 And oError.Col > 0 Then
                iKind = 20
                absPos = Me.GetAbsolutePositionFromLineCol(oError.Line, oError.Col)
            Else
                Return
            End If

            iKind = 30
            If absPos < 0 Then Return

            iKind = 40
            Me.Formatting = True

            iKind = 50
            FormatText(Me, absPos, oError.ErrLength, Nothing, MyBase.Font, True)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            Me.Formatting = False
        End Try
    End Sub

    ''' <summary>
    ''' Removes the underline from the whole text and puts the selection back; it returns
    ''' immediately while another pass holds Formatting.
    ''' </summary>
    Public Sub ClearHighlightError()
        Dim selstart As Integer, sellength As Integer, iKind As Integer
        Try
            If Me.Formatting = True Then Return
            iKind = 20
            Me.Formatting = True

            iKind = 30
            selstart = MyBase.SelectionStart
            iKind = 40
            sellength = MyBase.SelectionLength

            SetRedrawOff()

            iKind = 70
            MyBase.SelectAll()
            iKind = 80
            MyBase.SelectionUnderlineStyle = AdvRichTextBox.UnderlineStyle.None
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            MyBase.SelectionStart = selstart
            MyBase.SelectionLength = sellength

            SetRedrawOnAndRefresh()

            Me.Formatting = False
        End Try
    End Sub

    ''' <summary>
    ''' Resets the background of the whole text to the window color, which clears any bracket or
    ''' quote highlight, with events locked so that SelectAll does not restart bracket matching.
    ''' </summary>
    Public Sub ClearBracketSelections()
        Dim selstart As Integer, sellength As Integer, iKind As Integer
        Try
            Me.m_LockEvents = True
            iKind = 20
            Me.Formatting = True

            iKind = 30
            selstart = MyBase.SelectionStart
            iKind = 40
            sellength = MyBase.SelectionLength

            SetRedrawOff()

            iKind = 70
            MyBase.SelectAll()
            iKind = 80
            MyBase.SelectionBackColor = Color.FromKnownColor(KnownColor.Window)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        Finally
            MyBase.SelectionStart = selstart
            MyBase.SelectionLength = sellength

            SetRedrawOnAndRefresh()

            Me.Formatting = False
            Me.m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Always clears the old underline, then draws the manager's current error if there is one; it
    ''' is ignored before Init or under the lock.
    ''' </summary>
    Private Sub m_EditorContext_NotifyEvent(ByVal sender As Object, ByVal e As ELErrorManager.NotifyEventArgs) Handles m_ELErrorManager.NotifyEvent
        If Me.m_Init = False Then Return
        If Me.m_LockEvents = True Then Return

        ClearHighlightError()

        If m_ELErrorManager.ELError IsNot Nothing Then
            HighlightError(m_ELErrorManager.ELError)
        End If

    End Sub
#End Region

#End Region

#Region "Some OCX stuff"
    ''' <summary>
    ''' WM_SETREDRAW with 0 stops painting so that the select-and-recolor steps do not flicker; each
    ''' caller pairs it with SetRedrawOnAndRefresh, which re-enables painting and repaints.
    ''' </summary>
    Friend Sub SetRedrawOff()
        API_Win.SendMessage(Me.Handle, API_Win.WM_SETREDRAW, 0, 0)
    End Sub

    Friend Sub SetRedrawOnAndRefresh()
        API_Win.SendMessage(Me.Handle, API_Win.WM_SETREDRAW, 1, 0)
        Me.Refresh()
    End Sub

    Friend Sub SetRedrawOn()
        API_Win.SendMessage(Me.Handle, API_Win.WM_SETREDRAW, 1, 0)
    End Sub
#End Region

#Region "Brackets/Quotes Matching"
    Private Sub ctxMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxMenu.Opening
        mnuCtxCopy.Enabled = MyBase.SelectedText.Length > 0
        ' A read-only editor never offers Paste or Clear, whatever the clipboard holds.
        If MyBase.ReadOnly Then
            mnuCtxPaste.Enabled = False
            mnuCtxClear.Enabled = False
        Else
            mnuCtxPaste.Enabled = Clipboard.GetDataObject().GetDataPresent(DataFormats.UnicodeText, True) Or Clipboard.GetDataObject().GetDataPresent(DataFormats.Text, True) 'Currently only these types of data are supported
            mnuCtxClear.Enabled = MyBase.Text.Length > 0
        End If
        mnuCtxSearch.Enabled = False
        mnuCtxDefinition.Enabled = False
        If Me.m_EditorContext Is Nothing Then Return
        If Me.m_EditorContext.SearchMenuClick IsNot Nothing Then
            If MyBase.SelectedText.Length > 0 Then mnuCtxSearch.Enabled = True
        End If
        If Me.m_EditorContext.DefinitionMenuClick IsNot Nothing Then
            ' Definition needs a selection with no space after its first character; for example,
            ' "Order.Id" qualifies and "a b" does not.
            If MyBase.SelectedText.Length > 0 AndAlso Not MyBase.SelectedText.IndexOf(" "c) > 0 Then mnuCtxDefinition.Enabled = True
        End If
        mnuCtxUndo.Enabled = Me.undoList.CanUndo
        mnuCtxRedo.Enabled = Me.undoList.CanRedo
        ' Evaluate is enabled only when the callback, invoked with the text "$ISRUNENVACTIVE",
        ' leaves IsRunEnvAct True; the local starts out False.
        mnuCtxEval.Enabled = False
        If MyBase.SelectedText.Length > 0 Then
            If Me.m_EditorContext.EvalMenuClick IsNot Nothing Then
                Dim IsRunEnvAct As Boolean = False 'See "DesignerRuleControl.SetEnableEval(...)"
                Me.m_EditorContext.EvalMenuClick.Invoke("$ISRUNENVACTIVE", IsRunEnvAct)
                If IsRunEnvAct Then
                    mnuCtxEval.Enabled = True
                End If
            End If
        End If
    End Sub



    ''' <summary>
    ''' True while a bracket or quote pair is highlighted; the next selection change with an empty
    ''' selection clears the highlight.
    ''' </summary>
    Private m_SelectionMode As Boolean
    ''' <summary>
    ''' Works only for the focused editor with no selection, and looks at the character just before
    ''' the caret. A "(" is matched forward, a quote is matched through FindMatchingQuoteIndex, and
    ''' a ")" is matched backward. Both characters get BracketColor_Def as background, and the caret
    ''' is put back.
    ''' </summary>
    Private Sub ucRTB_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SelectionChanged
        If Me.m_LockEvents = True Then Return
        If Me.m_Init = False Then Return
        If Me.m_SelectionMode = True And MyBase.SelectionLength = 0 Then
            Me.ClearBracketSelections()
            Me.m_SelectionMode = False
        End If
        If Not MyBase.Focused Then Return 'The code below will automatically disable ReadOnly=True

        Try
            If MyBase.SelectionLength > 0 Then Return
            Dim u As String = "" : Dim d As String = ""
            Dim mpos As Integer = -1
            Dim curpos As Integer = MyBase.SelectionStart
            'Search Up
            If curpos < MyBase.Text.Length AndAlso curpos > 0 Then
                ' "(" and quotes are matched only when the caret is not at the end of the text;
                ' ")" is checked below without that limit.
                u = MyBase.Text.Substring(curpos - 1, 1)
                If u = "(" Then
                    mpos = Me.FindMatchingBracketIndex(MyBase.Text, curpos - 1, False)
                    If Not mpos < 0 Then
                        Me.m_LockEvents = True 'This prevents from triggering the formatting code.
                        Me.SetRedrawOff()
                        MyBase.Select(curpos - 1, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.Select(mpos, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.SelectionStart = curpos
                        MyBase.SelectionLength = 0
                        Me.m_SelectionMode = True
                        Return
                    End If
                End If
                If u = """" Then
                    mpos = Me.FindMatchingQuoteIndex(MyBase.Text, curpos - 1)
                    If Not mpos < 0 Then
                        Me.m_LockEvents = True 'This prevents from triggering the formatting code.
                        Me.SetRedrawOff()
                        MyBase.Select(curpos - 1, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.Select(mpos, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.SelectionStart = curpos
                        MyBase.SelectionLength = 0
                        Me.m_SelectionMode = True
                        Return
                    End If
                End If
            End If
            'Search Down
            If curpos > 0 Then
                d = MyBase.Text.Substring(curpos - 1, 1)
                If d = ")" Then
                    mpos = Me.FindMatchingBracketIndex(MyBase.Text, curpos - 1, True)
                    If Not mpos < 0 Then
                        Me.m_LockEvents = True 'This prevents from triggering the formatting code.
                        Me.SetRedrawOff()
                        MyBase.Select(curpos - 1, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.Select(mpos, 1)
                        MyBase.SelectionBackColor = Me.BracketColor_Def
                        MyBase.SelectionStart = curpos
                        MyBase.SelectionLength = 0
                        Me.m_SelectionMode = True
                        Return
                    End If
                End If
            End If
        Catch
        Finally
            Me.m_LockEvents = False
            If Me.m_SelectionMode Then Me.SetRedrawOnAndRefresh()

        End Try
    End Sub

    ''' <summary>
    ''' Counts nesting depth starting at charpos, which must hold the bracket itself, and returns
    ''' the index where the depth returns to zero. For example, in "f(a(b))" starting at 1 the depth
    ''' goes 1, 2, 1, 0, ending at index 6. It returns -1 when the text is unbalanced; parentheses
    ''' inside quotes are counted too.
    ''' </summary>
    Private Function FindMatchingBracketIndex(ByVal text As String, ByVal charpos As Integer, ByVal backward As Boolean) As Integer
        Dim i As Integer
        Dim curchar As String
        Dim count As Integer
        If Not backward Then
            For i = charpos To text.Length - 1
                curchar = text.Chars(i)
                If curchar = "(" Then count += 1
                If curchar = ")" Then count -= 1
                If count = 0 Then Return i
            Next i
        Else
            For i = charpos To 0 Step -1
                curchar = text.Chars(i)
                If curchar = ")" Then count += 1
                If curchar = "(" Then count -= 1
                If count = 0 Then Return i
            Next i
        End If
        Return -1
    End Function
    Private Function FindMatchingQuoteIndex(ByVal text As String, ByVal charpos As Integer) As Integer
        Dim i As Integer = charpos
        ' A quote followed by a space, or preceded by another quote, is treated as not opening a
        ' pair.
        If text.Length > charpos AndAlso charpos > 0 Then
            If text.Chars(charpos + 1) = " " Then Return -1
            If text.Chars(charpos - 1) = """" Then Return -1 'This control situation would make it mess up
        End If
        Dim curchar As String
        Dim nextchar As String
        Dim k As Integer
        Do
            ' Finds the next quote; a doubled quote is skipped as one escaped character. For
            ' example, in "a""b" starting at 0, the pair at indexes 2 and 3 is skipped and index 5
            ' is returned.
            k = text.IndexOf(""""c, i + 1)
            If k < 0 Then Return -1
            curchar = text.Chars(k)
            nextchar = ""
            If k < text.Length - 1 Then nextchar = text.Chars(k + 1)
            If curchar = nextchar Then
                i = k + 1
                Continue Do
            End If
            Exit Do
        Loop
        Return k
    End Function


    Private Sub ucRTB_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.GotFocus
    End Sub




#End Region

    ''' <summary>
    ''' Requests formatting when the control is shown, until the first format pass has completed.
    ''' </summary>
    Private Sub ucRTB_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.m_FormattedOnce = False Then Me.DoRefreshTextFormat()
    End Sub
End Class
