' Converts colors between HTML strings, packed Win32 integers, RGB components and HSL, mainly so a
' color's lightness can be scaled. The Color overload of ChangeLColor packs the color into a Win32
' integer. The integer overload unpacks it with IntegerToRGB, converts it with RGBToHSL, scales
' the lightness and converts back with HSLToRGB. Hue is kept in sextant units from -1 to 5 rather
' than degrees, and HSLToRGB expects that same scale.
Option Strict On
Option Explicit On

Imports System.Drawing

Public Module ColorUtility
    Public Function ParseColor(ByVal sColor As String, ByVal defaultColor As Drawing.Color) As Drawing.Color
        Try
            ' FromHtml throws on text it cannot parse, so any failure falls back to the caller's
            ' default.
            Return System.Drawing.ColorTranslator.FromHtml(sColor)
        Catch ex As Exception
            Return defaultColor
        End Try
    End Function

    Public Function ChangeLColor(ByVal Color As System.Drawing.Color, ByVal lChangePerc As Single) As System.Drawing.Color
        Dim lColor As Integer, NewLumColor As Integer
        lColor = System.Drawing.ColorTranslator.ToWin32(Color)
        ' ToWin32 packs red into the low byte and drops alpha, so the returned Color is always
        ' opaque.
        NewLumColor = ChangeLColor(lColor, lChangePerc)
        ChangeLColor = System.Drawing.ColorTranslator.FromWin32(NewLumColor)
    End Function

    Public Function ChangeLColor(ByVal Color As Integer, ByVal lChangePerc As Single) As Integer
        Dim r As Integer, g As Integer, b As Integer
        Dim h As Single, s As Single, l As Single
        IntegerToRGB(Color, r, g, b)
        RGBToHSL(r, g, b, h, s, l)
        ' Lightness is scaled relative to itself: with lChangePerc 0.2, l 0.5 becomes 0.6. A
        ' lightness of 0 stays 0 whatever the percentage.
        l = l + (lChangePerc * l)
        HSLToRGB(h, s, l, r, g, b)
        ' RGB packs the channels in the same low-red byte order that IntegerToRGB reads.
        ChangeLColor = CInt(RGB(r, g, b))
    End Function

    Public Sub RGBToHSL(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByRef h As Single, ByRef s As Single, ByRef l As Single)
        Dim rf As Single, gf As Single, bf As Single
        Dim maxVal As Single, minVal As Single
        Dim del As Single
        rf = CType(r / 255, Single)
        gf = CType(g / 255, Single)
        bf = CType(b / 255, Single)
        maxVal = Maximum(rf, gf, bf)
        minVal = Minimum(rf, gf, bf)

        ' Worked example for pure red (255,0,0): max 1 and min 0 give l 0.5, saturation 1 and hue
        ' 0.
        l = (maxVal + minVal) / CType(2, Single)
        '/* lightness */

        If (maxVal = minVal) Then
            ' /* achromatic case */
            s = 0
            h = 0
            ' /* saturation */
            ' /* hue */
            ' /* chromatic case */
        Else
            ' /* saturation */
            If (l <= 0.5) Then
                s = (maxVal - minVal) / (maxVal + minVal)
            Else
                s = (maxVal - minVal) / (2 - maxVal - minVal)
            End If
            ' /* hue */
            del = maxVal - minVal
            ' The hue sextant is chosen by which channel is largest. Red gives -1 to 1, green 1 to
            ' 3 and blue 3 to 5.
            If (rf = maxVal) Then
                h = (gf - bf) / del
            ElseIf (gf = maxVal) Then
                h = 2 + (bf - rf) / del
            ElseIf (bf = maxVal) Then
                h = 4 + (rf - gf) / del
            End If
        End If
    End Sub

    Public Sub IntegerToRGB(ByVal iColor As Integer, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
        ' Reads the value as 0x00BBGGRR, so it expects a non-negative value. For example, 33023
        ' gives b 0, g 128 and r 255.
        b = CInt(iColor \ (256 * 256))
        g = CInt((iColor - (b * 256 * 256)) \ 256)
        r = CInt(iColor - (b * 256 * 256) - (g * 256))
    End Sub

    Public Sub HSLToRGB(ByVal h As Single, ByVal s As Single, ByVal l As Single, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
        Dim rf As Single, gf As Single, bf As Single
        Dim m1 As Single, m2 As Single

        ' Zero saturation means gray, so hue is ignored and every channel equals the lightness.
        If (s = 0) Then
            rf = l
            gf = l
            bf = l
        Else
            If (l <= 0.5) Then
                ' m1 becomes the smallest channel and m2 the largest; the third channel is
                ' interpolated between them by hue.
                m1 = l * (1 - s)
            Else
                m1 = l - (s * (1 - l))
            End If
            m2 = (2 * l) - m1
            ' Tracing red (h 0, s 1, l 0.5): m1 is 0 and m2 is 1, giving rf 1, gf 0 and bf 0, so
            ' the color comes back as (255,0,0).
            If (h < 1) Then
                rf = m2
                If (h < 0) Then
                    gf = m1
                    bf = gf - (h * (m2 - m1))
                Else
                    bf = m1
                    gf = (h * (m2 - m1)) + bf
                End If
            Else
                If (h < 3) Then
                    gf = m2
                    If (h < 2) Then
                        bf = m1
                        rf = bf - ((h - 2) * (m2 - m1))
                    Else
                        rf = m1
                        bf = ((h - 2) * (m2 - m1)) + rf
                    End If
                Else
                    bf = m2
                    If (h < 4) Then
                        rf = m1
                        gf = rf - ((h - 4) * (m2 - m1))
                    Else
                        gf = m1
                        rf = ((h - 4) * (m2 - m1)) + gf
                    End If
                End If
            End If
        End If

        ' CInt rounds to the nearest integer, so small float errors do not shift a channel down by
        ' one.
        r = CInt((rf * 255))
        g = CInt((gf * 255))
        b = CInt((bf * 255))
    End Sub

    Private Function Maximum(ByVal a As Single, ByVal b As Single, ByVal c As Single) As Single
        Dim v As Single
        v = CType(IIf((a > b), a, b), Single)
        If (v > c) Then Return v
        Return c
    End Function

    Private Function Minimum(ByVal a As Single, ByVal b As Single, ByVal c As Single) As Single
        Dim v As Single
        v = CType(IIf((a < b), a, b), Single)
        If (v < c) Then Return v
        Return c
    End Function

End Module
