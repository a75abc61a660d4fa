Option Strict On
Option Explicit On

Imports System.IO
Imports GardeFen.VisualBasic.Utility.VBNetUtility

Public Module MiscUtility

#Region "Misc Functions"

	''' <summary>
	''' This function returns the value between the Low Limit and High Limit. Ensuring value passed to
	''' it so we don't go out of bounds here.
	''' </summary>
	Public Function KeepInRange(Of ItemType)(ByVal value As ItemType, ByVal lowLimit As ItemType, ByVal highLimit As ItemType, Optional ByRef OutOfRange As Boolean = False) As ItemType
		' value must implement IComparable. lowLimit is tested first, so if lowLimit exceeds
		' highLimit, a low value returns lowLimit. OutOfRange is set on every path.
		Dim Value1 As IComparable = CType(value, IComparable)
		If (Value1.CompareTo(lowLimit) < 0) Then OutOfRange = True : Return lowLimit
		If (Value1.CompareTo(highLimit) > 0) Then OutOfRange = True : Return highLimit
		OutOfRange = False
		Return value
	End Function

#Region "Simple Math methods"
	''' <summary>
	''' This function returns the highest value of two passed in values assuming they are
	''' the same type.
	''' </summary>
	''' <typeparam name="ItemType"></typeparam>
	''' <param name="val1"></param>
	''' <param name="val2"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Max2(Of ItemType As IComparable)(ByVal val1 As ItemType, ByVal val2 As ItemType) As ItemType
		Dim Value1 As IComparable = val1
		If (Value1.CompareTo(val2) > 0) Then Return val1
		Return val2
	End Function

	''' <summary>
	''' Gets the minimum value between the two
	''' </summary>
	''' <typeparam name="ItemType"></typeparam>
	''' <param name="val1"></param>
	''' <param name="val2"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Min2(Of ItemType As IComparable)(ByVal val1 As ItemType, ByVal val2 As ItemType) As ItemType
		Dim Value1 As IComparable = val1
		If (Value1.CompareTo(val2) < 0) Then Return val1
		Return val2
	End Function

#End Region
#Region "Compare Values"
	''' <summary>
	''' This function matches two values assuming they can be substracted from each other and see difference
	''' </summary>
	''' <param name="a">Value 1</param>
	''' <param name="b">Value 2</param>
	''' <param name="dTreshold">Treshold for matching. Could be Zero, but should be positive.</param>
	''' <returns></returns>
	Public Function DblValMatch(ByVal a As Double, ByVal b As Double, ByVal dTreshold As Double) As Boolean
		' Inclusive, so a difference equal to the threshold matches. A threshold of 0 means exact
		' equality.
		If (Math.Abs(a - b) > dTreshold) Then Return False
		Return True
	End Function

	''' <summary>
	''' This function is used to align two differently sized images based on two reference points. It finds out if 
	''' the Val1 is in same place on Ref1 and Val2 is in same place on Ref2.
	''' </summary>
	''' <param name="Val1">Absolute Value 1 position.</param>
	''' <param name="Val2">Absolute Value 2 position.</param>
	''' <param name="Ref1">Relative Value 1 position.</param>
	''' <param name="Ref2">ELative Value 2 position.</param>
	''' <param name="dTreshold">Treshold range to find if they are in same position. (0=NoSnap(default value) , -1 = IntSnap)</param>
	''' <returns>True = if the two absolute positions are same as relative position. False = if it is not.</returns>
	''' <remarks></remarks>
	Public Function DblValMatch2(ByVal Val1 As Double, ByVal Val2 As Double, _
		ByVal Ref1 As Double, ByVal Ref2 As Double, Optional ByVal dTreshold As Double = 0, Optional ByVal bOnlySameOrder As Boolean = False) As Boolean
		Dim diff1X As Double = Math.Abs(Val1 - Ref1)
		Dim diff2X As Double = Math.Abs(Val2 - Ref2)
		' With -1, differences are truncated, so anything under 1 matches: 0.7 becomes 0. A
		' positive threshold zeroes only differences strictly below it.
		If (dTreshold = -1) Then
			diff1X = Int(diff1X)
			diff2X = Int(diff2X)
		ElseIf (dTreshold = 0) Then
			'No snap operation is needed
		Else
			If (diff1X < dTreshold) Then diff1X = 0
			If (diff2X < dTreshold) Then diff2X = 0
		End If
		DblValMatch2 = (diff1X = 0) And (diff2X = 0)
		If (DblValMatch2 = False) And (bOnlySameOrder = False) Then
			' Retries once with the references swapped. Passing True stops further recursion.
			DblValMatch2 = DblValMatch2(Val1, Val2, Ref2, Ref1, dTreshold, True)
		End If
	End Function

	''' <summary>
	''' Both limits are inclusive.
	''' </summary>
	Public Function IsBetween(Of ItemType As IComparable)(ByVal value As ItemType, ByVal lowLimit As ItemType, ByVal highLimit As ItemType) As Boolean
		Dim Value1 As IComparable = value
		If (Value1.CompareTo(lowLimit) < 0) Then Return False
		If (Value1.CompareTo(highLimit) > 0) Then Return False
		Return True
	End Function

	''' <summary>
	''' Checks if a given date is today
	''' </summary>
	Public Function IsToday(ByVal d As DateTime) As Boolean
		' Counts calendar-day boundaries, not 24-hour spans. 23:59 and 00:01 the next day differ
		' by 1. Without a match the function returns the default False.
		If (DateDiff(DateInterval.Day, d, Now) = 0) Then Return (True)
	End Function

	''' <summary>
	''' Checks if two dates are the same day
	''' </summary>
	Public Function IsSameDay(ByVal d1 As DateTime, ByVal d2 As DateTime) As Boolean
		If (DateDiff(DateInterval.Day, d1, d2) = 0) Then Return (True)
	End Function

	''' <summary>
	''' Checks if the item date is the same or older then the compare date
	''' </summary>
	''' <param name="ItemDate"></param>
	''' <param name="RefDate"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function IsSameDateOrOlderDate(ByVal ItemDate As DateTime, ByVal RefDate As DateTime) As Boolean
		' True when ItemDate falls on or before RefDate's calendar day. The time of day is
		' ignored.
		If ((DateDiff(DateInterval.Day, ItemDate, RefDate) >= 0)) Then Return (True)
	End Function

	Public Function IsCloseDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal delta As Double) As Boolean

		' Tests each axis separately, so the area is a square, not a circle. (0,0) and (3,3) with
		' delta 3 count as close though 4.24 apart.
		If (Math.Abs(x2 - x1) > delta) Then Return (False)
		If (Math.Abs(y2 - y1) > delta) Then Return (False)

		Return (True)
	End Function

	''' <summary>
	''' This function calculates the linear distance between the two points.
	''' From Wiki Document:
	''' Distance between points.
	''' Let (x1, y1) and (x2, y2) be two points in the plane. The segment with endpoints
	''' is one side of a right triangle, with the other side parallel to the x-axis and
	''' the right angle at the vertex 
	''' </summary>
	Public Function LinearDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
		Return (Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2))
	End Function

	''' <summary>
	''' This function not a printf function, take a string and replace tokens with an array of spplied tokens.
	''' </summary>
	Public Function Printf(ByVal msg As String, ByVal ParamArray vPar() As String) As String
		Dim rc As String = msg
		' Tokens are 1-based: "%1" takes vPar(0). An empty ParamArray leaves msg unchanged.
		For iLoop As Integer = LBound(vPar) To UBound(vPar)
			rc = Replace(rc, "%" + CStr(iLoop + 1), vPar(iLoop))
		Next
		Return (rc)
	End Function

	''' <summary>
	''' This function clones an object
	''' </summary>
	Public Function CloneSerializableObj(ByVal obj As Object) As Object
		Dim ms As New MemoryStream(1024)
		' obj and everything it references must be serializable, or Serialize throws.
		Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Clone))
		bf.Serialize(ms, obj)
		ms.Seek(0, SeekOrigin.Begin)
		CloneSerializableObj = bf.Deserialize(ms)
		ms.Close()
	End Function

	''' <summary>
	''' Increments a given integer by one and accounts for 
	''' SnapTomultile.
	''' </summary>
	''' <param name="value"></param>
	''' <param name="SnapToMultipleOf">Integer value</param>
	''' <returns>Value + 1 inc when ever the value=N*SnapToMultiple.</returns>
	''' <example>
	''' Lets say in a loop we want to increment a variable by 10 always on an interval of 10
	''' Inc(myVar,10)
	''' Inc(myVar, 10)
	''' Inc(myVar, 10)
	''' Now the variable is incremented by 30 instead of 10. 
	''' This function would not be desirable for those cases.
	''' </example>
	Public Function IncrementInteger(ByVal value As Integer, ByVal SnapToMultipleOf As Integer) As Integer
		' The result is always at least value + 1 and is then raised to the next multiple. For
		' example, 7 with 5 gives 10, and 10 with 5 gives 15. Negative results stay as they are
		' because Mod is then not above 0.
		Dim Result As Integer = value + 1
		If (SnapToMultipleOf < 1) Then SnapToMultipleOf = 1
		While (Result Mod SnapToMultipleOf) > 0
			Result += 1
		End While
		Return (Result)
	End Function

	''' <summary>
	''' This function removes the control (non-printable) characters
	''' </summary>
	''' <param name="str">string passed to the function</param>
	''' <returns>string with control characters removed</returns>
	''' <remarks></remarks>
	Public Function StringSanitize(ByVal str As String) As String
		' In VB, Nothing compares equal to "", so Nothing is returned unchanged.
		If (str = "") Then Return str
		Dim rc As String = ""
		Dim c() As Char = str.ToCharArray
		For iLoop As Integer = 0 To c.Length - 1
			' Control characters below 32 are swapped for ChrW(167), and all ChrW(167) are then
			' removed. Any ChrW(167) already in the input is lost too. Code 127 is kept.
			If (Asc(c(iLoop)) < 32) Then c(iLoop) = Global.Microsoft.VisualBasic.ChrW(167)
		Next
		rc = New String(c)
		rc = rc.Replace(Global.Microsoft.VisualBasic.ChrW(167), "")
		Return rc.Trim
	End Function

	''' <summary>
	''' Replaces all non valid chars with a underscore char (_) to be able to use
	''' the string as a variable name
	''' </summary>
	''' <param name="str">the variable (name) to be checked</param>
	''' <returns>A valid name for a variable</returns>
	Public Function StringVariabilize(ByVal str As String) as String
		' Nothing gives an empty string, while blank or whitespace-only input gives "Void".
		If (str Is Nothing) Then Return String.Empty
		Dim tmp As String = str.Trim
		If (tmp = "") Then Return "Void"
		'Make sure the first char is not a number, or add "V_" prefix
		If (VBNetUtility.IsNumeric(CStr(tmp.Chars(0)))) Then tmp = "V_" & tmp
		' Only ASCII letters and digits survive. "a-b c" becomes "a_b_c", and accented letters
		' become "_" too.
		Dim r As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")
		tmp = r.Replace(tmp, "_")
		Return tmp
	End Function
#End Region
#Region "Paper Format Size, Mean Value and ValueCompare"

	''' <summary>
	''' Return the best paper definition, based on width and height
	''' </summary>
	''' <param name="width"></param>
	''' <param name="height"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetBestPaperFormatBySize(ByVal width As Double, ByVal height As Double, ByRef Vertical As Boolean) as String
		Dim Larger, Shorter As Double

		' A square counts as landscape.
		If (width >= height) Then
			Vertical = False
			Larger = width
			Shorter = height
		Else
			Vertical = True
			Larger = height
			Shorter = width
		End If

		' Checks run in order and the first match wins, each with the 2% tolerance of IsSameValue.
		If (Larger > 1200) Then Return "Oversized"
		If (IsSameValue(Larger, 1189)) Then Return "A0"
		If (IsSameValue(Larger, 841)) Then Return "A1"
		If (IsSameValue(Larger, 594)) Then Return "A2"
		If (IsSameValue(Larger, 420)) Then Return "A3"
		If (IsSameValue(Larger, 297)) Then Return "A4"
		If (IsSameValue(Larger, 210)) Then Return "A5"
		If (IsSameValue(Larger, 148)) Then Return "A6"
		If (IsSameValue(Larger, 105)) Then Return "A7"
		' Legal and Letter are tested only when no A size matched and the short edge is near 215.9.
		If (IsSameValue(Shorter, 215.9)) Then
			If (IsSameValue(Larger, 355.6)) Then Return "Legal" 'imperial
			If (IsSameValue(Larger, 279.4)) Then Return "Letter" 'imperial
		End If
		Return "Unknown"
	End Function

	Public Function MeanValue(ByVal Value1 As Double, ByVal Value2 As Double) As Double
		Return (Value1 + Value2) / 2
	End Function

	Public Function IsSameValue(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
		' The tolerance is 2% of the mean. 297 against 300 gives a threshold of 5.97, a difference
		' of 3, so they match. Two zeros never match because the threshold is 0.
		Return IsSameValue(Value1, Value2, 2 * MeanValue(Value1, Value2) / 100)
	End Function

	Public Function IsSameValue(ByVal Value1 As Double, ByVal Value2 As Double, ByVal Threshold As Double) As Boolean
		' Strictly less than. Otherwise the default False is returned.
		If (Math.Abs(Value1 - Value2) < Threshold) Then Return True
	End Function

#End Region


    Public Function CommandLineArgs() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' Parses the raw command line. The first token, the program path, is skipped below.
        Dim s As String = System.Environment.CommandLine
        Dim inQuote As Boolean
        Dim OfIndex As Integer
        If (s = "") Then Return New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(Nothing)
        For Each c As Char In s.ToCharArray
            OfIndex += 1
            If (c = """"c) Then
                inQuote = Not inQuote
            ElseIf (c = " ") Then
                If (inQuote) Then Continue For
                ' Unquoted spaces become the "§" marker for splitting, so a literal "§" in an
                ' argument also splits it.
                Mid(s, OfIndex, 1) = "§"
            End If
        Next
        'Delete all double -§§
        While s.IndexOf("§§") > 0
            s = s.Replace("§§", "§")
        End While

        Dim strAL As New List(Of String)
        Dim bFirst As Boolean = True
        For Each src As String In s.Split("§".ToCharArray)
            If (bFirst) Then
                bFirst = False
            Else
                strAL.Add(VBNetUtility.StringUtil.RemoveQuote(src))
            End If
        Next
        Return New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(strAL)
    End Function
#End Region


End Module
