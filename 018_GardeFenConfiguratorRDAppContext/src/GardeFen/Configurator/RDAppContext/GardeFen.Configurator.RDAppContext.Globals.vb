' Holds shared definitions for the configurator: two attributes that attach an integer tier or a
' type-name string to code, a version helper and a result value type. LanguageVersion builds its
' version strings from constants at compile time. It splits any dotted version into product,
' major, minor and release parts, and compares versions on the first three parts only. ResultItem
' pairs a fixed result kind with a message that can change. Callers create it through shared
' factory methods and branch on the Is* properties, where more than one can be true at once.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.VisualBasic

Namespace Global.GardeFen.Configurator.RDAppContext

  ''' <summary>
  ''' Can be applied to any target and only carries the integer given to the constructor; code that
  ''' wants the value reads it back through reflection.
  ''' </summary>
  <AttributeUsage(AttributeTargets.All)>
  Public Class LicenseLevelAttribute
    Inherits Attribute
    Public ReadOnly Property TierLevel As Integer
    Public Sub New(TierLevel As Integer)
      Me.TierLevel = TierLevel
    End Sub

  End Class


  ''' <summary>
  ''' Can only be applied to methods and stores the type name as plain text, with no check that such
  ''' a type exists.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Method)>
  Public Class FMValueReturnTypeAttribute
    Inherits Attribute
    Public ReadOnly Property Typename As String
    Public Sub New(Typename As String)
      Me.Typename = Typename
    End Sub

  End Class

  Public Class LanguageVersion

    Private Const BUILD_VERSION = "410"
    Private Const BUILD_VERSION_2014 = "303"
    Private Const PRODUCT_VERSION = "2014"
    Private Const MAJOR_VERSION = "1"
    Private Const MINOR_VERSION = "2"

    Private Const VERSION_SEPARATOR As Char = "."c

    Private Const LIC_VERSION = "2021Q1"
    Private Const PROC_MIN_VERSION_FILTER = "2004.1.16.*"
    Private Const PROC_CURR_VERSION_FILTER = "2014.1.2.*"

    ''' <summary>
    ''' Evaluates at compile time to "2014.1.2." with a trailing dot, so adding the build part gives
    ''' CURRENT_FULL_VERSION = "2014.1.2.303".
    ''' </summary>
    Public Const CURRENT_STATIC_VERSION = PRODUCT_VERSION & "." & MAJOR_VERSION & "." & MINOR_VERSION & "."
    Public Const CURRENT_FULL_VERSION = CURRENT_STATIC_VERSION & BUILD_VERSION_2014
    Public Const RD_LIC_VERSION = LIC_VERSION
    Public Const RD_LIC_MODULE_DESIGNER = "RDConfigurator - Designer Fusion"
    Public Const RD_LIC_MODULE_PLAYER = "RDConfigurator - Player Fusion"
    Public Const RD_LIC_MODULE_SERVER = "RDConfigurator - RAS Server Fusion"

    Public Const CURRENT_REGISTRY_BASE = "RD2014"

    ''' <summary>
    ''' Returns a fixed literal that is not built from the constants above, so changing those
    ''' constants does not change this text.
    ''' </summary>
    Public Shared Function SplashFullVersion() As String
      Return "Fusion 1.2.303"
    End Function

    Public Shared Function CurrentFullVersion() As String
      Return CURRENT_FULL_VERSION
    End Function

    Public Shared Function CurrentShortVersion() As String
      Return ShortVersion(CurrentFullVersion)
    End Function

    ''' <summary>
    ''' Rejoins parts 0 to 2 with dots and drops anything after them, and any missing part becomes
    ''' empty: "2014.1.2.303" gives "2014.1.2", "2014.1" gives "2014.1." and Nothing gives "..".
    ''' </summary>
    Public Shared Function ShortVersion(ByVal sVersion As String) As String
      Return (SplitVersion(sVersion, 0) & "." & SplitVersion(sVersion, 1) & "." & SplitVersion(sVersion, 2)).ToUpperInvariant
    End Function

    Public Shared Function Product() As String
      Return Product(CurrentFullVersion)
    End Function
    Public Shared Function Product(ByVal sVersion As String) As String
      Return SplitVersion(sVersion, 0)
    End Function

    Public Shared Function Major() As String
      Return Major(CurrentFullVersion)
    End Function
    Public Shared Function Major(ByVal sVersion As String) As String
      Return SplitVersion(sVersion, 1)
    End Function

    Public Shared Function Minor() As String
      Return Minor(CurrentFullVersion)
    End Function
    Public Shared Function Minor(ByVal sVersion As String) As String
      Return SplitVersion(sVersion, 2)
    End Function

    Public Shared Function Release() As String
      Return Release(CurrentFullVersion())
    End Function

    Public Shared Function Release(ByVal sVersion As String) As String
      Return SplitVersion(sVersion, 3)
    End Function

    ''' <summary>
    ''' Returns the part at iPos in upper case, or "" when the input is Nothing or has too few
    ''' parts. A negative iPos passes the length test and then throws on indexing. If
    ''' ErrHandlerRaise returns instead of throwing, the function reaches its end without a Return
    ''' and yields Nothing.
    ''' </summary>
    Private Shared Function SplitVersion(ByVal sVersion As String, ByVal iPos As Integer) As String
      Try
        If sVersion Is Nothing Then
          Return ""
        End If

100:    Dim arr As String() = sVersion.Split(VERSION_SEPARATOR)
        If arr.Length > iPos Then
          Return arr(iPos).ToUpperInvariant
        End If

        Return ""

      Catch ex As Exception
        Utility.VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
    End Function

    Public Overloads Shared Function CompareShortVersion(ByVal version As String) As Integer
      Return CompareShortVersion(version, CurrentFullVersion)
    End Function
    ''' <summary>
    ''' Returns -1, 0 or 1 by comparing product, then major, then minor as integers, and ignores the
    ''' release part. All three signs are computed before any is checked, so an empty or non-numeric
    ''' part anywhere makes CInt throw into the handler, even when the products already differ.
    ''' Example: "2014.1.2.303" against "2014.1.10" gives 0, 0 and Sign(2 - 10) = -1.
    ''' </summary>
    Public Overloads Shared Function CompareShortVersion(ByVal versionA As String, ByVal versionB As String) As Integer
      Try


        Dim vA As String = ShortVersion(versionA)
        Dim vB As String = ShortVersion(versionB)

        Dim vP As Integer = Math.Sign(CInt(Product(vA)) - CInt(Product(vB)))
        Dim vMa As Integer = Math.Sign(CInt(Major(vA)) - CInt(Major(vB)))
        Dim vMi As Integer = Math.Sign(CInt(Minor(vA)) - CInt(Minor(vB)))

        If vP <> 0 Then
          Return vP
        End If

        If vMa <> 0 Then
          Return vMa
        End If

        Return vMi

      Catch ex As Exception
        Utility.VBNetUtility.ErrHandlerRaise(ex, "")
      End Try

    End Function

    ''' <summary>
    ''' ShortVersion drops the filter's "*" part, so only 2004.1.16 is compared. For "2014.1.2.303"
    ''' the result is 1, because Sign(2014 - 2004) decides first.
    ''' </summary>
    Public Shared Function CompareToProcMinVersion(version As String) As Integer
      Return CompareShortVersion(version, PROC_MIN_VERSION_FILTER)
    End Function

    Public Shared Function CompareToProcCurrVersion(version As String) As Integer
      Return CompareShortVersion(version, PROC_CURR_VERSION_FILTER)
    End Function

  End Class

  ''' <summary>
  ''' The only constructor that sets a kind is private, so other code gets instances from the shared
  ''' factories, Marshalling or the copy constructor. A default instance has the enum's zero value
  ''' and a Nothing message.
  ''' </summary>
  Public Structure ResultItem
    Private m_msgResult As String
    Private ReadOnly m_eResult As GlobalsRD.Enumerate.ResultRD.E_RESULT
    Private Sub New(ByVal eResult As GlobalsRD.Enumerate.ResultRD.E_RESULT, ByVal msg As String)
      m_eResult = eResult
      m_msgResult = msg
    End Sub
    ''' <summary>
    ''' Keeps the kind of oldResult and replaces only the message, so a result can be re-worded
    ''' without changing whether it failed.
    ''' </summary>
    Public Sub New(ByVal oldResult As ResultItem, ByVal newMessage As String)
      Me.New(oldResult.m_eResult, newMessage)
    End Sub

    Public ReadOnly Property Msg() As String
      Get
        Return m_msgResult
      End Get
    End Property
    ''' <summary>
    ''' Visual Basic string equality treats Nothing as equal to "", so an unset message and an empty
    ''' message both return DefaultMessage.
    ''' </summary>
    Public ReadOnly Property Msg(ByVal DefaultMessage As String) As String
      Get
        If m_msgResult = "" Then
          Return DefaultMessage
        Else
          Return m_msgResult
        End If
      End Get
    End Property

    ''' <summary>
    ''' ResultItem is a structure, so this changes only the copy it is called on. Called on a value
    ''' returned by a property or function, it alters a temporary copy.
    ''' </summary>
    Public Sub AppendMsgHead(ByVal HeadStr As String)
      m_msgResult = HeadStr & m_msgResult
    End Sub
    Public Sub AppendMsgTail(ByVal TailStr As String)
      m_msgResult = m_msgResult + TailStr
    End Sub


    Public ReadOnly Property WhatIs() As GlobalsRD.Enumerate.ResultRD.E_RESULT
      Get
        Return m_eResult
      End Get
    End Property

    Public Shared Function Ok(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.OK, msg)
    End Function

    Public Shared Function Ok() As ResultItem
      Return Ok("")
    End Function

    Public Shared Function Fail(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.FAIL, msg)
    End Function

    Public Shared Function Notify(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.NOTIFY, msg)
    End Function

    Public Shared Function Warning(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.WARNING, msg)
    End Function

    Public Shared Function NotYetImplemented(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.NOTYETIMPLEMENTED, msg)
    End Function

    Public Shared Function Unsupported(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.UNSUPPORTED, msg)
    End Function

    Public Shared Function InterruptedByUser(ByVal msg As String) As ResultItem
      Return New ResultItem(GlobalsRD.Enumerate.ResultRD.E_RESULT.INTERRUPTED_BYUSER, msg)
    End Function

    ''' <summary>
    ''' CType does no range check, so an integer with no enum member still builds a result. For such
    ''' a result every Is* property returns False except IsNotOk.
    ''' </summary>
    Public Shared Function Marshalling(ByVal integerResultEnumValue As Integer, ByVal msg As String) As ResultItem
      Return New ResultItem(CType(integerResultEnumValue, GlobalsRD.Enumerate.ResultRD.E_RESULT), msg)
    End Function

    ''' <summary>
    ''' Enum.Parse here is case-sensitive and throws ArgumentException for an unknown name.
    ''' </summary>
    Public Shared Function Marshalling(ByVal resultEnumName As String, ByVal msg As String) As ResultItem
      Dim e As GlobalsRD.Enumerate.ResultRD.E_RESULT = DirectCast([Enum].Parse(GetType(GlobalsRD.Enumerate.ResultRD.E_RESULT), resultEnumName), GlobalsRD.Enumerate.ResultRD.E_RESULT)
      Return New ResultItem(e, msg)
    End Function

    ''' <summary>
    ''' Not-implemented, unsupported and user-interrupted results count as failures too. Every other
    ''' kind falls out of the Select and returns the Boolean default, False.
    ''' </summary>
    Public ReadOnly Property IsFail() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.FAIL,
             GlobalsRD.Enumerate.ResultRD.E_RESULT.NOTYETIMPLEMENTED,
             GlobalsRD.Enumerate.ResultRD.E_RESULT.UNSUPPORTED,
             GlobalsRD.Enumerate.ResultRD.E_RESULT.INTERRUPTED_BYUSER
            Return True
        End Select
      End Get
    End Property

    Public ReadOnly Property IsInterruptedByUser() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.INTERRUPTED_BYUSER
            Return True
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Also true for WARNING, so a warning satisfies both IsNotify and IsWarning; test IsWarning
    ''' first when the two need different handling.
    ''' </summary>
    Public ReadOnly Property IsNotify() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.NOTIFY,
             GlobalsRD.Enumerate.ResultRD.E_RESULT.WARNING
            Return True
        End Select
      End Get
    End Property

    Public ReadOnly Property IsWarning() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.WARNING
            Return True
        End Select
      End Get
    End Property

    Public ReadOnly Property IsOk() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.OK
            Return True
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Differs from IsFail: NOTIFY and WARNING results are not failures but still count as not OK
    ''' here.
    ''' </summary>
    Public ReadOnly Property IsNotOk() As Boolean
      Get
        Select Case m_eResult
          Case GlobalsRD.Enumerate.ResultRD.E_RESULT.OK
            Return False
          Case Else '!!non puo esserci un non ok ok
            Return True
        End Select
      End Get
    End Property

  End Structure

End Namespace
