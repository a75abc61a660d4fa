' Supplies expression-language functions for date and time conversion, working-day arithmetic,
' unit-of-measure parsing and conversion, SQL literal building, string formatting and string
' comparison. The public shared functions carry Description, Category and LicenseLevel attributes
' that catalogue them, and each one maps its arguments straight to a result without touching the
' shared field. The private toJulian and fromJulian helpers back DateToJulian and JulianToDate.
' Several functions build on each other: TransformUOM uses ExtractUOM, IsSameString and ParseUOM,
' and StrEqualSql goes through QuoteSql and StrSql. Option Compare Text makes plain string
' equality and Select Case tests in this file case-insensitive.
Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GardeFen.ExpressionLanguage.ELRDSharedFunctions
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext
Imports System.Text
Imports System.Xml
Imports System.Linq

Partial Public Class RDBasicFunctions

#Region "DATE"

    'Global Helpers
    Private Shared e As IFormatProvider

#Region "JULIAN DATE"

#Region "NEW:fromJULIAN - converts julian date value to .Net Date variant"

    ''' <summary>
    ''' Turns a date and time into a Julian day number whose fractional part is the time of day.
    ''' January and February are counted as months 13 and 14 of the previous year, so that a leap
    ''' day falls at the end of the counting year. C is the Gregorian century correction.
    ''' </summary>
    Private Shared Function toJulian(ByVal dt As Date) As Double

        Dim JulianDateCalc As Double
        Dim DayAdd As Double
        Dim month As Double
        Dim year As Double
        Dim B As Double

        ' Fraction of the day from hours, minutes and seconds only, so milliseconds are dropped.
        ' For example, 12:00:00 gives 43200 / 86400 = 0.5.
        B = (dt.Hour * 60 * 60 + dt.Minute * 60 + dt.Second) / 86400
        DayAdd = dt.Day + B
        month = dt.Month
        year = dt.Year
        If month < 3 Then
            month += 12
            year -= 1
        End If

        Dim C As Double
        ' Example for year 1999: 2 - 19 + 4 = -13.
        C = 2 - Int(year / 100) + Int(year / 400)
        ' Worked example for 1 January 2000 12:00: month becomes 13 and year 1999.
        ' Int(1461*6715/4) = 2452653 and Int(153*14/5) = 428. The sum is 2452653 + 428 + 1.5 - 13
        ' - 1524.5 = 2451545.
        JulianDateCalc = Int((1461 * (year + 4716)) / 4) + Int((153 * (month + 1)) / 5) + DayAdd + C - 1524.5
        Return JulianDateCalc

    End Function

    ''' <summary>
    ''' Inverse of toJulian. It splits the value into a whole civil day and a time fraction, turns
    ''' the whole day into year, month and day with integer arithmetic, then adds the fraction back
    ''' as time of day. Julian days start at noon, which is why 0.5 is added before truncation.
    ''' </summary>
    Private Shared Function fromJulian(ByVal JDt As Double) As Date

        Dim day As Double
        Dim month As Double
        Dim year As Double
        Dim I As Double
        Dim J As Double
        Dim L As Double
        Dim N As Double
        Dim D As Double
        Dim B As Double

        Dim JD As Double
        JD = JDt
        ' L is the day number shifted so that it changes at midnight rather than at noon.
        L = Int(JD + 0.5)
        N = L + 68569
        J = Int(4 * N / 146097)
        N = N - (Int((146097 * J + 3) / 4))
        I = Int(4000 * (N + 1) / 1461001)
        N = N - Int(1461 * I / 4) + 31
        D = Int(80 * N / 2447)
        day = N - Int(2447 * D / 80)
        N = Int(D / 11)
        month = D + 2 - (12 * N)
        ' Trace for 2451545.0: N = 2520114 and J = 68, then N = 36465 and I = 99, then N = 337 and
        ' D = 11. That gives day = 1, month = 1 and year = 100*19 + 99 + 1 = 2000.
        year = 100 * (J - 49) + I + N
        ' Adds the time fraction back to the day. D keeps only the fractional part and B becomes
        ' the whole day. For 2451545.0, B is 1.5, so D is 0.5 and B is 1, which is 1 January at
        ' 12:00.
        B = day + JDt - L + 0.5
        D = B - Int(B)
        B = B - D

        Dim res As Date
        res = DateSerial(year, month, B)
        res = res.AddDays(D)
        Return res

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Parses hh:mm:ss text with TimeSpan.Parse and returns the whole span in the chosen unit,
    ''' including fractions. For example, "01:30:00" with "m" returns 90, and with "h" returns 1.5.
    ''' An unrecognised unit throws, and so does text that TimeSpan.Parse rejects.
    ''' </summary>
    <Description("Convert a time value expressed as string (hh:mm:ss) into numeric value (tip: TimeIntervalType=h|m|s)"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function TimeParse(ByVal TimeValue As String, ByVal TimeIntervalType As String) As Double
        Dim span As TimeSpan
        span = TimeSpan.Parse(TimeValue)
        Select Case TimeIntervalType.ToLowerInvariant()
            Case "hour", "h" : Return span.TotalHours
            Case "min", "minute", "mm", "m" : Return span.TotalMinutes
            Case "sec", "second", "s", "ss" : Return span.TotalSeconds
            Case Else : Throw New Exception("Invalid TimeIntervalType")
        End Select
    End Function

    ''' <summary>
    ''' Builds a TimeSpan from a number in the given unit, then fills a text template by plain
    ''' replacement. Only the hours, minutes and seconds components are used, not totals, so hours
    ''' wrap past a day: 25 hours gives "01:00:00". For example, 90 with "m" and the default
    ''' template gives "01:30:00".
    ''' </summary>
    <Description("Convert a time value expressed as numeric value into a formatted string(tip: TimeIntervalType=h|m|s TimeFormat=hh:mm:ss.f)"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function StrTime(ByVal TimeValue As Double, ByVal TimeIntervalType As String, ByVal TimeFormat As String) As String
        ' Under Option Compare Text a Nothing template also equals "", so it gets the default too.
        If TimeFormat = "" Then TimeFormat = "hh:mm:ss"
        Dim span As TimeSpan
        Select Case TimeIntervalType.ToLowerInvariant()
            Case "hour", "h" : span = TimeSpan.FromHours(TimeValue)
            Case "min", "minute", "mm", "m" : span = TimeSpan.FromMinutes(TimeValue)
            Case "sec", "second", "s", "ss" : span = TimeSpan.FromSeconds(TimeValue)
            Case Else : Throw New Exception("Invalid TimeIntervalType")
        End Select
        Dim Value As String
        Value = TimeFormat
        ' The order of replacement matters. "ff" is replaced before "f" so that a single f does
        ' not consume half of it. The digits inserted earlier cannot be matched by the later
        ' letter patterns. String.Replace is case-sensitive, so "HH" or "MM" are left untouched.
        Value = Value.Replace("hh", span.Hours.ToString("00"))
        Value = Value.Replace("mm", span.Minutes.ToString("00"))
        Value = Value.Replace("ss", span.Seconds.ToString("00"))
        ' Fractional seconds are truncated, not rounded. For 257 ms, "ff" becomes "25" and "f"
        ' becomes "2".
        Value = Value.Replace("ff", span.Milliseconds.ToString("000").Substring(0, 2))
        Value = Value.Replace("f", span.Milliseconds.ToString("000").Substring(0, 1))
        Return Value
    End Function

    ''' <summary>
    ''' The Date constructor throws ArgumentOutOfRangeException for impossible components, such as
    ''' month 13 or 30 February.
    ''' </summary>
    <Description("Create a date from integer day,month,year components"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function NewDate(ByVal Year As Integer, ByVal Month As Integer, ByVal Day As Integer) As Date
        Dim dt As New Date(Year, Month, Day)
        Return dt
    End Function

    <Description("Create a datetime from integer day,month,year components"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function NewDateTime(ByVal Year As Integer, ByVal Month As Integer, ByVal Day As Integer, _
                                       ByVal Hour As Integer, ByVal Min As Integer, ByVal Sec As Integer) As Date
        Dim dt As New Date(Year, Month, Day, Hour, Min, Sec)
        Return dt
    End Function

    ''' <summary>
    ''' Thin wrapper over toJulian. Together with JulianToDate it round-trips to whole seconds,
    ''' because toJulian ignores milliseconds.
    ''' </summary>
    <Description("Convert a date to julian standard date"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DateToJulian(ByVal DateValue As Date) As Double
        Return toJulian(DateValue)
    End Function

    <Description("Convert a julian standard date to date"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function JulianToDate(ByVal JulianDate As Double) As Date
        Return fromJulian(JulianDate)
    End Function

    ''' <summary>
    ''' Rebuilds the date from year, month and day only, so the time becomes midnight.
    ''' </summary>
    <Description("Filter a source date eliminating the time component, only year/month/day will be returned"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DateOnly(ByVal dt As Date) As Date
        Dim result As Date
        result = New Date(dt.Year, dt.Month, dt.Day)
        Return result
    End Function

    ''' <summary>
    ''' Moves DateValue forward for a positive WorkDays, or backward for a negative one, counting
    ''' only days that are neither weekend nor in Holidays. It works at midnight, so holiday dates
    ''' compare exactly, and it restores the original time of day at the end. Holidays may be
    ''' Nothing.
    ''' </summary>
    <Description("Add working days to date passing an holiday array as date[], saturdays and sundays are automatically skipped"), Category("Conversion/Date"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DateAddFerial(ByVal DateValue As Date, ByVal WorkDays As Integer, ByVal Holidays() As Date) As Date

        ' A zero count returns the input untouched, even if it falls on a weekend or a holiday.
        If WorkDays = 0 Then Return DateValue

        Dim i As Integer
        Dim bis As Date
        ' bis keeps the original value so that its time can be restored after the day arithmetic.
        bis = DateValue

        'Force returned date to midnight
        DateValue = New Date(bis.Year, bis.Month, bis.Day)

        ' Check start date (if start on weekend move to next work day/back)
        If WorkDays > 0 Then
            ' A weekend start is first snapped to Monday when moving forward, or to Friday when
            ' moving backward. Saturday steps back 1 and Sunday steps back 2.
            Select Case DateValue.DayOfWeek
                Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(2)
                Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(1)
            End Select
        Else
            Select Case DateValue.DayOfWeek
                Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(-1)
                Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(-2)
            End Select
        End If

        ' Each pass consumes one working day. Jumping to Repeat1 re-checks the new day for weekend
        ' or holiday without advancing the counter, so runs of holidays are skipped in full.
        For i = 1 To Math.Abs(WorkDays)

Repeat1:

            If WorkDays > 0 Then

                Select Case DateValue.DayOfWeek
                    Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(2)
                    Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(1)
                End Select

                ' Holiday matching uses exact Date equality, so a holiday value that carries a
                ' time of day never matches.
                If Not Holidays Is Nothing Then
                    For Each hd As Date In Holidays
                        If hd.Equals(DateValue) Then
                            DateValue = DateValue.AddDays(1)
                            GoTo Repeat1
                        End If
                    Next
                End If
                ' Stepping off the counted working day may land on a weekend or holiday; the next
                ' pass or the Repeat2 block handles that.
                DateValue = DateValue.AddDays(1)

            Else

                Select Case DateValue.DayOfWeek
                    Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(-1)
                    Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(-2)
                End Select

                If Not Holidays Is Nothing Then
                    For Each hd As Date In Holidays
                        If hd.Equals(DateValue) Then
                            DateValue = DateValue.AddDays(-1)
                            GoTo Repeat1
                        End If
                    Next
                End If
                DateValue = DateValue.AddDays(-1)

            End If

        Next

' The last step may have landed on a weekend or holiday, so the same skipping is repeated here
' until a working day is reached. Example: Friday plus 1 steps to Saturday, and this block moves
' it to Monday. If that Monday is a holiday, the result is Tuesday.
Repeat2:

        If WorkDays > 0 Then
            Select Case DateValue.DayOfWeek
                Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(2)
                Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(1)
            End Select
            If Not Holidays Is Nothing Then
                For Each hd As Date In Holidays
                    If hd.Equals(DateValue) Then
                        DateValue = DateValue.AddDays(1)
                        GoTo Repeat2
                    End If
                Next
            End If
        Else
            Select Case DateValue.DayOfWeek
                Case System.DayOfWeek.Saturday : DateValue = DateValue.AddDays(-1)
                Case System.DayOfWeek.Sunday : DateValue = DateValue.AddDays(-2)
            End Select
            If Not Holidays Is Nothing Then
                For Each hd As Date In Holidays
                    If hd.Equals(DateValue) Then
                        DateValue = DateValue.AddDays(-1)
                        GoTo Repeat2
                    End If
                Next
            End If
        End If

        ' preserve time portion
        DateValue = New Date(DateValue.Year, DateValue.Month, DateValue.Day, bis.Hour, bis.Minute, bis.Second, bis.Millisecond)

        Return DateValue

    End Function

#End Region

#Region "CONVERSION/UOM"

    ''' <summary>
    ''' Splits the text into a number and a unit through UOMUtility.SplitUOM and returns the number
    ''' in TargetUOM. An empty target, or a target equal to the source unit ignoring case, returns
    ''' the number unconverted. Units from different categories throw before any conversion.
    ''' </summary>
    <Description("Parse a string with UOM into decimal value targeting to an expected UOM"), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ParseUOM(ByVal Value As String, ByVal TargetUOM As String) As Double
        Dim number As Double
        Dim uom As String = ""
        If Not UOMUtility.SplitUOM(Value, number, uom, False) Then
            Throw New Exception("Cannot parse value, unknown UOM: " & uom)
        End If
        ' VB Or evaluates both sides; IsSameString tolerates the empty target.
        If TargetUOM = "" Or IsSameString(TargetUOM, uom) Then Return number
        If UOMUtility.CategoryOfUOM(uom) <> UOMUtility.CategoryOfUOM(TargetUOM) Then
            Throw New Exception("Incompatible UOM types: '" & uom & "' --> '" & TargetUOM & "'")
        End If
        Return UOMUtility.TransformUOM(number, uom, TargetUOM)
    End Function

    ''' <summary>
    ''' Returns text of the form "number unit" converted to TargetUOM. A plain number without a unit
    ''' throws. A target equal to the source unit returns the original text as it was, not
    ''' reformatted.
    ''' </summary>
    <Description("Transform a value with UOM into another value targeted to a different UOM"), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function TransformUOM(ByVal Value As String, ByVal TargetUOM As String) As String
        Dim number As Double
        Dim uom As String = ""
        uom = ExtractUOM(Value)
        If uom = "" Then Throw New Exception("Source value UOM is missing.")
        If IsSameString(TargetUOM, uom) Then Return Value
        If UOMUtility.CategoryOfUOM(uom) <> UOMUtility.CategoryOfUOM(TargetUOM) Then
            Throw New Exception("Incompatible UOM types: " & uom & " --> " & TargetUOM)
        End If
        ' Passing the value's own unit as target makes ParseUOM return the bare number without
        ' converting it.
        number = ParseUOM(Value, uom)
        number = UOMUtility.TransformUOM(number, uom, TargetUOM)
        ' The number is turned to text with CSafeStr and joined to the target unit by one space.
        Return VBNetUtility.CSafeStr(number) & " " & TargetUOM
    End Function

    <Description("Round a value to desired number of digits preserving UOM information"), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function RoundUOM(ByVal Value As String, ByVal decimalplaces As Integer) As String
        Return UOMUtility.RoundUOM(Value, decimalplaces)
    End Function

    ''' <summary>
    ''' Returns "" for purely numeric text, and the unit part otherwise. Text whose unit SplitUOM
    ''' cannot parse throws.
    ''' </summary>
    <Description("Extract the UOM information from a value"), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ExtractUOM(ByVal Value As String) As String
        Dim number As Double
        Dim uom As String = ""
        If VBNetUtility.IsNumeric(Value) Then Return ""
        If Not UOMUtility.SplitUOM(Value, number, uom, False) Then
            Throw New Exception("Cannot parse this value, unknown UOM:" & uom)
        End If
        Return uom
    End Function

    <Description("Convert value from the given UOM to Pixels. UOM [mm|in], empty to use mm as default UOM. DPI [48|96|120|...], 0 to use default 96dpi."), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ConvertToPixel(ByVal value As Double, ByVal uom As String, ByVal dpi As Integer) As Double
        Return UOMUtility.ConvertToPixel(value, uom, dpi)
    End Function

    <Description("Convert value from Pixels to the given UOM. UOM [mm|in], empty to use mm as default UOM. DPI [48|96|120|...], 0 to use default 96dpi."), Category("Conversion/UOM"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ConvertFromPixel(ByVal value As Double, ByVal uom As String, ByVal dpi As Integer) As Double
        Return UOMUtility.ConvertFromPixel(value, uom, dpi)
    End Function

#End Region

#Region "STRING/Sql"

    ''' <summary>
    ''' Delegates to StringUtil.StrSQL with wildcard translation off. StrSqlWC differs only by
    ''' passing True.
    ''' </summary>
    <Description("Format string for SQL statements (escape <'> illegal characters)"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function StrSql(ByVal str As String) As String
        Return VBNetUtility.StringUtil.StrSQL(str, False)
    End Function

    <Description("Format string for SQL statements (escape <'> and replace <*>,<?> willcard with <%>,<_> standard SQL)"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function StrSqlWC(ByVal str As String) As String
        Return VBNetUtility.StringUtil.StrSQL(str, True)
    End Function

    ''' <summary>
    ''' Options are matched as tags with IsTagInString and checked in order ACCESS, DATETIME,
    ''' ORACLE, so ACCESS wins if several are given. The default and ACCESS forms drop the time of
    ''' day. DATETIME keeps it in 24-hour form. ORACLE output is built entirely by
    ''' DBUtility.DateToSQLString.
    ''' </summary>
    <Description("Format date for SQL statements. Default: 'yyyymmdd' Options: (ACCESS)->#yyyy-mm-dd# (DATETIME)->'yyyy-mm-ddThh:mm:ss' (ORACLE)->TO_DATE(...)"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DateSql(ByVal d As Date, Optional ByVal options As String = "") As String
        If IsTagInString(options, "(ACCESS)") Then
            Return "#" + Format(d, "yyyy-MM-dd") + "#"
        ElseIf IsTagInString(options, "(DATETIME)") Then
            ' The backslashes make "-" and ":" literal characters rather than culture-dependent
            ' separators; T is copied as is.
            Return "'" + Format(d, "yyyy\-MM\-ddTHH\:mm\:ss") + "'"
        ElseIf IsTagInString(options, "(ORACLE)") Then
            Return DBUtility.DateToSQLString("oracle", d)
        Else
            Return "'" + Format(d, "yyyyMMdd") + "'"
        End If
    End Function

    <Description("Format doubles for SQL statements (ensure decimal separator '.' for sql and limit decimal places, 0 for no rounding)"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DblSql(ByVal value As Double, Optional ByVal digits As Integer = 0) As String
        Return VBNetUtility.StringUtil.DblSQL(value, digits)
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes after escaping it with StrSql. Nothing and "" both give ''.
    ''' Text already enclosed in quotes is unwrapped first, so the call is idempotent on simple
    ''' values: 'abc' and abc both give 'abc'.
    ''' </summary>
    <Description("Format string value ensuring it is enclosed with single quote for sql syntax (field='abc')"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function QuoteSql(ByVal value As String) As String
        If value Is Nothing Then value = ""
        If value = "" Then Return "''"
        If value.StartsWith("'") And value.EndsWith("'") Then
            ' TrimStart and TrimEnd strip every leading and trailing quote, not just one pair. A
            ' lone ' therefore ends up as ''.
            value = value.TrimStart("'").TrimEnd("'")
        End If
        Dim clean As String = StrSql(value)
        Return "'" + clean + "'"
    End Function

    ''' <summary>
    ''' Surrounding spaces let the fragment be concatenated directly into a WHERE clause. For field
    ''' Name and value O'Neil, the value is first escaped and quoted by QuoteSql.
    ''' </summary>
    <Description("Format a field and string value pair for the WHERE sql syntax ( field='value' )"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function StrEqualSql(ByVal field As String, ByVal value As String) As String
        Dim qvalue As String = QuoteSql(value)
        Return " " + field + "=" + qvalue + " "
    End Function

    ''' <summary>
    ''' The number is rendered by CSafeStr.
    ''' </summary>
    <Description("Format a field and numeric value pair for the WHERE sql syntax ( field=value )"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ValEqualSql(ByVal field As String, ByVal value As Double) As String
        Dim strvalue As String = VBNetUtility.CSafeStr(value)
        Return " " + field + "=" + strvalue + " "
    End Function

    ''' <summary>
    ''' True tests for any nonzero value, not just 1, so fields that store true as -1 or 1 both
    ''' match.
    ''' </summary>
    <Description("Format a field and boolean value pair for the WHERE sql syntax ( field=0 or field<>0 )"), Category("String/SQL"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function BoolSql(ByVal field As String, ByVal value As Boolean) As String
        Dim fstring As String
        If value Then
            fstring = "(" + field + " <> 0)"
        Else
            fstring = "(" + field + " = 0)"
        End If
        Return fstring
    End Function

#End Region

#Region "STRING/Formatting"

    ''' <summary>
    ''' VB Format uses the current culture's separators; FormatDblEx takes an explicit culture
    ''' instead.
    ''' </summary>
    <Description("Returns a string representing the number formatted using a format template (ie. #,##0.00 see VB6 format syntax)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FormatDbl(ByVal FmtStr As String, ByVal Value As Double) As String
        Return Format(Value, FmtStr)
    End Function

    ''' <summary>
    ''' The culture name is resolved by VBNetUtility.GetCultureInfo and applied through
    ''' Double.ToString.
    ''' </summary>
    <Description("Returns a string representing the number using a format template and culture info (ie. '#,##0.00' and 'IT' see .NET format syntax)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FormatDblEx(ByVal FmtStr As String, ByVal Value As Double, ByVal Culture As String) As String
        Dim fs As IFormatProvider = VBNetUtility.GetCultureInfo(Culture)
        Return Value.ToString(FmtStr, fs)
    End Function

    <Description("Returns a fixed length string containing the integer value with padding zeroes (ie. 0012)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FormatInt(ByVal Value As Integer, ByVal Length As Integer) As String
        Return VBNetUtility.FormatInteger(Value, Length)
    End Function

    ''' <summary>
    ''' Unwraps each FMValue to its raw object through Base.UntypedGet and hands the array to
    ''' String.Format. Placeholders are therefore zero-based, as in {0}, unlike the one-based ones
    ''' in Printf. At least one argument is required.
    ''' </summary>
    <Description("Format multiple value parameters using the template specified in the first argument (Use String.Format .Net syntax)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FormatMulti(ByVal Format As String, ByVal ParamArray arguments() As FMValue) As String
        If arguments.Length < 1 Then
            Throw New Exception("FormatMulti requires at least 1 arguments")
        End If
        Dim args(0 To arguments.Length - 1) As Object
        Dim i As Integer
        For i = 0 To arguments.Length - 1
            args(i) = arguments(i).Base.UntypedGet
        Next
        Return String.Format(Format, args)
    End Function

    ''' <summary>
    ''' Only base values are accepted; structure or list values throw before formatting.
    ''' </summary>
    <Description("Format a generic value to a string using vb6-like formatting expression"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FormatStr(ByVal format As String, ByVal value As FMValue) As String
        If value.IsBaseType = False Then
            Throw New Exception("FormatVb6 do not support structure or list parameters")
        End If
        Return Strings.Format(value.Base.UntypedGet, format)
    End Function

    ''' <summary>
    ''' Substitutes {1} to {n} by plain text replacement, in order from 1 upward. For example,
    ''' "{1}-{2}" with "a" and "b" gives "a-b". Placeholders without a matching argument stay in the
    ''' text. A value that itself contains a later placeholder such as {2} is replaced again on the
    ''' following pass.
    ''' </summary>
    <Description("Format string containing {1}..{n} placeholders in first parameter, other parameters are indexed value data"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function Printf(ByVal format As String, ByVal ParamArray valuelist() As String) As String
        If valuelist.Length < 1 Then
            Throw New Exception("Printf requires at least 1 arguments")
        End If
        Dim i As Integer
        Dim res As String = format
        For i = 1 To valuelist.Length
            Dim par As String = "{" & i & "}"
            res = res.Replace(par, valuelist(i - 1))
        Next
        Return res
    End Function

    ''' <summary>
    ''' Takes name and value arguments in pairs. Values are escaped with Uri.EscapeDataString and
    ''' names are appended as given. For example, a, "x y", b, 1 gives a=x%20y&amp;b=1. No arguments
    ''' yield an empty string.
    ''' </summary>
    <Description("Create an url-style parameter/value string list (Par1=Val1&....&ParN=ValN)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function UrlPar(ByVal ParamArray paramvalues() As String) As String
        If paramvalues.Length Mod 2 <> 0 Then
            Throw New Exception("UrlPar requires an even number of arguments: (field,value,field,value,....)")
        End If
        Dim pnumber As Integer = paramvalues.Length \ 2
        Dim res As New StringBuilder
        Dim i As Integer
        For i = 0 To pnumber - 1
            res.Append(paramvalues(i * 2)).Append("=").Append(Uri.EscapeDataString(paramvalues(i * 2 + 1)))
            If i < pnumber - 1 Then
                res.Append("&")
            End If
        Next
        Return res.ToString
    End Function

    <Description("Encode a string escaping all character for Uri querystring"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function EncodeUrl(ByVal value As String) As String
        Return Uri.EscapeDataString(value)
    End Function

    <Description("Decode a string unescaping all character for from Uri querystring"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function DecodeUrl(ByVal value As String) As String
        Return Uri.UnescapeDataString(value)
    End Function

    ''' <summary>
    ''' Same pairing as UrlPar, but values are not escaped and pairs are joined by commas: a, "x y",
    ''' b, 1 gives a=x y,b=1.
    ''' </summary>
    <Description("Create an url-style parameter/value string list (Par1=Val1&....&ParN=ValN)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function ParList(ByVal ParamArray paramvalues() As String) As String
        If paramvalues.Length Mod 2 <> 0 Then
            Throw New Exception("ParList requires an even number of arguments: (field,value,field,value,....)")
        End If
        Dim pnumber As Integer = paramvalues.Length \ 2
        Dim res As New StringBuilder
        Dim i As Integer
        For i = 0 To pnumber - 1
            res.Append(paramvalues(i * 2)).Append("=").Append(paramvalues(i * 2 + 1))
            If i < pnumber - 1 Then
                res.Append(",")
            End If
        Next
        Return res.ToString
    End Function

    <Description("Transform a template flushing chars into placeholders (ie. K/##/###/##, ABCDEFG --->  K/AB/CDE/FG)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FillPlaceholders(ByVal Template As String, ByVal Str As String) As String
        Return VBNetUtility.ReplaceStringPlaceholders(Template, Str)
    End Function

    <Description("Transform a file reference to url with file: protocol (ie. file:///C|/folder/the%20file.txt)"), Category("String/Formatting"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function FileUrl(ByVal File As String) As String
        File = File.Replace(":", "|")
        File = File.Replace("\", "/")
        File = File.Replace(" ", "%20")
        Return "file:///" + File
    End Function

#End Region

#Region "STRING/Testing"

    ''' <summary>
    ''' With the LEVENSHTEIN option it returns the edit distance, which is the minimum number of
    ''' single-character insertions, deletions and substitutions: "kitten" against "sitting" gives
    ''' 3. Any other option returns String.Compare, whose sign orders the strings. ignoreCase lowers
    ''' both strings with the current culture before measuring.
    ''' </summary>
    <Description("Compares two strings, -1 if A < B, +1 if A > B, options: LEVENSHTEIN = distance"), Category("String/Testing"), LicenseLevel(LicenseLevelType.Basic)> _
    Public Shared Function StrCompare(ByVal strA As String, ByVal strB As String, ByVal ignoreCase As Boolean, Optional ByVal options As String = "") As Integer
        Select Case options.ToUpperInvariant
            Case "LEVENSHTEIN"
                Dim a As String = strA
                Dim b As String = strB
                If ignoreCase Then
                    a = a.ToLower
                    b = b.ToLower
                End If
                Dim nA As Integer = a.Length
                Dim nB As Integer = b.Length
                Dim nC As Integer = 0
                Dim nK As Integer = 0
                ' The matrix has one spare row and column beyond the nA by nB cells it uses. An
                ' empty side returns the other side's length directly.
                Dim d(0 To nA + 1, 0 To nB + 1) As Integer
                If nA = 0 Then Return nB
                If nB = 0 Then Return nA
                For nC = 0 To nA
                    d(nC, 0) = nC
                Next nC
                For nK = 0 To nB
                    d(0, nK) = nK
                Next nK
                For nC = 1 To nA
                    For nK = 1 To nB
                        Dim k As Integer
                        If b(nK - 1) = a(nC - 1) Then
                            k = 0
                        Else
                            k = 1
                        End If
                        ' Each cell takes the cheapest of a deletion from above, an insertion from
                        ' the left, or a diagonal match or substitution costing k.
                        d(nC, nK) = Math.Min(Math.Min(d(nC - 1, nK) + 1, d(nC, nK - 1) + 1), d(nC - 1, nK - 1) + k)
                    Next nK
                Next nC
                Return d(nA, nB)
            Case Else
                Return String.Compare(strA, strB, ignoreCase)
        End Select
    End Function

    <Description("Gets the number of characters in strA."), Category("String/Testing"), LicenseLevel(LicenseLevelType.Basic)> _
    Public Shared Function StrLength(ByVal strA As String) As Integer
        Return strA.Length
    End Function

    <Description("Reports the index of the first occurrence of a String within strA, starting from startIndex (usually 0)"), Category("String/Testing"), LicenseLevel(LicenseLevelType.Basic)> _
    Public Shared Function StrIndexOf(ByVal strA As String, ByVal value As String, ByVal startIndex As Integer) As Integer
        Return strA.IndexOf(value, startIndex)
    End Function

    ''' <summary>
    ''' A startIndex above zero searches backward from that position. Zero or a negative value
    ''' searches the whole string from its end.
    ''' </summary>
    <Description("Reports the index of the last occurrence of a String within strA, starting from startIndex (0=from end of string)"), Category("String/Testing"), LicenseLevel(LicenseLevelType.Basic)> _
    Public Shared Function StrIndexOfRev(ByVal strA As String, ByVal value As String, ByVal startIndex As Integer) As Integer
        If startIndex > 0 Then
            Return strA.LastIndexOf(value, startIndex)
        End If
        Return strA.LastIndexOf(value)
    End Function

    ''' <summary>
    ''' Splitting with a text comparison counts matches ignoring case, and the number of pieces
    ''' minus one is the number of separators. For example, aXbxc with x splits into 3 pieces,
    ''' giving 2.
    ''' </summary>
    <Description("Reports the number of occurrences of the short string within the long string."), Category("String/Testing"), LicenseLevel(LicenseLevelType.Editor)> _
    Public Shared Function StrCount(ByVal longstring As String, ByVal shortstring As String) As Integer
        Dim a() As String = Split(longstring, shortstring, -1, CompareMethod.Text)
        If a.Length = 0 Then Return 0
        Return a.Length - 1
    End Function

    ''' <summary>
    ''' StrComp with CompareMethod.Text ignores case and treats Nothing like "", so Nothing and ""
    ''' count as the same string.
    ''' </summary>
    <Description("Compare two strings case insensitive"), Category("String/Testing"), LicenseLevel(LicenseLevelType.Basic)> _
    Public Shared Function IsSameString(ByVal strA As String, ByVal strB As String) As Boolean
        If StrComp(strA, strB, CompareMethod.Text) = 0 Then Return True
        Return False
    End Function

#End Region

End Class
