' Parses strings that pair a number with a unit suffix, classifies units into length, angle, mass,
' volume and quantity, and converts between units of one category through a base unit (meters,
' kilograms, liters, radians). SplitUOM does the parsing and feeds NormalizeUOM, RoundUOM,
' IsUOMValue and FilterUOMString, which then use CategoryOfUOM to pick a target unit and
' TransformUOM to scale the value. The module keeps no shared state, so calls may come in any
' order. Separate pixel helpers convert between millimeters or inches and pixels at a given dpi.
Imports System.Convert

Public Module UOMUtility

    ''' <summary>
    ''' Splits a value such as "12.5mm" into 12.5 and "mm", returning True when a number was parsed.
    ''' Unit suffixes are tried longest first (3, then 2, then 1 character), so "mm" wins over "m"
    ''' and "in" over "n". When bIncludeUnknownUOM is set, an unlisted suffix is taken from the
    ''' first character that cannot belong to a number. Paths that never assign the result return
    ''' the default False.
    ''' </summary>
    Public Function SplitUOM(sVal As String, ByRef dVal As Double, ByRef sUOM As String, _
        Optional ByRef bIncludeUnknownUOM As Boolean = False) As Boolean
        Dim uomLength As Integer
        Dim iChar As Integer
        If Trim(sVal) = "" Then
            dVal = 0.0#
            sUOM = ""
            SplitUOM = False
            Exit Function
        End If
        ' A plain number with no unit succeeds with an empty sUOM.
        If IsNumeric(sVal) Then
            dVal = CSafeDbl(sVal)
            sUOM = ""
            SplitUOM = True
        Else
            If IsNumeric(Replace(sVal, ",", ".")) Then
                dVal = CSafeDbl(sVal)
                sUOM = ""
                SplitUOM = True
            Else
                ' Spaces are removed first, so "12 mm" and "12mm" parse alike.
                Dim sValTrimmed As String = Replace(Trim(sVal), " ", "")
                sUOM = LCase(Right(sValTrimmed, 3))
                Select Case sUOM
                    Case "rad"
                        uomLength = 3   ' uom is a 3-char string
                    Case Else
                        sUOM = LCase(Right(sValTrimmed, 2))
                        Select Case sUOM
                            Case "mm", "cm", "dm", "in", "km", "kg", "hg", "dg", "cg", "mg", "tn", "qt", _
                                 "dl", "cl", "ml"
                                uomLength = 2   ' uom is a 2-char string
                            Case Else
                                sUOM = LCase(Right(sValTrimmed, 1))
                                Select Case sUOM
                                    Case "m", "°", "l", "g", "n", "q", "t"
                                        uomLength = 1   ' uom is a 1-char string
                                    Case Else
                                        ' no rules, no UOM
                                        If uomLength = 0 And bIncludeUnknownUOM Then
                                            Dim uomPos As Integer
                                            ' Skips digits, signs, separators, exponent letters
                                            ' and "/", so for "12px" the unit starts at "p" and
                                            ' becomes "px".
                                            For uomPos = 1 To Len(sValTrimmed)
                                                Dim thisChar As String = Mid(sValTrimmed, uomPos, 1)
                                                If Not ((thisChar < "0" OrElse thisChar > "9") AndAlso
                                                    thisChar <> "-" AndAlso thisChar <> "+" AndAlso
                                                    thisChar <> "." AndAlso thisChar <> "," AndAlso
                                                    thisChar <> "E" AndAlso thisChar <> "e" AndAlso
                                                    thisChar <> "/") OrElse
                                                    thisChar = " " Then
                                                    Continue For
                                                End If
                                                sUOM = Mid(sValTrimmed, uomPos)
                                                uomLength = sUOM.Length()
                                                Exit For
                                            Next
                                        End If
                                End Select
                        End Select
                End Select
                ' No unit was recognized: value and unit are cleared and the result stays False.
                If uomLength = 0 Then
                    sUOM = ""
                    dVal = 0#
                Else
                    Dim sNumber As String = Left(sValTrimmed, Len(sValTrimmed) - uomLength)
                    If IsNumeric(sNumber) Then
                        dVal = CSafeDbl(sNumber)
                        SplitUOM = True
                    Else
                        If IsNumeric(Replace(sNumber, ",", ".")) Then
                            dVal = CSafeDbl(sNumber)
                            Return True
                        End If
                        ' Allows fractions before the unit: "3/4in" gives sNumber "3/4", which
                        ' splits into 3 and 4 and yields 0.75 with unit "in".
                        iChar = InStr(1, sNumber, "/")
                        If iChar > 0 Then
                            Dim aDivide() As String = Split(sNumber, "/")
                            dVal = CSafeDbl(aDivide(0)) / CSafeDbl(aDivide(1))
                            SplitUOM = True
                        Else
                            ' Unit found but the leading part is not a number: sUOM becomes
                            ' Nothing, dVal 0, result False.
                            sUOM = Nothing
                            dVal = 0.0#
                        End If
                    End If
                End If
            End If
        End If
    End Function

    Public Function NormalizeUOM(sVal As String) As Double
        Return NormalizeUOM(sVal, Nothing)
    End Function

    ''' <summary>
    ''' Normalizes to meters, radians, kilograms or liters and reports the chosen unit through
    ''' sTargetUOM.
    ''' </summary>
    Public Function NormalizeUOM(sVal As String, ByRef sTargetUOM As String) As Double
        Return NormalizeUOM(sVal, sTargetUOM, "m", "rad", "Kg", "L")
    End Function

    ''' <summary>
    ''' Parses sVal, finds the category of its unit and converts to that category's target unit; an
    ''' empty target argument falls back to the defaults below. Example: "250mm" is LENGTH, so
    ''' TransformUOM(250, "mm", "m") gives 0.25 and sTargetUOM becomes "m". Quantity, unknown or
    ''' missing units leave the value unscaled and echo the source unit.
    ''' </summary>
    Public Function NormalizeUOM(sVal As String, ByRef sTargetUOM As String, _
        LengthUom As String, AngleUom As String, MassUom As String, VolumeUom As String) _
        As Double
        Dim dResult As Double

        Dim dValue As Double = 0.0
        Dim sUOM As String = ""

        If LengthUom = "" Then LengthUom = "m"
        If AngleUom = "" Then AngleUom = "rad"
        If MassUom = "" Then MassUom = "Kg"
        If VolumeUom = "" Then VolumeUom = "L"

        SplitUOM(sVal, dValue, sUOM, False)
        ' SplitUOM can hand back Nothing as the unit, and CategoryOfUOM calls Trim on its
        ' argument.
        If sUOM Is Nothing Then sUOM = ""
        Select Case CategoryOfUOM(sUOM)
            Case UOM_TYPE.LENGTH
                dResult = TransformUOM(dValue, sUOM, LengthUom)
                sTargetUOM = LengthUom
            Case UOM_TYPE.ANGLE
                dResult = TransformUOM(dValue, sUOM, AngleUom)
                sTargetUOM = AngleUom
            Case UOM_TYPE.MASS
                dResult = TransformUOM(dValue, sUOM, MassUom)
                sTargetUOM = MassUom
            Case UOM_TYPE.VOLUME
                dResult = TransformUOM(dValue, sUOM, VolumeUom)
                sTargetUOM = VolumeUom
            Case Else
                dResult = dValue
                sTargetUOM = sUOM
        End Select

        Return dResult
    End Function

    Public Enum UOM_TYPE
        UNKNOWN = -1
        MISSING = 0
        LENGTH = 1
        ANGLE = 2
        MASS = 3
        VOLUME = 4
        QUANTITY = 5
    End Enum

    ''' <summary>
    ''' Classifies a unit without regard to case or surrounding spaces. It accepts more names than
    ''' SplitUOM extracts (for example "feet", "oz", "m3"), which matters for unit lists given to
    ''' FilterUOMString. A Nothing argument is not guarded here.
    ''' </summary>
    Public Function CategoryOfUOM(sUOM As String) As UOM_TYPE
        If sUOM.Trim() = "" Then
            Return UOM_TYPE.MISSING
        End If
        Select Case sUOM.Trim().ToLowerInvariant()
            Case "m", "mm", "cm", "dm", "km", "in", "feet", "inches"
                Return UOM_TYPE.LENGTH
            Case "°", "deg", "rad"
                Return UOM_TYPE.ANGLE
            Case "mg", "g", "hg", "kg", "q", "qt", "tn", "t", "ton", "oz"
                Return UOM_TYPE.MASS
            Case "l", "ml", "cl", "dl", "liter", "m3", "dm3", "cm3", "mm3", "in3"
                Return UOM_TYPE.VOLUME
            Case "n", "num", "qty"
                Return UOM_TYPE.QUANTITY
            Case Else
                Return UOM_TYPE.UNKNOWN
        End Select
    End Function

    ''' <summary>
    ''' Converts in two steps: the source is scaled into the base unit of its category, then the
    ''' base value is scaled into the destination. Both names are matched case-insensitively, so
    ''' "Kg" works as a target. Units without a case on either side pass through unscaled, and
    ''' nothing checks that source and destination share a category, so callers choose the target by
    ''' category first.
    ''' </summary>
    Public Function TransformUOM(dVal As Double, sSrcUOM As String, ByRef sDstUOM As String) As Double
        On Error GoTo On_Err

        Dim dbTemp As Double
        ' Transform source UOM to meters or radiants
        Select Case sSrcUOM.ToLowerInvariant()
            Case "mm"
                dbTemp = dVal / 1000.0#
            Case "cm"
                dbTemp = dVal / 100.0#
            Case "dm"
                dbTemp = dVal / 10.0#
            Case "m"
                dbTemp = dVal
            Case "km"
                dbTemp = dVal * 1000.0#
            Case "in"
                dbTemp = dVal * 0.0254#
            Case "mg"
                dbTemp = dVal / (1000000.0#)
            Case "g"
                dbTemp = dVal / (1000.0#)
            Case "hg"
                dbTemp = dVal / (10.0#)
            Case "kg"
                dbTemp = dVal
            Case "qt", "q"
                ' One "q" or "qt" counts as 100 base kilograms, and "t" or "tn" as 1000.
                dbTemp = dVal * 100.0#
            Case "tn", "t"
                dbTemp = dVal * 1000.0#
            Case "ml"
                dbTemp = dVal / 1000.0#
            Case "cl"
                dbTemp = dVal / 100.0#
            Case "dl"
                dbTemp = dVal / 10.0#
            Case "l"
                dbTemp = dVal
            Case "°"
                ' Degrees to radians: 180° gives 2 × 180 × π / 360 = π.
                dbTemp = dVal * 2.0# * Math.PI / 360.0#
            Case "rad"
                dbTemp = dVal
            Case "n"
                dbTemp = dVal
            Case Else
                dbTemp = dVal
        End Select

        ' Transform standard UOM to target UOM
        Select Case LCase(sDstUOM)
            Case "mm"
                TransformUOM = dbTemp * 1000.0#
            Case "cm"
                TransformUOM = dbTemp * 100.0#
            Case "dm"
                TransformUOM = dbTemp * 10.0#
            Case "m"
                TransformUOM = dbTemp
            Case "in"
                TransformUOM = dbTemp / 0.0254
            ' "inches" is accepted only as a destination; as a source it falls through to Case
            ' Else unscaled.
            Case "inches"
                TransformUOM = dbTemp / 0.0254
            Case "mg"
                TransformUOM = dbTemp * 1000000.0#
            Case "g"
                TransformUOM = dbTemp * 1000.0#
            Case "hg"
                TransformUOM = dbTemp * 10.0#
            Case "kg"
                TransformUOM = dbTemp
            Case "qt", "q"
                TransformUOM = dbTemp / 100.0#
            Case "tn", "t"
                TransformUOM = dbTemp / 1000.0#
            Case "ml"
                TransformUOM = dbTemp * 1000.0#
            Case "cl"
                TransformUOM = dbTemp * 100.0#
            Case "dl"
                TransformUOM = dbTemp * 10.0#
            Case "l"
                TransformUOM = dbTemp
            Case "°"
                TransformUOM = dbTemp * 360.0# / 2.0# / Math.PI
            Case "rad"
                TransformUOM = dbTemp
            Case "n"
                TransformUOM = dbTemp
            Case Else
                TransformUOM = dbTemp
        End Select
        Exit Function

' Any runtime error, such as a Nothing source unit, returns the input value unconverted.
On_Err:
        Err.Clear()
        Return dVal
    End Function

    ''' <summary>
    ''' Rounds the numeric part and rebuilds the string with "." as decimal separator and one space
    ''' before the unit, e.g. "3.14159 rad" at 2 places gives "3.14 rad". Unknown suffixes are kept,
    ''' so "12.345px" gives "12.35 px". Math.Round rounds halves to even.
    ''' </summary>
    Public Function RoundUOM(sValueWithUOM As String, iDecimalPlace As Integer) As String
        Dim dVal As Double
        Dim sUOM As String = ""

        ' When no number-plus-unit can be split, a nonzero numeric reading is rounded bare;
        ' otherwise the input comes back unchanged.
        If Not SplitUOM(sValueWithUOM, dVal, sUOM, True) Then
            If CSafeDbl(sValueWithUOM) <> 0 Then
                Return CStr(Math.Round(CSafeDbl(sValueWithUOM), iDecimalPlace))
            Else
                Return sValueWithUOM
            End If
        End If
        dVal = Math.Round(dVal, iDecimalPlace)
        ' The outer Trim drops the trailing space when the unit is empty.
        RoundUOM = Trim(Replace(CStr(dVal), ",", ".") & " " & Trim(sUOM))
    End Function

    ''' <summary>
    ''' True only for text that is not already a plain number and that SplitUOM can split into a
    ''' number and a listed unit; unknown suffixes do not count.
    ''' </summary>
    Public Function IsUOMValue(sValue As String) As Boolean
        If sValue Is Nothing Then
            Return False
        End If
        If sValue = "" Then
            Return False
        End If
        If IsNumeric(sValue) Then
            Return False
        End If
        Dim dVal As Double
        Dim sUOM As String
        dVal = 0.0#
        sUOM = ""

        If SplitUOM(sValue, dVal, sUOM) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Converts SourceVal into the first unit of the comma-separated UomList that shares its
    ''' category, e.g. "500g" with "m,kg" gives "0.5". Returns False, leaving OutVal unchanged, when
    ''' the value has no recognized unit or no list entry matches.
    ''' </summary>
    Public Function FilterUOMString(SourceVal As String, UomList As String, ByRef OutVal As String) As Boolean
        Dim dVal As Double
        Dim sUOM As String = ""

        If Not IsUOMValue(SourceVal) Then Return False

        Dim aUOM() As String = UomList.Split(",".ToCharArray)

        If SplitUOM(SourceVal, dVal, sUOM) Then
            Dim cat1 As Integer
            Dim uom As String
            ' A successful split with no unit returns the bare number.
            If sUOM = "" Then
                OutVal = CSafeStr(dVal)
                Return True
            End If
            cat1 = CategoryOfUOM(sUOM)
            For Each uom In aUOM
                If cat1 = CategoryOfUOM(uom) Then
                    OutVal = CSafeStr(TransformUOM(dVal, sUOM, uom))
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    '/// <summary>
    '/// Convert value from real world (given in UOM) in pixels (1 inch = dpi pixels)
    '/// If UOM is omitted default is "mm"
    '/// </summary>
    '/// <param name="value">value in real world</param>
    '/// <param name="uom">unit of measure</param>
    '/// <param name="dpi">dots per inch</param>
    '/// <returns>value in pixel</returns>
    Public Function ConvertToPixel(value As Double, uom As String, dpi As Integer) As Double
        If String.IsNullOrEmpty(uom) Then
            uom = "mm"
        End If
        If dpi <= 0 Then
            dpi = 96
        End If

        Dim ris As Double
        Select Case uom.ToLowerInvariant()
            Case "in" ' inches
                ris = value * dpi
            Case Else ' Default mm
                ris = (value * dpi) / 25.4
        End Select
        Return Math.Round(ris, 4)
    End Function

    '/// <summary>
    '/// Convert value from pixel in real world's UOM (1 pixel = 1/dpi inches)
    '/// If UOM is omitted default is "mm"
    '/// </summary>
    '/// <param name="value">value in pixel</param>
    '/// <param name="uom">unit of measure</param>
    '/// <param name="dpi">dots per inch</param>
    '/// <returns>converted value</returns>
    Public Function ConvertFromPixel(value As Double, uom As String, dpi As Integer) As Double
        If String.IsNullOrEmpty(uom) Then
            uom = "mm"
        End If
        If dpi <= 0 Then
            dpi = 96
        End If

        Dim ris As Double
        Select Case uom.ToLowerInvariant()
            Case "in" ' inches
                ris = value / dpi
            Case Else ' Default mm
                ris = (value * 25.4) / dpi
        End Select
        Return Math.Round(ris, 4)
    End Function

End Module
