Imports System.Runtime.InteropServices

Public Module WinUtility

    Private Const VK_LSHIFT As Integer = &HA0
    Private Const VK_RSHIFT As Integer = &HA1
    Private Const VK_LCTRL As Integer = &HA2
    Private Const VK_RCTRL As Integer = &HA3
    Private Const VK_LALT As Integer = &HA4
    Private Const VK_RALT As Integer = &HA5

    Private Const BCM_FIRST As Integer = &H1600
    ''' <summary>
    ''' 0x1600 + 0xC = 0x160C.
    ''' </summary>
    Private Const BCM_SETSHIELD As Integer = BCM_FIRST + &HC

    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short

    Private Declare Function GetAsyncKeyStateUser32 Lib "user32" Alias "GetAsyncKeyState" (ByVal vKey As Integer) As Short

    ''' <summary>Where user32 is missing (Mono), the key's side is not known: the modifier state Windows Forms keeps is read.</summary>
    Private Function GetAsyncKeyState(ByVal vKey As Integer) As Short
        Try
            Return GetAsyncKeyStateUser32(vKey)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Dim k As System.Windows.Forms.Keys = If(vKey = VK_LSHIFT OrElse vKey = VK_RSHIFT, System.Windows.Forms.Keys.Shift, If(vKey = VK_LCTRL OrElse vKey = VK_RCTRL, System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys.Alt))
            Return If((System.Windows.Forms.Control.ModifierKeys And k) = k, CShort(-1), CShort(0))
        End Try
    End Function

    Public Function IsShiftPressed() As Boolean
        Dim v As Short

        ' A key that is down right now sets the high bit, which makes the Short negative. Both the
        ' left and right keys are read, so either Shift key returns True.
        v = GetAsyncKeyState(VK_LSHIFT) Or GetAsyncKeyState(VK_RSHIFT)
        If v < 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsCtrlPressed() As Boolean
        Dim v As Short

        ' Both left and right Ctrl are read.
        v = GetAsyncKeyState(VK_LCTRL) Or GetAsyncKeyState(VK_RCTRL)
        If v < 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsAltPressed() As Boolean
        Dim v As Short

        ' Both left and right Alt are read.
        v = GetAsyncKeyState(VK_LALT) Or GetAsyncKeyState(VK_RALT)
        If v < 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True only while all three keys are held at the same moment.
    ''' </summary>
    Public Function IsCtrlAltShiftPressed() As Boolean
        If IsCtrlPressed() Then
            If IsAltPressed() Then
                If IsShiftPressed() Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' 添加UAC的盾牌图标
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub AddShieldToButton(ByVal b As Button)
        ' Only system-drawn buttons show the shield, so the style must be set before the message.
        ' An lParam of 1 shows it.
        b.FlatStyle = FlatStyle.System
        SendMessage(b.Handle, BCM_SETSHIELD, 0, 1)
    End Sub
End Module
