' Shows a wait cursor using a shared reference count, so nested Activate/Terminate pairs keep the
' cursor busy until the outermost Terminate. Overloads without a form target GetMainForm, and when
' no form is found the process-wide Cursor.Current is set instead. HardSet and HardReset set the
' cursor directly and zero the count.
Imports System.Windows.Forms

Public Class MouseWait

#Region " Class Members "

    'reference count
    Shared RefCnt As Integer

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns Nothing when the process main window is not a Windows Forms form or the lookup
    ''' throws.
    ''' </summary>
    Public Shared Function GetMainForm() As Form
        Try
            Dim objform As Form = TryCast(Control.FromHandle(Process.GetCurrentProcess.MainWindowHandle), Form)
            Return objform
        Catch ex As Exception
            'do nothing
        End Try
        Return Nothing
    End Function

    Public Shared Sub Activate()
        Activate(GetMainForm())
    End Sub

    Public Shared Sub Activate(ByVal objForm As Form)
        RefCnt += 1
        If objForm Is Nothing Then
            Cursor.Current = Cursors.WaitCursor
        Else
            objForm.Cursor = Cursors.WaitCursor
        End If
    End Sub

    Public Shared Sub Terminate()
        Terminate(GetMainForm())
    End Sub

    Public Shared Sub Terminate(ByVal objForm As Form)
        RefCnt -= 1
        ' Extra Terminate calls clamp the count at 0 instead of leaving it negative, so the next
        ' Activate starts from 1.
        If RefCnt <= 0 Then
            If objForm Is Nothing Then
                Cursor.Current = Cursors.Default
            Else
                objForm.Cursor = Cursors.Default
            End If
            RefCnt = 0
        End If
    End Sub

    Public Shared Sub HardReset()
        HardReset(GetMainForm())
    End Sub

    Public Shared Sub HardReset(ByVal objForm As Form)
        If objForm Is Nothing Then
            Cursor.Current = Cursors.Default
        Else
            ' Off the form's UI thread, Cursor.Current is set instead of the form's Cursor
            ' property.
            If objForm.InvokeRequired Then
                Cursor.Current = Cursors.Default
            Else
                objForm.Cursor = Cursors.Default
            End If
        End If
        RefCnt = 0
    End Sub

    Public Shared Sub HardSet()
        HardSet(GetMainForm())
    End Sub

    Public Shared Sub HardSet(ByVal objForm As Form)
        If objForm Is Nothing Then
            Cursor.Current = Cursors.WaitCursor
        Else
            If objForm.InvokeRequired Then
                Cursor.Current = Cursors.WaitCursor
            Else
                objForm.Cursor = Cursors.WaitCursor
            End If
        End If
        RefCnt = 0
    End Sub

#End Region

End Class
