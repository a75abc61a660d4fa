Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SEERCommon.SEERRegistryClass

''' <summary>
''' Loads strings from a resource library whose file name is joined to the folder read from the
''' registry. Use is gated by a password passed to the constructor.
''' </summary>
Public Class SEERResourceClass
	Implements IDisposable

	'************************************************************************
	' General declarations for the class
	'************************************************************************
	<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10000)>
	Private buft As String = New String(ControlChars.NullChar, 10000)
	''' <summary>
	''' File name only; the folder comes from the registry on each load.
	''' </summary>
	Private cResoFileName As String
	Public Const mPassword As String = "DTSEERV19"

	''' <summary>
	''' Set only by the constructor. When False, ReadResourceString throws
	''' UnauthorizedAccessException to its caller, while GetResourceHandle catches it and returns 0.
	''' </summary>
	Public mAutorisedUser As Boolean

    Private Declare Ansi Function api_LoadString Lib "User32"  Alias "LoadStringA"(ByVal hInstance As Long, ByVal wID As Integer, ByVal lpBuffer As String, ByVal nBufferMax As Integer) As Long
    Private Declare Ansi Function api_FreeLibrary Lib "kernel32"  Alias "FreeLibrary"(ByVal hLibModule As Long) As Boolean

    Private Declare Ansi Function api_LoadImage Lib "User32"  Alias "LoadImageA"(ByVal hinst As Long, ByVal lpsz As String, ByVal un1 As Long, ByVal N1 As Long, ByVal N2 As Long, ByVal un2 As Long) As Long
    Private Declare Ansi Function api_LoadLibraryEx Lib "kernel32"  Alias "LoadLibraryExA"(ByVal lpLibFileName As String, ByVal hFile As Long, ByVal dwFlags As Long) As Long

	''***************************************************************************
	' Function name		:	Public Sub New()
	'***************************************************************************
	Public Sub New(ByVal Password As String, ByVal ResourceFileName As String)
		' Exact, case-sensitive comparison. A Nothing password throws NullReferenceException.
		If Password.Equals(mPassword) Then
			' If password is OK then initialize class variables and return
			mAutorisedUser = True
			cResoFileName = ResourceFileName
		Else
			mAutorisedUser = False
		End If
	End Sub
	'***************************************************************************
	' Function name		:	Public Function ReadResourceString(lHandle as Long) As String
	'
	'	Description		:	This function reads the string to a given buffer from a resource file.
	'						The resource file handle is also returned by the same call.
	'
	'	Return Value	: String value equal to the path of the resource file
	'
	'	Parameters		:	lHandle as Long [In]
	'***************************************************************************
	Public Function ReadResourceString(ByRef lHandle As Long) As String
		Dim Path As String = ""
		Dim lFileName As String
		Dim lReg As New SEERCommon.SEERRegistryClass(mPassword)
		Dim lNull As Long = 0
		Try
			'************************************************************************
			' Make sure that registry contains an autorised user
			' If there is no autorised user then throw an exception
			'************************************************************************
			If mAutorisedUser Then
				' Read the registry key which contains path of the resource files.
				lFileName = lReg.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.SEER_DIGITAL_TOOLS) & "\" & cResoFileName
				'************************************************************************
				' If failed to get the path to the resource, return "", i.e no string should be returned.
				' Critical failure which did not return the Resorce String
				' Else, return the path which contains the resource file
				'************************************************************************
				If lFileName = "" Then
					Path = ""
					Return Path
				Else
					Path = lFileName
				End If
				'************************************************************************
				' Get Handle to the resource file passed on to this function
				'************************************************************************
				lHandle = api_LoadLibraryEx(lFileName, lNull, 2)
                ' Flag 2 is LOAD_LIBRARY_AS_DATAFILE, so the file's resources can be read without
                ' running its code. A result of 0 gives the caller an empty path and lHandle 0.
                If lHandle = 0 Then
                    Path = ""
                    Return Path
                End If
				lReg = Nothing
			Else
				' Not caught below, because only ObjectDisposedException is handled. Registry
				' errors also reach the caller.
				Throw New System.UnauthorizedAccessException
			End If
		Catch objErr As System.ObjectDisposedException
			MsgBox(objErr.Message)
			Path = ""
		End Try

		Return Path
	End Function
	'***************************************************************************
	' Function name		:	Public Function LoadResourceString(ByVal lHandle as Long, ByVal ResouceId as Integer) As String
	'
	'	Description		:	This function reads the string to a given buffer from a resource file.
	'						The resource file handle is also returned by the same call.
	'
	'	Return Value	: String value corresponding to the given resource id
	'
	'	Parameters		:	lHandle as Long [In], ResourceId as Integer [In]
	'***************************************************************************
	Public Function LoadResourceString(ByVal lHandle As Long, ByVal ResourceId As Integer) As String
		' At most 255 characters are returned because nBufferMax is 256 and one place is kept for
		' the terminator, even though the buffer holds 10000. The buffer is reused by every call
		' on this instance.
		Try
			Dim lCount As Long
			' Loads the resource from the resource file loaded on the handle using the API calls
			lCount = api_LoadString(lHandle, ResourceId, buft, 256)
			' lCount is the number of characters copied, excluding the terminator, and is 0 for a
			' missing id, which gives "". The shared buffer still holds text from earlier calls
			' past lCount, so only the first lCount characters are taken. For example, a
			' 5-character text gives Substring(0, 5).
			LoadResourceString = buft.Substring(0, CInt(Convert.ToInt64(lCount)))
			' Strip with the null character
			LoadResourceString = StripString(LoadResourceString)

		Catch objErr As System.ObjectDisposedException
			MsgBox(objErr.Message)
			LoadResourceString = ""
		End Try
	End Function
	'***************************************************************************
	' Function name		:	Public Function GetResourceHandle() As Long
	'
	'	Description		:	This function returns a handle to the resource file.
	'
	'	Return Value	: Long
	'
	'***************************************************************************
	Public Function GetResourceHandle() As Long
		' Returns the flag-2 handle, or 0. Unlike ReadResourceString, every exception here is
		' caught, shown in a message box, and turned into 0.
		Dim lReg As New SEERCommon.SEERRegistryClass(mPassword)
		Dim lFileName As String
		Dim lNull As Long = 0
		Try
			'************************************************************************
			' Make sure that registry contains an autorised user
			' If there is no autorised user then throw an exception
			'************************************************************************
			If mAutorisedUser Then
				' Read the registry key which contains path of the resource files.
				lFileName = lReg.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.SEER_DIGITAL_TOOLS) & "\" & cResoFileName
				'************************************************************************
				' If failed to get the path to the resource, return "", i.e no handle so always
				' return NULL
				'************************************************************************
				If lFileName = "" Then
					Return (0)
				End If
				api_FreeLibrary(api_LoadLibraryEx(lFileName, lNull, 1))
				'************************************************************************
				' Get Handle to the resource file passed on to this function
				'************************************************************************
				GetResourceHandle = api_LoadLibraryEx(lFileName, lNull, &H2)
			Else
				Throw New System.UnauthorizedAccessException
			End If
		Catch objErr As System.ObjectDisposedException
			MsgBox(objErr.Message)
			Return (0)
		Catch objErr As System.ArgumentException
			MsgBox(objErr.Message)
			Return (0)
		Catch objErr As System.Security.SecurityException
			MsgBox(objErr.Message)
			Return (0)
		Catch objErr As System.UnauthorizedAccessException
			MsgBox(objErr.Message)
			Return (0)
		Catch objErr As System.Exception
			' For unexpected exceptions only the type name is shown, not the message.
			MsgBox(Convert.ToString(objErr.GetType))
			Return (0)
		End Try
	End Function

	Public Sub Dispose() Implements System.IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	''' <summary>
	''' The body is empty, so disposing an instance frees no handle obtained through it.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
	End Sub

	''' Strip the contatins of te String passed and return the string
	''' This routine is needed because the DRXNames included '0' characters on the 
	''' end of the end to make imports of the txtstrings to an Access datase simpler
	Private Function StripString(ByVal strString As String) As String
		' set error routine in case of problems
		On Error Resume Next
		' Returns the characters before the first null character, or the whole string when there
		' is none. For example, "Gear" followed by a null and "0" becomes "Gear", and empty input
		' gives "".
		Dim chString() As Char
		Dim strTemp As String
		Dim iCount As Integer
		'Break the string into characters
		chString = strString.ToCharArray()
		strTemp = ""
		'look for the terminating 0 char
		For iCount = 0 To chString.Length - 1
			If chString(iCount) = Convert.ToChar(0) Then
				Return (strTemp)
			Else
				strTemp = strTemp & chString(iCount)
			End If
		Next
		Return (strTemp)
	End Function

End Class
