Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SEERCommon
Imports Xunit

''' <summary>
''' Checks the shared helpers for localized number text, stored last commands and document
''' precisions; two tests change process-wide state (the thread culture and the store file path) and
''' restore it in Finally.
''' </summary>
Public Class SEERCommonTests

    ' A placeholder password, as several callers pass: the classes take it as given.
    Private Const Password As String = "YOUR_SEER_PASSWORD"

    ''' <summary>
    ''' Builds a culture whose decimal sign is a comma and whose negative sign is the one given, so
    ''' the same checks run with the hyphen and with the U+2212 minus.
    ''' </summary>
    Private Shared Function CommaCulture(ByVal NegativeSign As String) As CultureInfo
        Dim lCulture As CultureInfo = CType(New CultureInfo("de-DE").Clone(), CultureInfo)
        lCulture.NumberFormat.NegativeSign = NegativeSign
        Return lCulture
    End Function

    <Fact>
    Public Sub RegionalTextRoundTripsUnderACommaCulture()
        Dim lOld As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' In each pass the localized text starts with that pass's sign, while the invariant
            ' forms always use the hyphen and the point.
            For Each lSign As String In New String() {"-", ChrW(&H2212)}
                Thread.CurrentThread.CurrentCulture = CommaCulture(lSign)
                Dim r As New SEERReginalSetttingsClass(Password)
                Dim lLocal As String = r.FormatNumber(-1234.5, "0.00")
                Assert.Equal(lSign & "1234,50", lLocal)
                ' Localized to invariant swaps both the sign and the comma, and the reverse
                ' restores the exact localized text; the two sign-only converters change the sign
                ' but keep the comma.
                Assert.Equal("-1234.50", r.Convert_LocalisedDecimalNumToDecimalNum(lLocal))
                Assert.Equal(lLocal, r.Convert_DecimalNumToLocalisedDecimalNum("-1234.50"))
                Assert.Equal("-1234,50", r.Convert_LocalisedNegativeSignToMinus(lLocal))
                Assert.Equal(lLocal, r.Convert_MinusToLocalisedNegativeNumber("-1234,50"))
                ' A number passed as Double is written in the invariant form for SQL text.
                Assert.Equal("0.25", r.Convert_LocalisedDecimalNumToDecimalNum(0.25))
                ' Typed text: a number with its unit is taken, anything else keeps the old value.
                Assert.Equal("2,5", r.Get_ValidLocalValue(7.5, "2,5 mm", "mm"))
                ' Text that is not a number falls back to the old value, 7.5, written with the
                ' comma.
                Assert.Equal("7,5", r.Get_ValidLocalValue(7.5, "abc", ""))
                ' Valid text comes back with the culture's own negative sign, so under U+2212 the
                ' typed hyphen is replaced.
                Assert.Equal(lSign & "0,3", r.Get_ValidLocalValue(0, "-0,3"))
                ' A minus is accepted only as the first character; a trailing or doubled minus is
                ' rejected.
                Assert.False(r.Reject_LocalisedMinusInput("-0,3"))
                Assert.True(r.Reject_LocalisedMinusInput("0,3-"))
                Assert.True(r.Reject_LocalisedMinusInput("--3"))
            Next
        Finally
            ' Keeps later tests on this thread from running under the comma culture.
            Thread.CurrentThread.CurrentCulture = lOld
        End Try
    End Sub

    <Fact>
    Public Sub TheLastInputsOfACommandComeBack()
        ' A new file name in the temp folder, so the store starts empty and parallel runs do not
        ' share it; it is set before any instance exists.
        SEERIOProperties.StoreFile = Path.Combine(Path.GetTempPath(), "SEERCommonTests_" & Guid.NewGuid().ToString("N") & ".txt")
        Try
            Dim lStore As New SEERIOProperties()
            ' The saved text holds a tab, a line break and a backslash, which must come back
            ' unchanged.
            lStore.Save_LastCommand("20" & vbTab & "2,5" & vbCrLf & "a\b", SEERIOProperties.CommandType.CommandNewModel)
            ' A second entry of another type must not overwrite or hide the first.
            lStore.Save_LastCommand("other", 7)
            Dim lData As Object = Nothing
            Dim lFound As Boolean
            ' A lookup by 2 returns the entry saved as CommandNewModel.
            Assert.True(New SEERIOProperties().Get_LastCommand(lData, 2, lFound))
            Assert.True(lFound)
            Assert.Equal("20" & vbTab & "2,5" & vbCrLf & "a\b", CStr(lData))
            ' A type that was never saved returns False and clears the found flag.
            Assert.False(New SEERIOProperties().Get_LastCommand(lData, 3, lFound))
            Assert.False(lFound)
        Finally
            File.Delete(SEERIOProperties.StoreFile)
        End Try
    End Sub

    <Fact>
    Public Sub PrecisionsComeFromTheActiveDocument()
        Dim lUom As New SEERUnitOfMeasureClass(Password)
        ' Before any host document exists, the length precision is 2 decimals.
        lUom.GetActiveDocumentUOM()
        Assert.Equal(2S, lUom.LengthPrecision)
        Dim lHost As New SolidEdgeHost.Application()
        Try
            Dim lDoc As Object = lHost.Documents.Add("SolidEdge.PartDocument")
            ' Sets the new part document's precisions to 4 decimals for distance and 1 for angle.
            For Each lUnit As SolidEdgeHost.UnitOfMeasure In lDoc.UnitsOfMeasure
                If lUnit.Type = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance Then lUnit.Precision = 4
                If lUnit.Type = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle Then lUnit.Precision = 1
            Next
            ' Reading again must pick up the active document's values, not keep the earlier 2.
            lUom.GetActiveDocumentUOM()
            Assert.Equal(4S, lUom.LengthPrecision)
            Assert.Equal(1S, lUom.AnglePrecision)
        Finally
            ' Quitting in Finally stops the host even when an assertion fails.
            lHost.Quit()
        End Try
    End Sub

End Class
