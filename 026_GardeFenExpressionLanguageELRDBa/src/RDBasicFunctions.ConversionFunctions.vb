' Shared functions exposed by category to an expression language convert its values between types,
' character codes, units of measure, angles and dates. Each one is stateless and independent of
' the others, so they can be called in any order. SafeStr and SafeBool reduce an FMValue of any
' shape, whether scalar, list or structure, to one plain value by recursing into its elements. The
' unit and date functions pick their behaviour from short text codes and throw an Exception on an
' unknown code. Because of Option Compare Text, string equality and Select Case on strings in this
' file ignore case.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility

Partial Public Class RDBasicFunctions

#Region "Conversion/Casting"

    <Description("Convert any variable type to string, empty values are converted into empty strings")>
    <Category("Conversion/Casting")>
    <LicenseLevel(1)>
    Public Shared Function SafeStr(ByVal val As FMValue) As String
        ' Scalars convert directly. Lists and structures return the first element or field, in
        ' enumeration order, whose own SafeStr is non-empty, so nested containers are searched
        ' depth-first.
        Dim strX As String
        Dim valX As FMValue
        If val Is Nothing Then
            Return ""
        End If
        ' An empty value yields "" before its sub-type is examined, so an empty list or structure
        ' never reaches the loops below.
        If val.IsEmpty Then
            Return ""
        End If
        Select Case val.SubType
            ' Scalar values
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Scalar
                Return VBNetUtility.CSafeStr(val.Base.UntypedGet())
                ' List
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.List
                ' Recursing means a list of lists is flattened. For example, a list holding an
                ' empty element and then "x" returns "x".
                For Each valX In val.List.AllValues
                    strX = SafeStr(valX)
                    If strX <> "" Then
                        Return strX
                    End If
                Next
                Return ""
                ' Structure
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Structure
                For Each item As String In val.Structure.AllFieldNames
                    strX = SafeStr(val.Structure.FieldValue(item))
                    If strX <> "" Then
                        Return strX
                    End If
                Next
                Return ""
        End Select
        ' Reached only for a sub-type that none of the cases above handles, which also gives "".
        Return ""
    End Function

    <Description("Convert any variable type to boolean")>
    <Category("Conversion/Casting")>
    <LicenseLevel(1)>
    Public Shared Function SafeBool(ByVal val As FMValue) As Boolean
        ' Lists and structures are reduced differently. A list takes the value of its last element
        ' only, while a structure is True if any field converts to True.
        Dim boolX As Boolean
        If val Is Nothing Then
            Return False
        End If
        If val.IsEmpty Then
            Return False
        End If
        Select Case val.SubType
            ' Scalar values
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Scalar
                Return VBNetUtility.CSafeBool(val.Base.UntypedGet())
                ' List
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.List
                If val.List.Count = 0 Then
                    Return False
                Else
                    ' Only the final element counts. For example, a list of True then False
                    ' returns False.
                    Return SafeBool(val.List(val.List.Count - 1))
                End If
                ' Structure
            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.Structure
                ' The loop stops at the first field that is True. Returning False after the loop
                ' means every field converted to False.
                For Each item As String In val.Structure.AllFieldNames
                    boolX = SafeBool(val.Structure.FieldValue(item))
                    If boolX Then
                        Return boolX
                    End If
                Next
                Return False
        End Select
        Return False
    End Function


#End Region

#Region "Conversion/Characters"

    <Description("Convert a Unicode value to char")>
    <Category("Conversion/Characters")>
    <LicenseLevel(2)>
    Public Shared Function UnicodeToChar(ByVal value As Integer) As String
        ' Convert.ToChar throws OverflowException outside 0 to 65535. The Char result is widened
        ' to a one-character String on return.
        Return Convert.ToChar(value)
    End Function

    <Description("Convert a char to Unicode value")>
    <Category("Conversion/Characters")>
    <LicenseLevel(2)>
    Public Shared Function CharToUnicode(ByVal c As String) As Integer
        ' Returns the UTF-16 code unit of the first character only, so a character outside the
        ' Basic Multilingual Plane gives its high surrogate. An empty string gives 0.
        Dim chars() As Char = c.ToCharArray()
        If chars.Length > 0 Then
            Return Convert.ToInt32(chars(0))
        Else
            Return 0
        End If
    End Function

    <Description("Convert a char to ascii number")>
    <Category("Conversion/Characters")>
    <LicenseLevel(2)>
    Public Shared Function Ascii(ByVal c As String) As Integer
        ' Under VB string comparison, Nothing equals "", so a Nothing argument also returns 0
        ' rather than failing on ToCharArray.
        If c = "" Then
            Return 0
        Else
            ' Asc, unlike AscW, uses the current code page. Characters above 127 can therefore
            ' give a different number than CharToUnicode does for the same input.
            Return Asc(New String(c.ToCharArray(0, 1)))
        End If
    End Function

    <Description("Convert an ascii number to char")>
    <Category("Conversion/Characters")>
    <LicenseLevel(2)>
    Public Shared Function [Char](ByVal ascii As Integer) As String
        ' Code 0 is treated as "no character" and returns an empty string rather than a string
        ' holding a null character.
        If ascii = 0 Then
            Return ""
        End If
        Return ChrW(ascii).ToString()
    End Function

    <Description("Convert an index number to the corresponding alpha caracter (1=A 2=B ....)")>
    <Category("Conversion/Characters")>
    <LicenseLevel(2)>
    Public Shared Function Alpha(ByVal index As Integer) As String
        ' The letter is Asc("A") = 65 plus index minus 1, so index 3 gives 67, which is "C".
        ' Indexes past 26 continue into the characters that follow "Z" in the code page.
        Return Chr(Asc("A") + index - 1).ToString
    End Function

#End Region

#Region "Conversion/Length"

    <Description("Convert from millimeter to inch")>
    <Category("Conversion/Length")>
    <LicenseLevel(1)>
    Public Shared Function MillimeterToInch(ByVal value As Double) As Double
        ' The factor is 1/25.4 rounded to six significant digits, so 100 mm gives 3.93701.
        Return value * 0.0393701
    End Function
    <Description("*Convert from feet to millimeter")>
    <Category("Conversion/Length")>
    <LicenseLevel(1)>
    Public Shared Function FeetToMillimeter(ByVal value As Double) As Double
        Return value * 304.8
    End Function
    <Description("Convert from inch to millimeter")>
    <Category("Conversion/Length")>
    <LicenseLevel(1)>
    Public Shared Function InchToMillimeter(ByVal value As Double) As Double
        Return value * 25.4
    End Function

    <Description("Convert value between generic units (mass, lenght, angle)")>
    <Category("Conversion/Length")>
    <LicenseLevel(2)>
    Public Shared Function ConvertValue(ByVal value As Double, ByVal SourceUOM As String, ByVal TargetUOM As String) As Double
        ' Each unit maps to a factor relative to a base of its own kind: millimetres for length,
        ' radians for angle and grams for mass. "n" and "" keep the value unchanged.
        Dim factorFrom As Double = 1.0
        Dim factorTo As Double = 1.0

        Select SourceUOM.ToLowerInvariant
            Case "km"
                ' factorFrom turns the source unit into the base. For example, 1 km is 1000000 mm.
                factorFrom = 1000000.0
            Case "m"
                factorFrom = 1000.0
            Case "dm"
                factorFrom = 100.0
            Case "cm"
                factorFrom = 10.0
            Case "mm"
                factorFrom = 1.0
            Case "nm"
                factorFrom = 0.000001
            Case "ft"
                factorFrom = 304.8
            Case "in"
                factorFrom = 25.4
            Case "°", "deg"
                factorFrom = 0.017453292519943295
            Case "rad"
                factorFrom = 1.0
            Case "ton"
                factorFrom = 1000000
            Case "kg"
                factorFrom = 1000.0
            Case "g", "gr"
                factorFrom = 1.0
            Case "mg"
                factorFrom = 0.001
            Case "pd", "lib"
                factorFrom = 453.592
            Case "oz"
                factorFrom = 28.3495
            Case "n", ""
                factorFrom = 1.0
            Case Else
                Throw New Exception("Unknown FROM unit of measure: " & SourceUOM)
        End Select

        ' factorTo is the reciprocal of the matching factorFrom, turning the base into the target
        ' unit.
        Select Case TargetUOM.ToLowerInvariant
            Case "km"
                factorTo = 0.000001
            Case "m"
                factorTo = 0.001
            Case "dm"
                factorTo = 0.01
            Case "cm"
                factorTo = 0.1
            Case "mm"
                factorTo = 1.0
            Case "nm"
                factorTo = 1000000.0
            Case "ft"
                factorTo = 0.0032808398950131233
            Case "in"
                factorTo = 0.03937007874015748
            Case "°", "deg"
                factorTo = 57.29577951308232
            Case "rad"
                factorTo = 1.0
            Case "ton"
                factorTo = 0.000001
            Case "kg"
                factorTo = 0.001
            Case "g", "gr"
                factorTo = 1.0
            Case "mg"
                factorTo = 1000.0
            Case "pd", "lib"
                factorTo = 0.0022046244201837776
            Case "oz"
                factorTo = 0.03527399072294044
            Case "n", ""
                factorTo = 1.0
            Case Else
                Throw New Exception("Unknown TO unit of measure: " & TargetUOM)
        End Select
        ' Worked example for 2 ft to in: 2 × 304.8 = 609.6 mm, then 609.6 × 0.0393700787… = 24.
        ' The two lookups do not check that both units belong to the same kind, so the product of
        ' any two known factors is returned.
        Return value * factorFrom * factorTo
    End Function

    <Description("Measure lenght of a text in pixels depending on font and size (em)")>
    <Category("Conversion/Length")>
    <LicenseLevel(2)>
    Public Shared Function MeasureString(ByVal text As String, ByVal fontFamily As String, ByVal emSize As Double, ByVal options As String) As Integer
        ' An unknown family name makes the FontFamily constructor throw ArgumentException. The
        ' emSize is in points, the Font constructor's default unit.
        Dim myFont As New FontFamily(fontFamily)
        Dim myFontStyle As New Font(myFont, CSng(emSize))
        Dim size1 As System.Drawing.SizeF
        ' The 1×1 bitmap exists only to supply a Graphics object. MeasureString needs one but
        ' draws nothing.
        Using fakeImage As Image = New Bitmap(1, 1)
            Using graph As Graphics = Graphics.FromImage(fakeImage)
                ' With PageUnit set to Pixel, the width comes back in pixels at the bitmap's
                ' resolution.
                graph.PageUnit = GraphicsUnit.Pixel
                size1 = graph.MeasureString(text, myFontStyle)
            End Using
        End Using
        myFontStyle.Dispose()
        myFont.Dispose()
        ' CInt rounds the fractional width to the nearest integer, with halves going to the even
        ' integer.
        Return CInt(size1.Width)
    End Function
#End Region

#Region "Conversion/Angle"

    <Description("convert from Radiant to Degree [0..360]")>
    <Category("Conversion/Angle")>
    <LicenseLevel(1)>
    Public Shared Function RadToDeg(ByVal value As Double) As Double
        ' The value is scaled by 360/(2π) and then rounded to MAX_DIGITS decimals, with no
        ' wrapping into a range. For example, 3π gives 540.
        Return Math.Round(value * 360 / (Math.PI * 2), MAX_DIGITS)
    End Function

    <Description("convert from Degree to Radiant [0..2*PI]")>
    <Category("Conversion/Angle")>
    <LicenseLevel(1)>
    Public Shared Function DegToRad(ByVal value As Double) As Double
        ' This is the inverse scaling, also rounded to MAX_DIGITS decimals, so 180 gives π rounded
        ' to that precision.
        Return Math.Round(value * (Math.PI * 2) / 360, MAX_DIGITS)
    End Function

#End Region

#Region "Conversion/Date"

    <Description("Returns the PC current date with optional timezone, use 'UTC' or  '+NN'")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Now(Optional timezone As String = "") As DateTime
        ' Only two forms produce a result: an empty string for local time, and "UTC" in any letter
        ' case. Every other argument throws, with a different message when it starts with a sign.
        If timezone = "" Then
            Return DateTime.Now
        Else
            If timezone.ToUpperInvariant = "UTC" Then
                Return DateTime.UtcNow
            Else
                If timezone.StartsWith("+") OrElse timezone.StartsWith("-") Then
                    Throw New Exception("Specific timezone not implemented yet, use UTC or empty for local time")
                Else
                    Throw New Exception("Valid arguments are: UTC, +/-NN, use empty for local time")
                End If
            End If
        End If
    End Function

    <Description("Returns the PC current date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Today() As DateTime
        ' Keeps only the date part. The round trip through ToShortDateString and CDate uses the
        ' current culture both ways and leaves the time at midnight.
        Dim dttmX As DateTime = DateTime.Now
        dttmX = dttmX.Date
        Return CDate(dttmX.ToShortDateString)
    End Function
    <Description("Extract the numeric Year from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Year(ByVal value As DateTime) As Integer
        Return value.Year
    End Function
    <Description("Extract the numeric Month from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Month(ByVal value As DateTime) As Integer
        Return value.Month
    End Function
    <Description("Extract the numeric Day from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Day(ByVal value As DateTime) As Integer
        Return value.Day
    End Function
    <Description("Extract the numeric Hour from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Hour(ByVal value As DateTime) As Integer
        Return value.Hour
    End Function
    <Description("Extract the numeric Minute from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Minute(ByVal value As DateTime) As Integer
        Return value.Minute
    End Function
    <Description("Extract the numeric Second from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function Second(ByVal value As DateTime) As Integer
        Return value.Second
    End Function
    <Description("Extract the day of week from date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function DayOfWeek(ByVal value As DateTime) As String
        ' Enum ToString gives the English member name, such as "Monday", whatever the current
        ' culture is.
        Return value.DayOfWeek.ToString
    End Function

    <Description("Extract the first calendar day of the given week of the year")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function FirstDayOfWeek(year As Integer, weekNumber As Integer, culture As String) As DateTime
        ' An empty culture name uses the thread's current culture. Otherwise CreateSpecificCulture
        ' throws CultureNotFoundException for a name it does not know.
        Dim currentCulture As System.Globalization.CultureInfo
        If culture = "" Then
            currentCulture = System.Globalization.CultureInfo.CurrentCulture
        Else
            currentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(culture)
        End If

        Dim calendar As System.Globalization.Calendar = currentCulture.Calendar
        ' The year is read in the culture's calendar, which need not be Gregorian.
        Dim value As New DateTime(year, 1, 1, calendar)
        ' Depending on the culture's CalendarWeekRule, Jan 1 can be numbered week 1 or the
        ' last week of the previous year, which is counted as week 0. The requested week is
        ' taken relative to that number.
        Dim firstWeek As Integer = calendar.GetWeekOfYear(value, currentCulture.DateTimeFormat.CalendarWeekRule, currentCulture.DateTimeFormat.FirstDayOfWeek)
        ' If Jan 1 is week 1, firstWeek stays 1 and week 3 adds 2 weeks to Jan 1. If Jan 1 reports
        ' a high week such as 52, firstWeek becomes 0 and week 3 adds 3 weeks.
        If firstWeek > 1 Then firstWeek = 0
        weekNumber -= firstWeek

        Dim first As DateTime = calendar.AddWeeks(value, weekNumber)
        Dim firstDay As System.DayOfWeek = currentCulture.DateTimeFormat.FirstDayOfWeek

        ' Steps back at most six days to the culture's first weekday, so the result can fall in
        ' the previous year for week 1.
        While first.DayOfWeek <> firstDay
            first = first.AddDays(-1)
        End While

        Return first
    End Function

    <Description("Extract the week number from the date")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function WeekOfYear(d As DateTime, culture As String) As Integer
        Dim currentCulture As System.Globalization.CultureInfo
        If culture = "" Then
            currentCulture = System.Globalization.CultureInfo.CurrentCulture
        Else
            currentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(culture)
        End If

        Dim calendar As System.Globalization.Calendar = currentCulture.Calendar
        ' The result depends on the culture's CalendarWeekRule and first weekday, so the same date
        ' can have different numbers under different cultures.
        Return calendar.GetWeekOfYear(d, currentCulture.DateTimeFormat.CalendarWeekRule, currentCulture.DateTimeFormat.FirstDayOfWeek)
    End Function

    <Description("Add increment to date (tip: DateIntervalType=year|month|day|hour|min|sec)")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function DateAdd(ByVal DateValue As DateTime, ByVal DateIntervalType As String, ByVal IncrementValue As Integer) As DateTime
        ' Matching ignores case. "m" means month while "mm" means minutes. AddMonths and AddYears
        ' clamp to the last valid day, so adding one month to the 31st can land on the 30th or
        ' earlier.
        Select Case DateIntervalType.ToLowerInvariant
            Case "month", "m"
                Return DateValue.AddMonths(IncrementValue)
            Case "year", "y"
                Return DateValue.AddYears(IncrementValue)
            Case "day", "d"
                Return DateValue.AddDays(IncrementValue)
            Case "hour", "h"
                Return DateValue.AddHours(IncrementValue)
            Case "min", "minute", "mm"
                Return DateValue.AddMinutes(IncrementValue)
            Case "sec", "second", "s", "ss"
                Return DateValue.AddSeconds(IncrementValue)
            Case Else
                Throw New Exception("Invalid DateIntervalType")
        End Select
    End Function

    <Description("Distance from two date returning the difference DV2 - DV1 (tip: DateIntervalType=age|year|month|day|hour|min|sec|msec)")>
    <Category("Conversion/Date")>
    <LicenseLevel(2)>
    Public Shared Function DateTimeSpan(ByVal DateValue1 As DateTime, ByVal DateValue2 As DateTime, ByVal DateIntervalType As String) As Integer
        Select Case DateIntervalType.ToLowerInvariant
            Case "month", "m"
                ' DateDiff counts boundaries crossed, not whole intervals elapsed. The last day of
                ' one year and the first day of the next give 1 for "year". The result is negative
                ' when DateValue2 is earlier.
                Return CInt(DateDiff(DateInterval.Month, DateValue1, DateValue2))
            Case "year", "y"
                Return CInt(DateDiff(DateInterval.Year, DateValue1, DateValue2))
            Case "day", "d"
                Return CInt(DateDiff(DateInterval.Day, DateValue1, DateValue2))
            Case "hour", "h"
                Return CInt(DateDiff(DateInterval.Hour, DateValue1, DateValue2))
            Case "min", "minute", "mm"
                Return CInt(DateDiff(DateInterval.Minute, DateValue1, DateValue2))
            Case "sec", "second", "s", "ss"
                Return CInt(DateDiff(DateInterval.Second, DateValue1, DateValue2))
            Case "msec", "ms"
                ' CInt throws OverflowException once the span exceeds Int32 milliseconds, about
                ' 24.8 days in either direction.
                Return CInt((DateValue2 - DateValue1).TotalMilliseconds)
            Case "age"
                ' Gives completed years. Example: DateValue1 in March of year Y and DateValue2 in
                ' February of Y+30 give 30 at first. DateValue2 minus 30 years is February of Y,
                ' which is earlier than DateValue1, so the result drops to 29.
                Dim age As Integer = DateValue2.Year - DateValue1.Year

                If DateValue1 > DateValue2.AddYears(-age) Then
                    age -= 1
                End If
                Return age
            Case Else
                Throw New Exception("Invalid DateIntervalType")
        End Select
    End Function

#End Region


End Class
