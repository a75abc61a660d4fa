''' <summary>
''' Checks helpers of the utility library on fixed input. The date test switches the thread culture
''' to de-DE and restores it in Finally; a DB literal must come out as #yyyy/MM/dd# and parse back,
''' time included. NormalizeUOM returns the factor to a base unit and sets that unit through its
''' ByRef argument: 5 hg gives 0.5 Kg, 500 mg gives 0.0005, 2 q gives 200, and 3 dl gives 0.3 L.
''' Fractionalize keeps the sign of -2.5 as -5:2 and rounds 0.99995 to 1. The wait-cursor test
''' expects the default cursor after one Terminate that follows a hard reset.
''' </summary>
Public Class UtilityTests

    <Fact>
    Public Sub ADbDateLiteralReadsBackWithItsTime()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Dim literal As String = VBNetUtility.DateToStringEx(New Date(2024, 3, 5), "DB")
            Assert.Equal("#2024/03/05#", literal)
            Assert.Equal(New Date(2024, 3, 5), VBNetUtility.SmartParseDate(literal, False, False))
            Assert.Equal(New Date(2024, 3, 5, 15, 30, 0), VBNetUtility.SmartParseDate("#2024/03/05 15:30:00#", False, False))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub MassAndVolumeUnitsAreNormalized()
        Dim target As String = Nothing
        Assert.Equal(0.5, UOMUtility.NormalizeUOM("5hg", target), 9)
        Assert.Equal("Kg", target)
        Assert.Equal(0.0005, UOMUtility.NormalizeUOM("500mg", target), 9)
        Assert.Equal(200.0, UOMUtility.NormalizeUOM("2q", target), 9)
        Assert.Equal(0.3, UOMUtility.NormalizeUOM("3dl", target), 9)
        Assert.Equal("L", target)
    End Sub

    <Fact>
    Public Sub FractionsKeepTheirSignAndWholePart()
        Assert.Equal("-5:2", StringsUtil.Fractionalize(-2.5, True))
        Assert.Equal("1", StringsUtil.Fractionalize(0.99995, False))
    End Sub

    <Fact>
    Public Sub StringsAreCutJoinedAndSplitAsAsked()
        Assert.Equal("abc", VBNetUtility.StringUtil.TruncateLen("abc", 3, "[more]"))
        Assert.Equal("a;;b", VBNetUtility.StringUtil.ConcatWithSep({"a", "", "b"}, ";", False))
        Assert.Equal("b", StringsUtil.SafeSplitAtIndex("a,b,c", 1, Nothing))
        Assert.Equal({"a,b", "c"}, VBNetUtility.ImportStringTableFromCSV("""a,b"",c", "", ",", 0)(0))
    End Sub

    <Fact>
    Public Sub AWaitCursorEndsAfterAHardReset()
        Using f As New Windows.Forms.Form()
            MouseWait.Activate(f)
            MouseWait.HardReset(f)
            MouseWait.Activate(f)
            MouseWait.Terminate(f)
            Assert.Same(Windows.Forms.Cursors.Default, f.Cursor)
        End Using
    End Sub

End Class
