Imports System.Drawing

Namespace Beam
''' <summary>
''' Draws the beam with its supports and loads, or the empty frame of a result graph, into the
''' off-screen bitmaps of the beam dialog; the beam spans the picture less a margin of a tenth of
''' its width on each side (LeftRightMargin), as the graph routines take it.
''' </summary>
Module modGraphics

    ''' <summary>The left and right margin of the beam and the graphs in the pictures (pixels).</summary>
    Public LeftRightMargin As Double

    Private frm As New frmBeams

    Public Sub StartBeamGraphics(ByVal gr As Graphics, ByVal PictureWidth As Integer, ByVal PictureHeight As Integer, ByVal ActiveLoadNumber As Short, ByVal ActiveSupportNumber As Short, ByVal ForGraph As Boolean)
        Try
            LeftRightMargin = PictureWidth * 0.1
            Dim BeamWidth As Single = CSng(PictureWidth - 2 * LeftRightMargin)
            Dim Middle As Single = CSng(PictureHeight / 2)
            Dim Left As Single = CSng(LeftRightMargin)
            gr.Clear(Color.White)
            If ForGraph Then
                ' The graph's zero line over the length of the beam.
                gr.DrawLine(Pens.Gray, Left, Middle, Left + BeamWidth, Middle)
                Exit Sub
            End If
            Dim Beams As SEERBeams = frm.Beams
            Dim Length As Double = Beams.Section1.SectionLength
            If Length <= 0 Then Exit Sub
            gr.FillRectangle(Brushes.LightSteelBlue, Left, Middle - 6, BeamWidth, 12)
            gr.DrawRectangle(Pens.Black, Left, Middle - 6, BeamWidth, 12)
            Dim i As Short
            For i = 1 To Beams.SupportCount
                Dim x As Single = CSng(Left + BeamWidth * Beams(i).SupportDistance / Length)
                Dim p As Brush = If(i = ActiveSupportNumber, Brushes.Red, Brushes.Black)
                If Beams(i).Fixed Then
                    gr.FillRectangle(p, x - 3, Middle - 18, 6, 36)
                Else
                    gr.FillPolygon(p, New PointF() {New PointF(x, Middle + 6), New PointF(x - 8, Middle + 20), New PointF(x + 8, Middle + 20)})
                End If
            Next
            For i = 1 To Beams.LoadCount
                Dim x As Single = CSng(Left + BeamWidth * Beams.Loads(i).LoadDistance / Length)
                Using p As New Pen(If(i = ActiveLoadNumber, Color.Blue, Color.DimGray), 2)
                    p.EndCap = Drawing2D.LineCap.ArrowAnchor
                    gr.DrawLine(p, x, Middle - 40, x, Middle - 8)
                End Using
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
End Namespace
