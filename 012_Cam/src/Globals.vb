Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module Globals

    ''' <summary>
    ''' The third argument goes to uxtheme as pszSubIdList. Both strings are passed as UTF-16
    ''' because CharSet is Unicode.
    ''' </summary>
    <DllImport("uxtheme.dll", EntryPoint:="SetWindowTheme", CharSet:=CharSet.Unicode)>
    Public Sub SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String)
    End Sub

    'Makes every button under the passed control FlatStyle.System
    Public Sub SetFlatStyleForAllButtons(parent As Control)
        ' Recurses through the whole control tree, so buttons inside panels, group boxes and tab
        ' pages are restyled too.
        For Each ctl As Control In parent.Controls
            If TypeOf ctl Is Button Then
                DirectCast(ctl, Button).FlatStyle = FlatStyle.System
            End If
            If ctl.HasChildren Then
                SetFlatStyleForAllButtons(ctl)
            End If
        Next
    End Sub

    'Gives every text box under the passed control the SystemColors.Window back colour
    Public Sub SetBackColorForAllTextBoxes(parent As Control)
        Dim argb As Integer

        'Windows forms uses different defs for highlighted text boxes vs. non-highlighted text boxes
        argb = System.Drawing.SystemColors.Window.ToArgb()
        For Each ctl As Control In parent.Controls
            If TypeOf ctl Is TextBox Then
                DirectCast(ctl, TextBox).BackColor = System.Drawing.Color.FromArgb(argb)
            End If
            If ctl.HasChildren Then
                SetBackColorForAllTextBoxes(ctl)
            End If
        Next
    End Sub


End Module
