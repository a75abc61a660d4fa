' Draws a side view of the shaft onto a Graphics surface: a dash-dot centre cross, each section as
' a rectangle, a downward arrow for each load and a triangle for each support. The active item is
' blue, the others black, and everything is gray when Flag is set. InitialiseGraphics is the entry
' point, and it must store the window-relative sizes in module fields before the drawing routines
' read them. Lengths are turned from metres into millimetres, and positions become their share of
' the total shaft length, mapped onto the width between the side margins.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports PriteRa

Namespace Shaft
Module modGraphics

	''' <summary>
	''' Sections, loads and supports are read from the Shaft of this separate instance, which is
	''' created when the module initialises.
	''' </summary>
	Dim frm As New frmShaft

	''' <summary>
	''' Pens are shared across calls, and DrawSection, DrawLoads and DrawSupports change their
	''' Width, so each routine sets the width it needs before drawing.
	''' </summary>
	Private ActivePen As New Pen(Color.Blue)
	Private InactivePen As New Pen(Color.Black)
	Private AxisPen As New Pen(Color.Magenta)
	Private GrayPen As New Pen(Color.Gray)
	''' <summary>
	''' Filled by DetermineScalingFactors; these private fields, not the constants of the same names
	''' in modGlobalVariables, are what the drawing code here reads.
	''' </summary>
	Private LeftRightMargin, LoadHeight, ArrowDistance, SupportHeight As Double

	Public Sub InitialiseGraphics(ByVal GraphicsObject As Graphics, _
								  ByVal Flag As Boolean, _
								  ByVal PictureboxWidth As Double, _
								  ByVal PictureboxHeight As Double, _
								  ByVal ActiveLoadNumber As Short, _
								  ByVal ActiveSupportNumber As Short, _
								  ByVal ActiveSectionNumber As Short)

		'Makes the (whole) drawing background white.
		GraphicsObject.Clear(Color.White)
		' Must run before the three drawing calls, which read the margin, heights and arrow
		' spacing it stores.
		DetermineScalingFactors(PictureboxWidth, PictureboxHeight)

		'Sets the pen used to draw the axis.
		AxisPen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
		' The horizontal line at PictureboxHeight / 2 is the shaft axis, which every drawing
		' routine below uses as its centre.
		GraphicsObject.DrawLine(AxisPen, 0, CSng(PictureboxHeight / 2), CSng(PictureboxWidth), CSng(PictureboxHeight / 2))
		GraphicsObject.DrawLine(AxisPen, CSng(PictureboxWidth / 2), 0, CSng(PictureboxWidth / 2), CSng(PictureboxHeight))

		' Drawn in this order, so supports are painted over loads and loads over sections.
		' Supports receives the active support number in its ActiveLoadNumber parameter.
		Sections(GraphicsObject, PictureboxWidth, PictureboxHeight, ActiveSectionNumber, Flag)
		Loads(GraphicsObject, PictureboxWidth, PictureboxHeight, ActiveLoadNumber, Flag)
		Supports(GraphicsObject, PictureboxWidth, PictureboxHeight, ActiveSupportNumber, Flag)

	End Sub

	Private Sub DetermineScalingFactors(ByVal PictureboxWidth As Double, _
										ByVal PictureboxHeight As Double)

		' Example: a 500 x 300 box gives margin 50, load arrows 120 high, arrow half-width 5 and
		' supports 27 high.
		LeftRightMargin = PictureboxWidth * 0.1
		LoadHeight = PictureboxHeight * 0.4
		ArrowDistance = PictureboxWidth * 0.01
    Supportheight = PictureboxHeight * 0.09

	End Sub

  Private Sub Sections(ByVal GraphicsObject As Graphics, _
                       ByVal PictureboxWidth As Double, _
                       ByVal PictureboxHeight As Double, _
                       ByVal ActiveSectionNumber As Short, _
                       ByVal Flag As Boolean)

    Dim Count As Short
    Dim TotalShaftLength, SectionLength, ScaledLength, ScaledDiameter As Double
    Dim ScaledShaftWidth As Double
    Dim StartPoint As Double

    'In mm, because it is used to calculate ratios.
    TotalShaftLength = GetTotalShaftLength() * 1000

    ' The shaft spans the width less both margins; a 500 px box gives 400.
    ScaledShaftWidth = PictureboxWidth - 2 * LeftRightMargin
    ScaledShaftWidth = Math.Round(ScaledShaftWidth, 1)

    StartPoint = LeftRightMargin

    With frm.Shaft
      For Count = 1 To .Count

        SectionLength = .Section(Count).Length * 1000 'In mm
        ' Each section's length is its share of the total: a 200 mm section of an 800 mm shaft in
        ' 400 px is 100 px wide.
        ScaledLength = ScaledShaftWidth * SectionLength / TotalShaftLength

        ' The diameter is not scaled to the box: 1 mm becomes 1 px and then 1.5 px, so a 50 mm
        ' section is drawn 75 px tall. If that exceeds the box height, it is cut to the height
        ' minus 50.
        ScaledDiameter = .Section(Count).Diameter * 1000 'In mm
        'Makes the shaft sections thicker for better appearance.
        ScaledDiameter = ScaledDiameter * 1.5
        If ScaledDiameter > PictureboxHeight Then ScaledDiameter = PictureboxHeight - 50
        '50 = sum of top and bottom load heights.

        If Count = ActiveSectionNumber Then
          DrawSection(GraphicsObject, StartPoint, ScaledLength, ScaledDiameter, _
                      ActivePen, PictureboxWidth, PictureboxHeight, Flag)
        Else
          DrawSection(GraphicsObject, StartPoint, ScaledLength, ScaledDiameter, _
                      InactivePen, PictureboxWidth, PictureboxHeight, Flag)
        End If
        ' Sections are laid end to end, starting at the left margin.
        StartPoint = ScaledLength + StartPoint

      Next Count

    End With

  End Sub

  ''' <summary>
  ''' Draws the section as four lines centred on the axis. With Flag set it also draws full-height
  ''' lines at both ends, marking section boundaries on the gray view.
  ''' </summary>
  Private Sub DrawSection(ByVal GraphicsObject As Graphics, _
                          ByVal StartPoint As Double, _
                          ByVal Length As Double, _
                          ByVal Diameter As Double, _
                          ByVal SectionPen As Pen, _
                          ByVal PictureboxWidth As Double, _
                          ByVal PictureboxHeight As Double, _
                          ByVal Flag As Boolean)

    Dim Ax, Ay, Bx, By As Single

    'TOP.
    If Flag Then
      'Flag?  Make it grey.
      SectionPen = GrayPen
      ' This sets the width on the shared GrayPen itself.
      SectionPen.Width = 1
    Else
      'Flag=false normal operation.
      SectionPen.Width = 1
    End If
    Ax = StartPoint
    Ay = PictureboxHeight / 2 - Diameter / 2
    Bx = Ax + Length
    By = Ay
    GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)

    'RIGHT.
    Ax = StartPoint + Length
    Ay = By
    Bx = StartPoint + Length
    By = PictureboxHeight / 2 + Diameter / 2
    GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)
    If Flag Then
      Ax = StartPoint + Length
      Ay = 0.0
      Bx = Ax
      By = PictureboxHeight
      GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)
    End If

    'BOTTOM.
    Ax = StartPoint
    Ay = PictureboxHeight / 2 + Diameter / 2
    Bx = Ax + Length
    By = Ay
    GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)

    'LEFT.
    Ax = StartPoint
    Ay = PictureboxHeight / 2 - Diameter / 2
    Bx = StartPoint
    By = PictureboxHeight / 2 + Diameter / 2
    GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)
    If Flag Then
      Ax = StartPoint
      Ay = 0.0
      Bx = Ax
      By = PictureboxHeight
      GraphicsObject.DrawLine(SectionPen, Ax, Ay, Bx, By)
    End If

  End Sub

	Private Sub Loads(ByVal GraphicsObject As Graphics, _
					  ByVal PictureboxWidth As Double, _
					  ByVal PictureboxHeight As Double, _
					  ByVal ActiveLoadNumber As Short, _
					  ByVal Flag As Boolean)

		Dim Count, AfterElementCount, ActuallyInsideLoadArray As Short
		Dim Scaled_Pointx As Double
		Dim ScaledShaftWidth As Double
		Dim TotalShaftLength As Double
		Dim TempLength As Double
		Dim LoadDistanceArray(1) As Double
		Dim PreceedingElementsLength As Double

		' Index 0 is unused, because loads are numbered from 1.
		ReDim LoadDistanceArray(frm.Shaft.LoadCount())
		TempLength = 0 : PreceedingElementsLength = 0

		For Count = 1 To frm.Shaft.LoadCount
			' A load's distance is measured from the start of its own element, so the lengths of
			' all earlier sections are added. Example: with sections of 200 and 300 mm, a load at
			' 100 mm on element 2 lies at 300 mm. If the element number matches no section, the
			' loop ends without adding anything and the in-element distance is used as it is.
			TempLength = frm.Shaft.Loads(Count).loadDistance * 1000 'In mm.
			PreceedingElementsLength = 0
			For AfterElementCount = 1 To frm.Shaft.Count()
				'In mm.
				If frm.Shaft.Loads(Count).ElementNumber() = AfterElementCount Then
					TempLength = TempLength + PreceedingElementsLength
					Exit For
				Else
					PreceedingElementsLength = PreceedingElementsLength + (frm.Shaft.Section(AfterElementCount).Length * 1000)
				End If
			Next AfterElementCount
			LoadDistanceArray(Count) = TempLength
		Next Count

		TotalShaftLength = GetTotalShaftLength() * 1000
		ScaledShaftWidth = PictureboxWidth - 2 * LeftRightMargin
		ScaledShaftWidth = Math.Round(ScaledShaftWidth, 1)
		For ActuallyInsideLoadArray = 1 To frm.Shaft.LoadCount
			Scaled_Pointx = 0
			' The first term equals LeftRightMargin. Continuing the example with a 500 mm shaft in
			' a 500 px box: 50 + 400 * 300 / 500 = 290 px.
			Scaled_Pointx = PictureboxWidth * (LeftRightMargin / PictureboxWidth) + (ScaledShaftWidth * (LoadDistanceArray(ActuallyInsideLoadArray) / TotalShaftLength))
			' With Flag set, every load is gray and ActiveLoadNumber is ignored.
			If Flag Then
				DrawLoads(GraphicsObject, Scaled_Pointx, GrayPen, PictureboxWidth, PictureboxHeight)
			Else
				If ActuallyInsideLoadArray = ActiveLoadNumber Then
					DrawLoads(GraphicsObject, Scaled_Pointx, ActivePen, PictureboxWidth, PictureboxHeight)
				Else
					DrawLoads(GraphicsObject, Scaled_Pointx, InactivePen, PictureboxWidth, PictureboxHeight)
				End If
			End If
		Next ActuallyInsideLoadArray

	End Sub

	''' <summary>
	''' Draws a line rising LoadHeight from the axis, plus two strokes from the axis point out to
	''' ArrowDistance on either side at a third of LoadHeight up, so the arrow tip sits on the
	''' shaft. Example: LoadHeight 120 and ArrowDistance 5 give strokes ending 40 px up and 5 px to
	''' each side.
	''' </summary>
	Private Sub DrawLoads(ByVal GraphicsObject As Graphics, _
						  ByVal LoadDistanceOnPictureBox As Double, _
						  ByVal LoadPen As Pen, _
						  ByVal PictureboxWidth As Double, _
						  ByVal PictureboxHeight As Double)

		Dim Ax, Ay, Bx, By As Single

		'Vertical line.
		LoadPen.Width = 2
		Ax = LoadDistanceOnPictureBox
		Ay = PictureboxHeight / 2
		Bx = Ax
		By = Ay - LoadHeight
		GraphicsObject.DrawLine(LoadPen, Ax, Ay, Bx, By)

		'First arrowhead.
		Ax = LoadDistanceOnPictureBox
		Ay = PictureboxHeight / 2
		Bx = LoadDistanceOnPictureBox - ArrowDistance
		By = Ay - LoadHeight / 3
		GraphicsObject.DrawLine(LoadPen, Ax, Ay, Bx, By)

		'Second arrowhead.
		Ax = LoadDistanceOnPictureBox
		Ay = PictureboxHeight / 2
		Bx = LoadDistanceOnPictureBox + ArrowDistance
		By = Ay - LoadHeight / 3
		GraphicsObject.DrawLine(LoadPen, Ax, Ay, Bx, By)

	End Sub

	' SUBROUTINE  NAME : Supports
	' Description      : Draws the supports on the shaft. The support whose number equals
	'                    ActiveLoadNumber is drawn in Blue, the others in Black (all Gray when Flag is set).
	Private Sub Supports(ByVal GraphicsObject As Graphics, _
						 ByVal PictureboxWidth As Double, _
						 ByVal PictureboxHeight As Double, _
						 ByVal ActiveLoadNumber As Short, _
						 ByVal Flag As Boolean)

		Dim Count, AfterElementCount, SupportCount As Short
		Dim Scaled_Pointx As Double
		Dim ScaledShaftWidth As Double
		Dim TotalShaftLength As Double
		Dim TempLength As Double
		Dim SupportDistanceArray(1) As Double
		Dim PreceedingElementsLength As Double

		' Positions are built as in Loads: each support's distance within its element plus the
		' lengths of the earlier sections, in mm.
		ReDim SupportDistanceArray(frm.Shaft.SupportCount())
		TempLength = 0 : PreceedingElementsLength = 0

		For Count = 1 To frm.Shaft.SupportCount
			TempLength = frm.Shaft.Supports(Count).SupportDistance * 1000 'In mm.
			PreceedingElementsLength = 0
			For AfterElementCount = 1 To frm.Shaft.Count()
				'In mm.
				If frm.Shaft.Supports(Count).ElementNumber() = AfterElementCount Then
					TempLength = TempLength + PreceedingElementsLength
					Exit For
				Else
					PreceedingElementsLength = PreceedingElementsLength + (frm.Shaft.Section(AfterElementCount).Length * 1000)
				End If
			Next AfterElementCount
			SupportDistanceArray(Count) = TempLength
		Next Count

		TotalShaftLength = GetTotalShaftLength() * 1000
		ScaledShaftWidth = PictureboxWidth - 2 * LeftRightMargin
		ScaledShaftWidth = Math.Round(ScaledShaftWidth, 1)

		For SupportCount = 1 To frm.Shaft.SupportCount
			Scaled_Pointx = 0
			Scaled_Pointx = PictureboxWidth * (LeftRightMargin / PictureboxWidth) + (ScaledShaftWidth * (SupportDistanceArray(SupportCount) / TotalShaftLength))
			If Flag Then
				DrawSupports(SupportCount, GraphicsObject, Scaled_Pointx, GrayPen, PictureboxWidth, PictureboxHeight)
			Else
				If SupportCount = ActiveLoadNumber Then
					DrawSupports(SupportCount, GraphicsObject, Scaled_Pointx, ActivePen, PictureboxWidth, PictureboxHeight)
				Else
					DrawSupports(SupportCount, GraphicsObject, Scaled_Pointx, InactivePen, PictureboxWidth, PictureboxHeight)
				End If
			End If
		Next SupportCount

	End Sub

	''' <summary>
	''' Draws the support as a filled triangle below the axis: a fan of lines from the axis point to
	''' each x from ArrowDistance left to ArrowDistance right in steps of 1, then a base line. A
	''' support that is not axially rigid gets a thicker second line further down.
	''' </summary>
	Private Sub DrawSupports(ByVal SupportNumber As Short, _
					  ByVal GraphicsObject As Graphics, _
					  ByVal SupportDistanceOnPictureBox As Double, _
					  ByVal SupportPen As Pen, _
					  ByVal PictureboxWidth As Double, _
					  ByVal PictureboxHeight As Double)

		Dim Ax, Ay, Bx, By As Single
    Dim I As Double

		SupportPen.Width = 1
    ' Overwrites the module field set by DetermineScalingFactors, so the wider spacing lasts until
    ' the next InitialiseGraphics. Loads are drawn before supports and so keep 1 %. Example: a 500
    ' px box gives 7.5, so the fan covers 16 x positions.
    ArrowDistance = PictureboxWidth * 0.015
		'Vertical line.
		Ax = SupportDistanceOnPictureBox
		Ay = PictureboxHeight / 2
		Bx = Ax
		By = Ay + SupportHeight
    GraphicsObject.DrawLine(SupportPen, Ax, Ay, Bx, By)

    For I = SupportDistanceOnPictureBox - ArrowDistance To SupportDistanceOnPictureBox + ArrowDistance
      Ax = SupportDistanceOnPictureBox
      Ay = PictureboxHeight / 2
      Bx = I
      By = Ay + SupportHeight
      GraphicsObject.DrawLine(SupportPen, Ax, Ay, Bx, By)
    Next

    'Base.
    Ax = SupportDistanceOnPictureBox - ArrowDistance
    Ay = PictureboxHeight / 2 + SupportHeight
    Bx = SupportDistanceOnPictureBox + ArrowDistance
    By = PictureboxHeight / 2 + SupportHeight
    GraphicsObject.DrawLine(SupportPen, Ax, Ay, Bx, By)

    'Second line for  rigidity purposes.
    If Not frm.Shaft.Supports(SupportNumber).AxiallyRigid Then
      Ax = SupportDistanceOnPictureBox - ArrowDistance
      Ay = PictureboxHeight / 2 + 1.5 * SupportHeight
      Bx = SupportDistanceOnPictureBox + ArrowDistance
      By = PictureboxHeight / 2 + 1.5 * SupportHeight
      SupportPen.Width = 2
      GraphicsObject.DrawLine(SupportPen, Ax, Ay, Bx, By)
    End If


  End Sub

  ''' <summary>
  ''' Sums the section lengths in the Shaft's own units, which the callers treat as metres by
  ''' multiplying by 1000. The sum is 0 when there are no sections.
  ''' </summary>
  Private Function GetTotalShaftLength() As Double

    Dim Count As Short
    Dim ShaftLength As Double

    ShaftLength = 0

    With frm.Shaft
      For Count = 1 To .Count
        ShaftLength = ShaftLength + .Section(Count).Length
      Next Count
    End With

    Return ShaftLength

  End Function


End Module
End Namespace
