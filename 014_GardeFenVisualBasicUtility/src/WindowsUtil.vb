Imports System.Collections.Generic
Imports System.Drawing
Imports System.Threading
Imports System.Runtime.InteropServices

''' <summary>
''' Window helpers built on raw Win32 calls; top-level windows are found by walking the desktop's
''' children in z-order.
''' </summary>
Public Module WindowsUtil

    ''' <summary>
    ''' Helper class used to convert between hwnd values and IWin32Window as needed
    ''' Most useful for temporarily helping us show WinForms modal dialogs over
    ''' a Win32 HWnd (or possibly IntPtr.Zero)
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WindowWrapper
        Implements System.Windows.Forms.IWin32Window
        ''' <summary>
        ''' The handle is kept as given; IntPtr.Zero is accepted and passed through unchanged as the
        ''' owner.
        ''' </summary>
        Private _hwnd As IntPtr

        Public Sub New(ByVal handle As IntPtr)
            _hwnd = handle
        End Sub

        ''' <summary>
        ''' Window handle
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return _hwnd
            End Get
        End Property
    End Class


#Region "Flash Window API"
    Public Const FLASHW_STOP As Int32 = 0
    Public Const FLASHW_CAPTION As Int32 = 1
    Public Const FLASHW_TRAY As Int32 = 2
    Public Const FLASHW_ALL As Int32 = 3
    Public Const FLASHW_TIMER As Int32 = 4
    Public Const FLASHW_TIMERNOFG As Int32 = 12
#End Region


#Region "Windows API Functions"

    'Delegate type used for PushWindowOnTopAsync calls
    Private Delegate Sub delPushWindowOnTop(ByVal caption As String)

#Region "P/Invoke's"
    Private Declare Function GetWindowPlacement Lib "user32" (ByVal hwnd As Int32, ByRef lpwndpl As API_Win.WINDOWPLACEMENT) As Int32
    Private Declare Function SetWindowPlacement Lib "user32" (ByVal hwnd As Int32, ByRef lpwndpl As API_Win.WINDOWPLACEMENT) As Int32

    'ensure ForceForegroundWindow() func below can actually work
    <DllImport("user32.dll", SetLastError:=True)>
    Public Function GetWindowThreadProcessId(hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function

    <DllImport("user32.dll")>
    Public Function AttachThreadInput(ByVal idAttach As Int32, ByVal idAttachTo As Int32, ByVal fAttach As Int32) As Int32
    End Function

    Public Declare Function InvalidateRect Lib "user32" (ByVal hWnd As IntPtr, ByVal lpRect As IntPtr, ByVal bErase As Boolean) As Boolean

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function BringWindowToTop(ByVal hwnd As IntPtr) As Boolean
    End Function

    'used to test for a minimized window
    Public Declare Function IsIconic Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Public Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function

    ''' <summary>
    ''' Desired window theme. Visually, this makes a listview control look pretty like a treeview with the lines, etc
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <remarks></remarks>
    Public Sub SetWindowTheme(ByVal hWnd As IntPtr)
        SetWindowTheme(hWnd, "", "")
    End Sub
#End Region

#Region "Window Title / Handle Related"
    ''' <summary>
    ''' Counts all windows matching a caption
    ''' </summary>
    ''' <param name="windowName"></param>
    ''' <param name="bExactMatch"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CountWindows(ByVal windowName As String, ByVal bExactMatch As Boolean) As Integer
        Dim WindowHandle As New IntPtr
        Dim WindowTitle As String
        Dim fTitleLen As Integer
        Dim success As Integer = 0

        ' Starting from the desktop's first child means only top-level windows are visited, not
        ' their children.
        WindowHandle = API_Win.GetDesktopWindow
        WindowHandle = API_Win.GetWindow(WindowHandle, API_Win.GW_CHILD)

        Dim realTitle As String

        Do
            ' The buffer holds 256 null characters and GetWindowText is allowed at most 255, which
            ' leaves room for its terminator.
            WindowTitle = New String(ChrW(0), 256)
            fTitleLen = API_Win.GetWindowText(WindowHandle, WindowTitle, 255)
            realTitle = LTrim(WindowTitle)
            ' A null first character means the window has no caption, so captionless windows are
            ' never counted.
            If Asc((StringsUtil.Left(realTitle, 1))) <> 0 Then
                ' Any nonzero length converts to True here, so a zero-length result also skips the
                ' window.
                If fTitleLen Then
                    ' Cutting at the returned length drops the null padding that fills the rest of
                    ' the buffer.
                    realTitle = StringsUtil.Left(realTitle, fTitleLen)
                    If bExactMatch Then
                        ' The exact match ignores case using the current culture, so "Rules" and
                        ' "RULES" both count.
                        If String.Compare(realTitle, windowName, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                            'we found one, count it
                            success += 1
                        End If
                    Else
                        If realTitle.IndexOf(windowName, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                            'we found one, count it
                            success += 1
                        End If
                    End If
                End If
            End If
            ' The walk ends when GW_HWNDNEXT returns zero, after the last sibling.
            WindowHandle = API_Win.GetWindow(WindowHandle, API_Win.GW_HWNDNEXT)
        Loop While WindowHandle.ToInt32() <> 0

        Return success
    End Function

    ''' <summary>
    ''' Finds the HWND of the first window that matches the caption
    ''' </summary>
    ''' <param name="windowName"></param>
    ''' <param name="exactMatch"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstWindowHandle(ByVal windowName As String, ByVal exactMatch As Boolean) As IntPtr
        Dim WindowHandle As IntPtr = New IntPtr
        Dim WindowTitle As String
        Dim fTitleLen As Integer
        WindowHandle = API_Win.GetDesktopWindow()
        WindowHandle = API_Win.GetWindow(WindowHandle, API_Win.GW_CHILD)
        Dim realTitle As String
        Do
            WindowTitle = New String(ChrW(0), 256)
            fTitleLen = API_Win.GetWindowText(WindowHandle, WindowTitle, 255)
            realTitle = LTrim(WindowTitle)
            If Asc((StringsUtil.Left(realTitle, 1))) <> 0 And fTitleLen <> 0 Then
                realTitle = StringsUtil.Left(realTitle, fTitleLen)
                If exactMatch Then
                    ' The exact match uses the = operator, so case handling follows the project's
                    ' Option Compare setting, unlike CountWindows, which always ignores case.
                    If realTitle = windowName Then
                        'we found it, break out
                        Exit Do
                    End If
                Else
                    If realTitle.IndexOf(windowName, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        'we found it, break out
                        Exit Do
                    End If
                End If
            End If
            WindowHandle = API_Win.GetWindow(WindowHandle, API_Win.GW_HWNDNEXT)
        Loop While WindowHandle.ToInt32() <> 0
        ' Holds the matched window, or zero when the walk ran past the last window without a
        ' match.
        Return WindowHandle

    End Function


    ''' <summary>
    ''' Closes a window based on its handle
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <remarks></remarks>
    Public Sub CloseWindowByHandle(ByVal hwnd As IntPtr)
        If hwnd.ToInt32() <> 0 Then
            ' SendMessage waits until the target window's thread has handled WM_CLOSE; the window
            ' may still refuse to close. A zero handle is ignored.
            API_Win.SendMessage(hwnd, API_Win.WM_CLOSE, 0, 0)
            Return
        End If
    End Sub


    ''' <summary>
    ''' Get the typename of a window handle
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWindowClassName(ByVal hwnd As IntPtr) As String
        If hwnd.ToInt32() = 0 Then Return ""
        ' The buffer is 256 characters and GetClassName is allowed 255, so the name is followed by
        ' a null terminator that the next line cuts at.
        Dim sString As String = Space(256)
        API_Win.GetClassName(hwnd, sString, 255)
        Dim classNameString As String
        classNameString = StringsUtil.Left(sString, sString.IndexOf(vbNullChar, StringComparison.CurrentCultureIgnoreCase))
        Return classNameString
    End Function


    ''' <summary>
    ''' Meant to return just the window text
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWindowTitle(ByVal hwnd As IntPtr) As String
        Dim sString As String

        If hwnd.ToInt32() = 0 Then Return ""

        'this mem alloc code is required to properly get the length of the string back
        sString = Space(256)
        ' Only the text up to the first null written by the call is kept; the trailing spaces are
        ' dropped.
        API_Win.GetWindowText(hwnd, sString, 255)
        Dim titleString As String = StringsUtil.Left(sString, sString.IndexOf(vbNullChar, StringComparison.CurrentCultureIgnoreCase))

        Return titleString
    End Function


    ''' <summary>
    '''  Proper way to get windows coll
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstChildWindow(ByVal hwnd As IntPtr) As IntPtr
        Return API_Win.GetWindow(hwnd, API_Win.GW_CHILD)
    End Function


    ''' <summary>
    ''' We first need a window handle where the enumeration is to begin
    ''' 0 = begin from the top (find all windows in the system desktop
    '''                          Window handle for which all children will be enumerated
    ''' Then we can simply walk the Window Hwnds for the children
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildWindowsColl(ByVal hwnd As IntPtr) As Generic.IEnumerable(Of WindowInfo)
        Return GetChildWindowsColl(hwnd, False)
    End Function

    ''' <summary>
    '''  Proper way to get windows coll
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="visibleOnly">Windows that are enumerated can optionally be filtered by visibility</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildWindowsColl(ByVal hwnd As IntPtr, ByVal visibleOnly As Boolean) As Generic.IEnumerable(Of WindowInfo)
        'we first need a vector for the window handles
        Dim coll As New List(Of WindowInfo)
        Dim rgsWindowInfo As WindowInfo

        ' Zero means start from the desktop, which lists all top-level windows.
        If hwnd.ToInt32() = 0 Then
            hwnd = API_Win.GetDesktopWindow
        End If
        hwnd = API_Win.GetWindow(hwnd, API_Win.GW_CHILD)
        ' No children gives an empty list, never Nothing.
        If hwnd.ToInt32() = 0 Then Return coll

        Do
            'whether or not this is a window we are interested in is keyed directly off visibility and window masks specified
            If visibleOnly Then
                If API_Win.IsWindowVisible(hwnd) = 0 Then
                    ' A hidden window is skipped, but the walk still moves on to its next sibling.
                    GoTo SkipWindow
                End If
            End If

            Dim window_title As String = GetWindowTitle(hwnd)
            Dim window_typename As String = GetWindowClassName(hwnd)

            ' Title and class are read once here and are not refreshed later.
            rgsWindowInfo = New WindowInfo(hwnd, window_title, window_typename)
            coll.Add(rgsWindowInfo)
SkipWindow:
            hwnd = API_Win.GetWindow(hwnd, API_Win.GW_HWNDNEXT)
        Loop While hwnd.ToInt32() <> 0

        Return coll
    End Function


    ''' <summary>
    ''' Recursively search thru all children of a given control as identified by the hWnd param
    ''' </summary>
    ''' <param name="hWnd">Root point of the target control in the Win32 window hierarchy</param>
    ''' <param name="bVisibleOnly">If true, then only visible windows will be returned</param>
    ''' <returns>Collection of windows found</returns>
    ''' <remarks></remarks>
    Public Function GetChildWindowsColl_Recurse(ByVal hWnd As IntPtr, ByVal bVisibleOnly As Boolean) As IEnumerable(Of WindowInfo)
        Dim coll As New List(Of WindowInfo)

        Try
            Dim child_coll As IEnumerable(Of WindowInfo) = WindowsUtil.GetChildWindowsColl(hWnd, bVisibleOnly)

            ' Nothing under this window ends this branch of the recursion.
            If CollUtil.SafeAny(child_coll) = False Then Return coll

            ' The order is depth-first: each child comes directly before all of its own
            ' descendants.
            For Each current_child As WindowInfo In child_coll
                coll.Add(current_child)

                ' Now get all the children of the current child, and add to collection
                Dim recurse_coll As IEnumerable(Of WindowInfo) = WindowsUtil.GetChildWindowsColl_Recurse(current_child.Hwnd, bVisibleOnly)
                If CollUtil.SafeAny(recurse_coll) Then
                    For Each grand_child As WindowInfo In recurse_coll
                        coll.Add(grand_child)
                    Next
                End If
            Next

        Catch ex As Exception
        End Try


        Return coll
    End Function

    ''' <summary>
    '''  Restore the window mode
    '''  EnsureWindowVisibility may force the window to a windowed mode.. this
    '''  method restores the window state back to what it was.
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <remarks>This must be called from any code that leaves the window visible in
    ''' windowed (as opposed to full screen) mode, or after maximization of the window</remarks>
    Public Sub RestoreWindowVisibility(ByVal hwnd As IntPtr)

        If hwnd <> IntPtr.Zero Then
            Try
                ' And Call the Windows API to restore the window.
                If Not hwnd = IntPtr.Zero Then
                    ' SC_RESTORE through WM_SYSCOMMAND returns a minimized or maximized window to
                    ' its normal size.
                    API_Win.SendMessage(hwnd, API_Win.WM_SYSCOMMAND, API_Win.SC_RESTORE, 0)
                End If
            Catch ex As Exception
                ' Forget about restoring visibility.. if there was a problem pushing or restoring
                ' Rule is to ALWAYS replay scripts and not let a non-essential call throw an error back to the caller
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Simple forwarding call
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <remarks>This function does not un-minimize the window -- it only brings the HWND to the top of the Win32 z-order</remarks>
    Public Sub PushOnTop(ByVal hwnd As IntPtr)
        ForceForegroundWindow(hwnd)
        Return
    End Sub

    Public Function ForceForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        Dim bRetVal As Boolean = False

        ' If the window is already in the foreground, True is returned and nothing else is
        ' touched.
        If hWnd = API_Win.GetForegroundWindow Then
            'no work necessary, this window is already topmost
            bRetVal = True

        Else
            'get the thread id that the window belongs to
            Dim pid As Integer = 0
            Dim foreground_tid As Integer, calling_tid As Integer
            Dim foreground_hwnd As IntPtr = API_Win.GetForegroundWindow
            ' Only the thread ids are used; the process id written to pid is ignored.
            foreground_tid = WindowsUtil.GetWindowThreadProcessId(foreground_hwnd, pid)
            calling_tid = WindowsUtil.GetWindowThreadProcessId(hWnd, pid)
            If Not (foreground_tid = calling_tid) Then
                'attach the two thread inputs
                AttachThreadInput(foreground_tid, calling_tid, 1)
            End If
            ' Try bringing hWnd to the foreground.
            bRetVal = BringWindowToTop(hWnd)

            ' The return value reflects BringWindowToTop only, not the ShowWindow calls below.
            If IsIconic(hWnd) Then
                'we can't push a minimized window OnTop, since
                'the caption is off screen
                API_Win.ShowWindow(hWnd, API_Win.SW_SHOWNORMAL)
            Else
                'this line is added to prevent the LostFocus
                'modal dialog from appearing
                API_Win.ShowWindow(hWnd, API_Win.SW_SHOW)

            End If

            ' The detach must mirror the attach above; otherwise the two threads keep sharing
            ' input state.
            If Not (foreground_tid = calling_tid) Then
                'detach the two thread inputs
                AttachThreadInput(foreground_tid, calling_tid, 0)
            End If
        End If

        Return bRetVal
    End Function

    ''' <summary>
    ''' Fires off a thread to push the window to the top, asynchronously
    ''' </summary>
    ''' <param name="caption"></param>
    ''' <remarks></remarks>
    Public Sub PushWindowOnTopAsync(ByVal caption As String)
        Dim asyncDelegate As delPushWindowOnTop = AddressOf _PushWindowOnTop
        ' BeginInvoke runs the search on a thread-pool thread and returns at once; the caller gets
        ' no result or error back.
        asyncDelegate.BeginInvoke(caption, Nothing, Nothing)

        Return
    End Sub

    Private Sub _PushWindowOnTop(ByVal caption As String)
        ' An empty caption, or Nothing, which VB compares equal to "", returns without polling.
        If caption = "" Then Return

        Dim bDone As Boolean = False
        Dim nCount As Int32 = 0
        While Not bDone
            ' It polls every 200 ms for up to 25 tries, about 5 seconds plus search time, and only
            ' an exact caption match stops it early.
            Threading.Thread.Sleep(200)
            Dim hwnd As IntPtr = GetFirstWindowHandle(caption, True)
            If hwnd <> IntPtr.Zero Then
                PushOnTop(hwnd)
                ' The pause between the two pushes is 100 ms, the value of HighDPIThreshold_Def.
                Threading.Thread.Sleep(HighDPIThreshold_Def) 'Windows sometimes is not raised up on the first push on Win2k SP4. Do it again.
                PushOnTop(hwnd)
                bDone = True
            End If

            nCount += 1

            If nCount >= 25 Then
                bDone = True
            End If
        End While

    End Sub
#End Region

#Region "High DPI Stuff"

    Public Const HighDPIThreshold_Def As Integer = 100

    Public Sub ScaleForHighDPI(ByVal form As System.Windows.Forms.Form, _
                               ByVal formscale As Boolean, _
                               ByVal fontscale As Boolean)
        Dim dpi As Single = GetDPI(form)

        ' At 100 DPI or below nothing changes; at 120 DPI the factor is 120 / 96 = 1.25.
        If dpi <= 100.0F Then Return

        ' Automatic scaling is turned off so the form is not scaled again by its own AutoScaleMode
        ' on top of the manual factor.
        form.AutoScaleMode = Windows.Forms.AutoScaleMode.None

        Dim factor As Single = dpi / 96.0F
        If formscale Then
            Dim ratio As New SizeF(factor, factor)
            form.Scale(ratio)
        End If

        If fontscale Then
            ' Only the family name and size carry over; for example, 9 pt at 144 DPI becomes 13.5
            ' pt.
            form.Font = New System.Drawing.Font(form.Font.FontFamily.Name, form.Font.Size * factor)
        End If
    End Sub

    Public Function GetDPI(ByVal control As Windows.Forms.Control) As Single
        Dim g As Graphics = control.CreateGraphics()

        Try
            ' Only horizontal DPI is read; the Graphics object is disposed even if reading throws.
            Return g.DpiX
        Finally
            g.Dispose()
        End Try
    End Function

    Public Function IsHighDPIMode(ByVal control As Windows.Forms.Control) As Boolean
        Return GetDPI(control) > 100
    End Function

    Public Function GetFontHeightInPixel(ByVal control As Windows.Forms.Control, _
                                         ByVal font As Drawing.Font) As Integer
        Dim g As Graphics = control.CreateGraphics()

        Try
            Dim dpi As Single = g.DpiX
            Dim size As Single = font.SizeInPoints
            ' There are 72 points per inch, so 12 pt at 96 DPI gives 16 pixels; CInt rounds to the
            ' nearest whole pixel.
            Dim intFontHeight As Int32 = CInt((size * dpi) / 72)

            Return intFontHeight
        Finally
            g.Dispose()
        End Try
    End Function

#End Region

#End Region

End Module

''' <summary>
''' Simple container class for window information
''' </summary>
''' <remarks></remarks>
Public Class WindowInfo
    ''' <summary>
    ''' A plain holder whose values are captured at enumeration and not updated if the window
    ''' changes or closes.
    ''' </summary>
    Public Sub New(ByVal hwnd As IntPtr, ByVal title As String, ByVal className As String)
        MyBase.New()
        Me.Hwnd = hwnd
        Me.Title = title
        Me.ClassName = className
    End Sub

    ''' <summary>
    ''' The window's hwnd
    ''' </summary>
    Public Property Hwnd As IntPtr
    ''' <summary>
    ''' The window's title
    ''' </summary>
    Public Property Title As String
    ''' <summary>
    ''' The window's .NET class name
    ''' </summary>
    Public Property ClassName As String

End Class
