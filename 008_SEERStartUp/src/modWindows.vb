''' <summary>
''' The window calls the start-up form and the add-in make by window handle: the edge-bar page the
''' host gives is a window of this process (a panel of the host window), so they act on the
''' WinForms controls behind the handles. A handle that names no control of this process gives 0.
''' </summary>
Module modWindows

    ''' <summary>
    ''' Gives the form (hChild) the edge-bar page window (hParent) as its new parent: with bTopLevel
    ''' False it becomes a child window filling the page, with True a top-level window the page owns.
    ''' </summary>
    Public Sub ChangeParentWindow(ByVal hChild As Long, ByVal hParent As Integer, ByVal bTopLevel As Boolean)
        Dim lChild As Control = Control.FromHandle(New IntPtr(hChild))
        Dim lParent As Control = Control.FromHandle(New IntPtr(hParent))
        If lChild Is Nothing Or lParent Is Nothing Then Exit Sub

        If TypeOf lChild Is Form And bTopLevel Then
            DirectCast(lChild, Form).Owner = lParent.FindForm()
            Exit Sub
        End If
        If TypeOf lChild Is Form Then DirectCast(lChild, Form).TopLevel = False
        lChild.Dock = DockStyle.Fill
        lChild.Parent = lParent
    End Sub

    ''' <summary>Redraws the window and its children now.</summary>
    Public Sub RedrawForm(ByVal hWnd As Integer)
        Dim lControl As Control = Control.FromHandle(New IntPtr(hWnd))
        If lControl IsNot Nothing Then lControl.Refresh()
    End Sub

    ''' <summary>The handle of the parent window, 0 for a top-level window.</summary>
    Public Function GetParent(ByVal hWnd As Integer) As Integer
        Dim lControl As Control = Control.FromHandle(New IntPtr(hWnd))
        If lControl Is Nothing OrElse lControl.Parent Is Nothing Then Return 0
        Return lControl.Parent.Handle.ToInt32()
    End Function

    ''' <summary>
    ''' The first child window of hParent after hChildAfter (0: from the first) whose class is
    ''' lpszClass and whose text is lpszWindow (Nothing: any). WinForms controls have no window
    ''' class here: "SysTabControl32" is a TabControl, other classes are matched by type name.
    ''' </summary>
    Public Function FindWindowEx(ByVal hParent As Integer, ByVal hChildAfter As Integer, ByVal lpszClass As String, ByVal lpszWindow As String) As Integer
        Dim lParent As Control = Control.FromHandle(New IntPtr(hParent))
        If lParent Is Nothing Then Return 0

        Dim bAfter As Boolean = (hChildAfter = 0)
        For Each lChild As Control In lParent.Controls
            If Not bAfter Then
                bAfter = (lChild.Handle.ToInt32() = hChildAfter)
                Continue For
            End If
            Dim bClass As Boolean = lpszClass Is Nothing OrElse
                If(lpszClass = "SysTabControl32", TypeOf lChild Is TabControl, lChild.GetType().Name = lpszClass)
            If bClass And (lpszWindow Is Nothing OrElse lChild.Text = lpszWindow) Then
                Return lChild.Handle.ToInt32()
            End If
        Next
        Return 0
    End Function

End Module
