' Provides static helper functions for an expression language: geometry on four-element rectangle
' vectors, conversions to and from strings, date formatting and parsing, and lenient casts of
' FMValue entities to numbers. Rectangle functions check the vector length through RectWidth,
' convert to System.Drawing.RectangleF for intersection, union, containment and inflation, and
' turn the result back into a vector through NewRect. String rendering of lists and tables shares
' one pattern: append a separator after each item, then cut the last separator off. The
' description and category attributes on each function label it, and the Option Compare Text
' setting makes string equality and Select Case matching case-insensitive.
Option Compare Text

Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility
Imports System.Drawing
Imports System.ComponentModel
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Text

Partial Public Class RDBasicFunctions

  Private Shared f As Hashtable
  Private Shared h As List(Of String)

#Region "Rectangle"

  ''' <summary>
  ''' Index 0 and 2 hold the X coordinates, so the width is their absolute difference whichever
  ''' corner comes first. The length check here also guards every other rectangle function, since
  ''' each of them calls this before indexing the vector.
  ''' </summary>
  <Description("Return the width of a rectangle element"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectWidth(ByVal Rect As Double()) As Double
    If Rect.Length <> 4 Then
      Throw New Exception("Rect parameter must be a vector of 4 elements")
    End If
    Return Abs(Rect(2) - Rect(0))
  End Function

  ''' <summary>
  ''' Width times height. For example, a rectangle 2 wide and 3 high gives 6.
  ''' </summary>
  <Description("Calculate the area of a rectangle element"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectArea(ByVal Rect() As Double) As Double
    Dim Width As Double = RectWidth(Rect)
    Dim Height As Double = RectHeight(Rect)
    Return Width * Height
  End Function

  ''' <summary>
  ''' Equality wins within tolerance. Areas 6 and 4 with tolerance 1 differ by 2, so the result is
  ''' 1. With tolerance 2 the result is 0, and swapping the arguments without tolerance gives -1.
  ''' </summary>
  <Description("Compare the area of two rectangle elements with tolerance, result are [-1,0,1]"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectCompare(ByVal Rect1() As Double, ByVal Rect2() As Double, ByVal tolerance As Double) As Integer
    Dim Area1 As Double = RectArea(Rect1)
    Dim Area2 As Double = RectArea(Rect2)
    If Abs(Area1 - Area2) <= tolerance Then Return 0
    If Area1 > Area2 Then
      Return 1
    Else
      Return -1
    End If
  End Function

  ''' <summary>
  ''' Each vector becomes a RectangleF located at elements 0 and 1, so the doubles are narrowed to
  ''' Single precision. RectangleF.Intersect returns an empty rectangle when there is no overlap.
  ''' Rectangles that only share an edge produce a zero-width or zero-height intersection and count
  ''' as not intersecting. Both conditions on the test line are evaluated because the code uses And,
  ''' not AndAlso.
  ''' </summary>
  <Description("Check if two rectangle intersects"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectIntersect(ByVal Rect1() As Double, ByVal Rect2() As Double) As Boolean
    Dim result As Boolean
    Dim Width1 As Double = RectWidth(Rect1)
    Dim Height1 As Double = RectHeight(Rect1)
    Dim Width2 As Double = RectWidth(Rect2)
    Dim Height2 As Double = RectHeight(Rect2)
    Dim Rect As New RectangleF(Rect1(0), Rect1(1), Width1, Height1)
    Dim rect2r As New RectangleF(Rect2(0), Rect2(1), Width2, Height2)
    Dim intersect As RectangleF = RectangleF.Intersect(Rect, rect2r)
    If intersect.Width <> 0 And intersect.Height <> 0 Then
      result = True
    Else

    End If
    Return result
  End Function

  ''' <summary>
  ''' Builds the same RectangleF pair as RectIntersect. The intersection's Left, Bottom, Right and
  ''' Top are passed to NewRect in that order. RectangleF's Bottom is Y plus Height and its Top is
  ''' Y. Disjoint inputs yield the empty rectangle's edges, which are all zero.
  ''' </summary>
  <Description("Return the rectangle representing the intersection of two rectangles"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
Public Overloads Shared Function RectIntersectGetRect(ByVal Rect1() As Double, ByVal Rect2() As Double) As Double()
    Dim Width1 As Double = RectWidth(Rect1)
    Dim Height1 As Double = RectHeight(Rect1)
    Dim Width2 As Double = RectWidth(Rect2)
    Dim Height2 As Double = RectHeight(Rect2)
    Dim Rect As New RectangleF(Rect1(0), Rect1(1), Width1, Height1)
    Dim rect2r As New RectangleF(Rect2(0), Rect2(1), Width2, Height2)
    Dim intersect As RectangleF = RectangleF.Intersect(Rect, rect2r)
    Return NewRect(intersect.Left, intersect.Bottom, intersect.Right, intersect.Top)
  End Function

  ''' <summary>
  ''' Checks the corners at elements (0,1) and (2,3) of one rectangle against the other, first small
  ''' inside big and then the reverse, so argument order does not matter. RectangleF.Contains treats
  ''' the right and far edges as outside. A corner lying exactly on those edges therefore does not
  ''' count as contained.
  ''' </summary>
  <Description("Return true if the small rectangle is fully contained inside big rectangle (or viceversa)"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectContained(ByVal BigRect() As Double, ByVal SmallRect() As Double) As Boolean
    Dim result As Boolean
    Dim Width1 As Double = RectWidth(BigRect)
    Dim Height1 As Double = RectHeight(BigRect)
    Dim Width2 As Double = RectWidth(SmallRect)
    Dim Height2 As Double = RectHeight(SmallRect)
    If RectContainPoint(BigRect, SmallRect(0), SmallRect(1)) And RectContainPoint(BigRect, SmallRect(2), SmallRect(3)) Then
      result = True
    Else
      If RectContainPoint(SmallRect, BigRect(0), BigRect(1)) And RectContainPoint(SmallRect, BigRect(2), BigRect(3)) Then
        result = True
      Else

      End If
    End If
    Return result
  End Function

  ''' <summary>
  ''' The rectangle is rebuilt from element 0 and 1 plus its width and height. Contains accepts X
  ''' from Left up to, but not including, Left plus Width, and Y in the same way.
  ''' </summary>
  <Description("Return true if the point is contained inside the rectangle"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectContainPoint(ByVal Rect() As Double, ByVal X As Double, ByVal Y As Double) As Boolean
    Dim result As Boolean
    Dim Width1 As Double = RectWidth(Rect)
    Dim Height1 As Double = RectHeight(Rect)
    Dim rect1r As New RectangleF(Rect(0), Rect(1), Width1, Height1)
    If rect1r.Contains(X, Y) Then
      result = True
    Else

    End If
    Return result

  End Function

  ''' <summary>
  ''' RectangleF.Union gives the smallest rectangle covering both inputs. Its edges go through
  ''' NewRect in the same Left, Bottom, Right, Top order as RectIntersectGetRect.
  ''' </summary>
  <Description("Return a minimum rectangle fully containing the given rectangles as input"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectUnion(ByVal Rect1() As Double, ByVal Rect2() As Double) As Double()
    Dim Width1 As Double = RectWidth(Rect1)
    Dim Height1 As Double = RectHeight(Rect1)
    Dim Width2 As Double = RectWidth(Rect2)
    Dim Height2 As Double = RectHeight(Rect2)
    Dim Rect As New RectangleF(Rect1(0), Rect1(1), Width1, Height1)
    Dim rect2r As New RectangleF(Rect2(0), Rect2(1), Width2, Height2)
    Dim union As RectangleF = RectangleF.Union(Rect, rect2r)
    Return NewRect(union.Left, union.Bottom, union.Right, union.Top)
  End Function

  ''' <summary>
  ''' RectangleF.Inflate moves every side outward by the given amounts, so the width grows by twice
  ''' dWidth. For example, a width of 4 inflated by 1 becomes 6, with Left one unit smaller.
  ''' Negative amounts shrink the rectangle.
  ''' </summary>
  <Description("Return a rectangle inflated by a given dWidth and dHeight mantaining its center"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectInflate(ByVal Rect() As Double, ByVal dWidth As Double, ByVal dHeight As Double) As Double()
    Dim Width As Double = RectWidth(Rect)
    Dim Height As Double = RectHeight(Rect)
    Dim Rr As New RectangleF(Rect(0), Rect(1), Width, Height)
    Rr.Inflate(dWidth, dHeight)
    Return NewRect(Rr.Left, Rr.Bottom, Rr.Right, Rr.Top)
  End Function

  ''' <summary>
  ''' Width and height are computed only to trigger the length check. The vector passed in is
  ''' changed in place and returned, so the caller's array also moves. For example, (0,0,2,2) moved
  ''' by (1,-1) becomes (1,-1,3,1).
  ''' </summary>
  <Description("Return a rectangle moved by a given vector"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectMove(ByVal Rect() As Double, ByVal DeltaX As Double, ByVal DeltaY As Double) As Double()
    Dim Width As Double = RectWidth(Rect)
    Dim Height As Double = RectHeight(Rect)
    Rect(0) += DeltaX
    Rect(1) += DeltaY
    Rect(2) += DeltaX
    Rect(3) += DeltaY
    Return Rect
  End Function


  ''' <summary>
  ''' Starts from inverted extremes so that the first point overwrites all four bounds. Points are
  ''' read pairwise as X then Y. Element 0 ends as the minimum X, 1 as the minimum Y, 2 as the
  ''' maximum X and 3 as the maximum Y. For example, (1,5, 3,2) gives (1,2,3,5).
  ''' </summary>
  <Description("Return a rectangle containing all points in a vector of 2D points"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectBoundForPoints(ByVal pointsXY() As Double) As Double()
    Dim Rect() As Double = NewRect(Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue)
    ' Empty or odd-length input is rejected before the loop, so the inverted starting bounds are
    ' never returned.
    If pointsXY.Length = 0 Then Throw New Exception("point array is empty")
    If pointsXY.Length Mod 2 <> 0 Then Throw New Exception("point array must be in the format (X1,Y1,X2,Y2,....,Xn,Yn)")
    Dim X, Y As Double
    Dim i, len As Integer
    len = pointsXY.Length \ 2
    For i = 0 To len * 2 - 1 Step 2
      X = pointsXY(i)
      Y = pointsXY(i + 1)
      If X < Rect(0) Then Rect(0) = X
      If X > Rect(2) Then Rect(2) = X
      If Y < Rect(1) Then Rect(1) = Y
      If Y > Rect(3) Then Rect(3) = Y
    Next
    Return Rect
  End Function

  ''' <summary>
  ''' Half-extents of the rotated box are W/2·|cos|+H/2·|sin| horizontally and H/2·|cos|+W/2·|sin|
  ''' vertically, laid out around the center. At angle 0 this is Xc±W/2 and Yc±H/2. At an angle
  ''' whose sine is ±1 the two extents swap. The absolute values keep the box the same for mirrored
  ''' angles.
  ''' </summary>
  <Description("Create a rectangle bound for a rotated rectangle by center and Width/Height"), Category("Math/Rectangle"), LicenseLevelAttribute(3)> _
  Public Overloads Shared Function RectBoundForRotHW(ByVal Xc As Double, ByVal Yc As Double, _
  ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double) As Double()
    Dim Rect() As Double = EmptyListDbl(4)
    Rect(0) = Xc - (Height / 2 * Abs(Sin(Angle)) + Width / 2 * Abs(Cos(Angle)))
    Rect(1) = Yc - (Height / 2 * Abs(Cos(Angle)) + Width / 2 * Abs(Sin(Angle)))
    Rect(2) = Xc + (Height / 2 * Abs(Sin(Angle)) + Width / 2 * Abs(Cos(Angle)))
    Rect(3) = Yc + (Height / 2 * Abs(Cos(Angle)) + Width / 2 * Abs(Sin(Angle)))
    Return Rect
  End Function



#End Region

#Region "ToString Conversion"

  ''' <summary>
  ''' Delegates to FMValue.ValueAsString with fixed arguments and the "INV" culture string, so the
  ''' text does not depend on the user's culture.
  ''' </summary>
  <Description("Returns a string representation of the generic value entity (including list and structures)"), Category("Conversion/ToString"), LicenseLevelAttribute(1)> _
  Public Overloads Shared Function ToString(ByVal value As FMValue) As String
    Return value.ValueAsString(False, False, 1024, "INV")
  End Function

  ''' <summary>
  ''' Same conversion as ToString but passes True as the second flag, 4096 instead of 1024, and the
  ''' caller's culture string.
  ''' </summary>
  <Description("Returns a string representation of the generic value entity using the specified culture"), Category("Conversion/ToString"), LicenseLevelAttribute(2)> _
  Public Overloads Shared Function ToUIString(ByVal value As FMValue, ByVal Culture As String) As String
    Return value.ValueAsString(False, True, 4096, Culture)
  End Function


  ''' <summary>
  ''' Shapes the value into rows of cells. A base value gives one row with one cell. A structure
  ''' gives one row holding its field values. A list gives one row per element, following the same
  ''' rules for each element. An empty structure or list returns an array with no rows. Nested lists
  ''' and any other kinds of value throw.
  ''' </summary>
  <Description("Returns a string table representation of the generic value entity (including list and structures)"), Category("Conversion/ToString"), LicenseLevelAttribute(2)> _
  Public Overloads Shared Function ToStringTable(ByVal value As FMValue) As String()()
    Dim st(-1)() As String
    If value.IsBaseType Then
      ReDim Preserve st(0)
      ReDim Preserve st(0)(0)
      st(0)(0) = value.ValueAsString()

    ElseIf value.IsStructureType Then
      If value.Structure.FieldCount <= 0 Then Return st
      ReDim Preserve st(0)
      ReDim Preserve st(0)(value.Structure.FieldCount - 1)
      ' The row allocated just above is replaced by the array returned here, so the row length is
      ' whatever ValuesAsStringArray returns.
      st(0) = value.Structure.ValuesAsStringArray(False)

    ElseIf value.IsListType Then
      If value.List.Count <= 0 Then Return st
      ' Inside the loop, ReDim Preserve resizes the outer array to i+1 each time. When the loop
      ' ends, the outer array has exactly one row per list element.
      ReDim Preserve st(value.List.Count - 1)

      Dim i As Integer = 0
      For Each vSub As FMValue In value.List.AllValues
        If vSub.IsBaseType Then
          ReDim Preserve st(i)
          ReDim Preserve st(i)(0)
          st(i)(0) = vSub.ValueAsString()

        ElseIf vSub.IsStructureType Then
          ReDim Preserve st(i)
          ReDim Preserve st(i)(vSub.Structure.FieldCount - 1)
          st(i) = vSub.Structure.ValuesAsStringArray(False)

        ElseIf vSub.IsListType Then
          Throw New Exception("Cannot serialize to string table list of lists")

        Else
          Throw New Exception("This value contains list elements not serializable to string table")
        End If
        i += 1
      Next
    Else
      Throw New Exception("This value is not serializable to string table")
    End If
    Return st
  End Function


  ' Date

  <Description("Returns a string representing the date using current culture info"), Category("Conversion/ToString"), _
                                                                LicenseLevelAttribute(2)> _
  Public Shared Function DateToStr(ByVal value As Date) As String
    ' For a Date, comparison with Nothing tests for the default value, so an unset date renders as
    ' an empty string instead of a formatted minimum date.
    If value = Nothing Then
      Return ""
    Else
      Return value.ToString()
    End If

  End Function

  <Description("Returns a string representing the date (long format)"), Category("Conversion/ToString"), _
                                                                LicenseLevelAttribute(2)> _
  Public Shared Function DateToStrLong(ByVal value As Date) As String
    If value = Nothing Then
      Return ""
    Else
      Return value.ToLongDateString()
    End If

  End Function

  <Description("Returns a string representing the date (short format)"), Category("Conversion/ToString"), _
                                                                LicenseLevelAttribute(2)> _
  Public Shared Function DateToStrShort(ByVal value As Date) As String
    If value = Nothing Then
      Return ""
    Else
      Return value.ToShortDateString()
    End If

  End Function

  ''' <summary>
  ''' The "00" format pads each part to at least two digits and never truncates, so the year keeps
  ''' all of its digits. The default date gives a fixed all-zero placeholder.
  ''' </summary>
  <Description("Returns a string timestamp representing the date in the format YYMMDDHHMMSS"), Category("Conversion/ToString"), _
                                                                LicenseLevelAttribute(2)> _
  Public Shared Function DateToStrTimestamp(ByVal value As Date) As String
    If value = Nothing Then
      Return "000000000000"
    Else
      Dim t As String = value.Year.ToString("00") + value.Month.ToString("00") + value.Day.ToString("00") + _
        value.Hour.ToString("00") + value.Minute.ToString("00") + value.Second.ToString("00")
      Return t
    End If

  End Function

  ' Numeric
  <Description("Returns a string representing the decimal value"), Category("Conversion/ToString"), _
  LicenseLevelAttribute(1)> _
  Public Shared Function DblToStr(ByVal value As Double) As String
    Return VBNetUtility.CSafeStr(value)
  End Function

  <Description("Returns a string representing the integer value"), Category("Conversion/ToString"), _
          LicenseLevelAttribute(1)> _
  Public Shared Function IntToStr(ByVal value As Integer) As String
    ' The Integer is converted to String implicitly. Boolean values in BoolToStr convert the same
    ' way to "True" or "False".
    Return value
  End Function

  '' Boolean
  <Description("Returns a string representing the boolean value"), Category("Conversion/ToString"), _
    LicenseLevelAttribute(2)> _
  Public Shared Function BoolToStr(ByVal value As Boolean) As String
    Return value
  End Function


  ' List
  <Description("Render a list of string into a single string with the given separator"), Category("Conversion/ToString"), _
        LicenseLevelAttribute(2)> _
  Public Overloads Shared Function StrListToStr(ByVal StrList() As String, ByVal Separator As String) As String
    ' Each item is followed by the separator, and the trailing separator is then cut off. For
    ' example, ("a","b") with "," builds "a,b," and returns "a,b". An empty array returns ""
    ' before the cut could go negative.
    Dim result As String = ""
    If (StrList.Length <= 0) Then
      Return result
    End If
    Dim i As Integer
    For i = 0 To UBound(StrList)
      result += StrList(i) & Separator
    Next
    Return result.Substring(0, result.Length - Separator.Length)

  End Function

  ''' <summary>
  ''' Rows are joined with StrListToStr and then with RowSep. For example, (("a","b"),("c")) with
  ''' "," and ";" gives "a,b;c". An empty row contributes an empty segment between two row
  ''' separators.
  ''' </summary>
  <Description("Render a table of string into a single string with the given row and col separators"), Category("Conversion/ToString"),
         LicenseLevelAttribute(2)>
  Public Overloads Shared Function StrTableToStr(ByVal StrTable()() As String, ByVal ColSep As String, ByVal RowSep As String) As String
    Dim result As String = ""
    If (StrTable.Length <= 0) Then
      Return result
    End If
    Dim i As Integer
    For i = 0 To StrTable.GetUpperBound(0)
      result += StrListToStr(StrTable(i), ColSep) & RowSep
    Next
    Return result.Substring(0, result.Length - RowSep.Length)

  End Function

  ''' <summary>
  ''' Each number is formatted with FormatDbl, which takes the format first and the value second.
  ''' The joining and trimming work as in StrListToStr.
  ''' </summary>
  <Description("Render a list of doubles into a single string with the given separator and format"), Category("Conversion/ToString"), _
        LicenseLevelAttribute(2)> _
  Public Overloads Shared Function NumListToStr(ByVal DblList() As Double, ByVal Format As String, ByVal Separator As String) As String
    Dim result As String = ""
    If (DblList.Length <= 0) Then
      Return result
    End If
    Dim i As Integer
    For i = 0 To UBound(DblList)
      result += FormatDbl(Format, DblList(i)) & Separator
    Next
    Return result.Substring(0, result.Length - Separator.Length)

  End Function

  <Description("Render a list of string into a single string with the given separator"), Category("Conversion/ToString"), _
        LicenseLevelAttribute(2)> _
  Public Overloads Shared Function ListToStr(ByVal list As FMValue, ByVal Separator As String) As String
    Dim result As String = ""
    If list Is Nothing Then Throw New Exception("list value is nothing")
    ' The Select Case acts as a type guard: the _LIST case does nothing and lets execution
    ' continue, and every other subtype throws.
    Select Case list.SubType
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._LIST
      Case Else
        Throw New Exception("list value is not of list type")
    End Select
    If list.List.Count <= 0 Then
      Return result
    End If
    ' Uses each element's own ToString, not the Shared ToString above, so nested values render the
    ' way FMValue defines.
    For Each sValue As FMValue In list.List.AllValues
      Result += sValue.ToString & Separator
    Next
    Return result.Substring(0, result.Length - Separator.Length)
  End Function

  <Description("Convert an rtf fragment into a string containing only displayable text"), Category("Conversion/ToString"), _
       LicenseLevelAttribute(2)> _
Public Shared Function RtfToStr(ByVal rtf As String) As String
    Dim result As String = rtf
    Using rtfBox As New RichTextBox
      Try
        rtfBox.Rtf = rtf
        result = rtfBox.Text
      Catch ex As Exception
      End Try
    End Using

  Return result
End Function


#End Region

#Region "Date conversions"

  <Description("Returns a string representing the date using a VB6 format template (ie. dddd, MMM d yyyy hh:mm:ss tt), or EPOCH/JEPOCH for unix format"), Category("Conversion/ToString"), _
                                            LicenseLevelAttribute(2)> _
  Public Shared Function FormatDate(ByVal value As Date, ByVal format As String) As String

    If value = Nothing Then
      Return ""
    End If

    ' EPOCH and UNIX return whole seconds, and JEPOCH returns milliseconds, measured from the
    ' epoch date built in each branch. DateTime subtraction ignores Kind, so no time-zone
    ' conversion happens. CLng rounds any fractional part. Any other string is treated as a Visual
    ' Basic Format template.
    Select Case format.ToUpperInvariant
      Case "EPOCH", "UNIX"
        Dim epoch As New Date(1970, 1, 1, 0, 0, 0)
        Return (CLng((value - epoch).TotalSeconds)).ToString
      Case "JEPOCH"
        Dim epoch As New Date(1970, 1, 1, 0, 0, 0)
        Return (CLng((value - epoch).TotalMilliseconds)).ToString
      Case Else
        Return Strings.Format(value, format)
    End Select



  End Function

  ''' <summary>
  ''' Uses .NET format strings, with the culture resolved from its name by
  ''' VBNetUtility.GetCultureInfo. The default date returns "" as in FormatDate.
  ''' </summary>
  <Description("Returns a string representing the date using .Net format template and culture info (ie. dddd, MMM d yyyy hh:mm:ss tt' and 'IT' see .NET format syntax)"), Category("String/Formatting"), _
          LicenseLevelAttribute(2)> _
  Public Shared Function FormatDateEx(ByVal Value As Date, ByVal format As String, ByVal Culture As String) As String
    If Value = Nothing Then
      Return ""
    End If
    Dim provider As System.IFormatProvider
    provider = VBNetUtility.GetCultureInfo(Culture)
    Return Value.ToString(format, provider)
  End Function

#End Region

#Region "FromString Conversion"
  <Description("Convert a String to Integer"), Category("Conversion/FromString"), _
    LicenseLevelAttribute(1)> _
  Public Shared Function StrToInt(ByVal text As String) As Integer
    ' Empty text returns Nothing, which becomes 0 for an Integer. The word lists map to 1, and to
    ' False, which converts to 0. Anything else goes to Integer.Parse, which throws on text that
    ' is not numeric.
    If text = "" Then Return Nothing
    Select Case text.ToLowerInvariant
      Case "true", "vero", "ok"
        Return 1
      Case "false", "falso", "fail"
        Return False
      Case Else
        Return Integer.Parse(text)
    End Select
  End Function

  <Description("Convert a String to Double"), Category("Conversion/FromString"), _
        LicenseLevelAttribute(1)> _
  Public Shared Function StrToDbl(ByVal text As String) As Double

    ' The en-US provider is kept in a Static local and created on the first call only. Commas are
    ' turned into dots before parsing, so "1,5" reads as 1.5. Input therefore must not contain
    ' thousands separators.
    If text = "" Then Return Nothing
    Static internalProvider As System.IFormatProvider
    If internalProvider Is Nothing Then internalProvider = New Globalization.CultureInfo("en-us")

    Return Double.Parse(text.Replace(",", "."), internalProvider)
  End Function

  <Description("Convert a String to Date"), Category("Conversion/FromString"), _
          LicenseLevelAttribute(2)> _
  Public Shared Function StrToDate(ByVal text As String) As DateTime
    ' Date.Parse uses the current culture, so the same text can give different dates on different
    ' machines. StrToDateEx avoids this.
    Return Date.Parse(text)
  End Function

  <Description("Convert a String to Date using template like 'dd/MM/yyyy h:mm:ss tt'. (use ; to specify multiple templates)"), Category("Conversion/FromString"), _
            LicenseLevelAttribute(2)> _
  Public Shared Function StrToDateEx(ByVal template As String, ByVal text As String) As DateTime
    ' Splitting on ";" lets ParseExact try several templates. For example, "dd/MM/yyyy;yyyy-MM-dd"
    ' accepts either form. Parsing uses the invariant culture, tolerates surrounding and inner
    ' whitespace, and treats the result as local time. Text that matches no template throws.
    Dim secondTemplates() As String = template.Split(";")
    Return Date.ParseExact(text, secondTemplates, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowInnerWhite Or Globalization.DateTimeStyles.AllowLeadingWhite Or Globalization.DateTimeStyles.AllowTrailingWhite Or Globalization.DateTimeStyles.AssumeLocal)

  End Function

  <Description("Convert a String to Boolean"), Category("Conversion/FromString"), _
     LicenseLevelAttribute(1)> _
  Public Shared Function StrToBool(ByVal text As String) As Boolean
    ' Recognized words, including "-1" for Visual Basic's True, are matched first. Any other text
    ' falls through to Boolean.Parse, which accepts only true or false in any letter case and
    ' throws otherwise.
    Dim booleanText As String = text.ToLowerInvariant
    Select Case booleanText
      Case "", "0", "no", "false", "falso"
        Return False
      Case "-1", "1", "x", "yes", "si", "true", "vero"
        Return True
      Case Else
        Return Boolean.Parse(text)
    End Select
  End Function


  <Description("Convert a String into a char array"), Category("Conversion/FromString"), _
        LicenseLevelAttribute(2)> _
  Public Shared Function StrToCharArray(ByVal text As String) As String()
    ' Each character becomes its own one-character string. Empty text returns a zero-length array,
    ' not Nothing.
    Dim result(-1) As String
    If text = "" Then Return result
    ReDim result(text.Length - 1)
    Dim i As Integer

    For i = 0 To text.Length - 1
      result(i) = text(i)
    Next
    Return result
  End Function

  <Description("Convert a String into an ascii array"), Category("Conversion/FromString"), _
      LicenseLevelAttribute(2)> _
  Public Shared Function StrToAsciiArray(ByVal text As String) As Integer()
    ' Each character is passed through Ascii, one entry per character, in the same layout as
    ' StrToCharArray.
    Dim result(-1) As Integer
    If text = "" Then Return result
    ReDim result(text.Length - 1)
    Dim i As Integer

    For i = 0 To text.Length - 1
      result(i) = Ascii(text(i))
    Next
    Return result
  End Function
#End Region

#Region "TryCast conversions"

  <Description("Convert any variable type to integer"), Category("Conversion/Casting"), _
      LicenseLevelAttribute(1)> _
  Public Shared Function SafeInt(ByVal val As FMValue) As Integer
    ' Nothing returns 0, the Integer default, and an empty value returns 0. A base value goes
    ' through CSafeDbl and then Int, which floors, so -2.5 becomes -3. A list yields -1 when
    ' empty; otherwise it is converted through its last element, recursively. A structure yields
    ' the first non-zero conversion among its fields, in AllFieldNames order, or 0. Any other
    ' subtype gives 0.
    If val Is Nothing Then Return Nothing
    If val.IsEmpty Then Return 0
    Select Case val.SubType
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._BASE
        Return Int(VBNetUtility.CSafeDbl(val.Base.UntypedGet))
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._LIST
        If val.List.Count = 0 Then Return -1
        Return SafeInt(val.List(val.List.Count - 1))
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._STRUCTURE
        Dim x As Integer
        For Each name As String In val.Structure.AllFieldNames()
          x = SafeInt(val.Structure.FieldValue(name))
          If x <> 0 Then Return x
        Next
        Return 0
    End Select
    Return 0
  End Function

  <Description("Convert any variable type to double"), Category("Conversion/Casting"), _
          LicenseLevelAttribute(1)> _
  Public Shared Function SafeDbl(ByVal val As FMValue) As Double
    ' Follows the same rules as SafeInt without flooring. An empty list gives -1, a list uses its
    ' last element, and a structure uses its first non-zero field.
    If val Is Nothing Then Return Nothing
    If val.IsEmpty Then Return 0
    Select Case val.SubType
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._BASE
        Return VBNetUtility.CSafeDbl(val.Base.UntypedGet)
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._LIST
        If val.List.Count = 0 Then Return -1
        Return SafeDbl(val.List(val.List.Count - 1))
      Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE._STRUCTURE
        Dim x As Double
        For Each name As String In val.Structure.AllFieldNames()
          x = SafeDbl(val.Structure.FieldValue(name))
          If x <> 0 Then Return x
        Next
        Return 0
    End Select
    Return 0
  End Function


#End Region

End Class
