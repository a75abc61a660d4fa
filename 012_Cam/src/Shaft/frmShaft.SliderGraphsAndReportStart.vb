' Draws the shaft's force, moment, rotation, deflection, torsion and tension curves into an
' off-screen bitmap, marks a slider position on it, shows the value at the typed coordinate, and
' starts report writing. DrawSlider drives the graph: it calls InitialiseGraphics, draws a magenta
' cursor line, then picks a sampler (ForceGraph, MomentGraph, TorsionGraph, TensionGraph) or a
' precomputed array by GraphType and plane, and every curve ends in DrawGraph before the bitmap is
' copied onto pictCalRes. Sampling and plotting share one horizontal mapping: a 10% margin on each
' side of pictCalRes and one sample per millimetre of shaft length, which GetActualXCoordinate and
' GetSliderValue convert between pixels and millimetres. The Save As button runs
' StartReportWriting, which has InitializeReportClass fill the header, subsections and rows before
' SeerReportClass.CreateReport runs. Most methods catch and discard exceptions, so a failure
' leaves the picture or text as it was.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports SeerModel
Imports SeerModel.Shaft
Imports VB = Microsoft.VisualBasic
Imports SEERCommon

Namespace Shaft
Partial Friend Class frmShaft
  Inherits System.Windows.Forms.Form

  'For drawing the momement, torsion, tension graphs

  'holds g, the graphics handler
  'holds image memory

  Private Sub DrawSlider(ByVal SliderDistance As Single)
    Dim x1 As Single
    Dim y1 As Single
    Dim x2 As Single
    Dim y2 As Single
    Dim objPen As New Pen(Color.Magenta)

    ' Any failing statement below is skipped and the next runs; if no Solid Edge instance is
    ' running, oSEDoc stays Nothing, every FormatUnit and ParseUnit call fails, and txtValue keeps
    ' its previous text, though the curves are still drawn and the moment case (GraphType 2) still
    ' fills txtValue.
    On Error Resume Next

    ' GetObject with an empty path and a class name attaches to an already running Solid Edge
    ' instance rather than starting a new one.
    Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
    Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = oApplication.ActiveDocument

    ' Runs before anything is drawn, so the cursor and curve go on after whatever it lays down;
    ' the section comes from cboSection.Text, and a non-numeric entry makes this statement fail
    ' and be skipped.
    InitialiseGraphics(objGraphics_GraphDrawing, True, pictCalRes.Width, pictCalRes.Height, activeLoad, activeSupport, CShort(CInt(cboSection.Text)))

    ' The cursor is a vertical line at pixel column SliderDistance over the full picture height;
    ' the value shown later comes from txtXCoordinate, not from SliderDistance.
    x1 = SliderDistance
    y1 = 0

    x2 = SliderDistance
    y2 = pictCalRes.Height

    objGraphics_GraphDrawing.DrawLine(objPen, x1, y1, x2, y2)
    objPen.Dispose()

    ' If ParseUnit below fails and is skipped, this division and the multiplication after it
    ' cancel out, so XCoordinate keeps its previous millimetre value.
    XCoordinate = XCoordinate / 1000
    ' ParseUnit with type code 1 reads the typed length into the document's internal unit, which
    ' the next line treats as metres, giving millimetres, the unit every sampler and array below
    ' is indexed by; for example 0.125 becomes 125.
    XCoordinate = CDbl(oSEDoc.UnitsOfMeasure.ParseUnit(1, txtXCoordinate.Text))
    XCoordinate = XCoordinate * 1000    'for metre to millimetre

    ' GraphType picks the curve and PlaneSelected picks which value function feeds txtValue, while
    ' ForceGraph and MomentGraph pick their plane from the option buttons.
    Select Case GraphType
      Case 1 'Force
        ForceGraph()

        Select Case PlaneSelected
          Case 1
            ' The force at the coordinate is formatted through the document's unit settings with
            ' type code 26.
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(26, getForceValue_XY(XCoordinate)))
          Case 2
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(26, getForceValue_XZ(XCoordinate)))
          Case 3
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(26, getForceValue_Sum(XCoordinate)))
        End Select

      Case 2 'Moment
        Dim fMomentValue As Double

        MomentGraph()
        Select Case PlaneSelected
          Case 1
            ' The same value string goes in as both arguments; the result is shown with strUnit_Nm
            ' appended instead of going through FormatUnit, so this case does not need the Solid
            ' Edge document.
            fMomentValue = GetDecimalValue(CStr(getMomentValue_XY(XCoordinate)), CStr(getMomentValue_XY(XCoordinate)), "")
          Case 2
            fMomentValue = GetDecimalValue(CStr(getMomentValue_XZ(XCoordinate)), CStr(getMomentValue_XZ(XCoordinate)), "")
          Case 3
            fMomentValue = GetDecimalValue(CStr(getMomentValue_Sum(XCoordinate)), CStr(getMomentValue_Sum(XCoordinate)), "")
        End Select

        txtValue.Text = GetStringForDecimalNumber(CStr(fMomentValue)) & " " & strUnit_Nm

      Case 3 'Rotation
        Select Case PlaneSelected
          Case 1
            ' Rotation and deflection are not sampled here; they are drawn straight from
            ' per-millimetre arrays filled elsewhere.
            DrawRotationGraph(arrRotation_XY)
            ' CInt rounds the coordinate to the nearest index, halves going to the even number
            ' (12.5 gives 12, 13.5 gives 14); a coordinate past the array's end fails and leaves
            ' txtValue unchanged.
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(2, arrRotation_XY(CInt(XCoordinate))))
          Case 2
            DrawRotationGraph(arrRotation_XZ)
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(2, arrRotation_XZ(CInt(XCoordinate))))
          Case 3
            DrawRotationGraph(arrRotation_Sum)
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(2, arrRotation_Sum(CInt(XCoordinate))))
        End Select

      Case 4 'Deflection
        Dim DeflectionValue As Double

        Select Case PlaneSelected
          Case 1
            DrawDeflectionGraph(arrDeflection_XY)
            ' The arrays hold millimetres; dividing by 1000 hands FormatUnit metres, so 0.35
            ' becomes 0.00035.
            DeflectionValue = arrDeflection_XY(CInt(XCoordinate)) / 1000   'for millimetre to meter
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(1, DeflectionValue))
          Case 2
            DrawDeflectionGraph(arrDeflection_XZ)
            DeflectionValue = arrDeflection_XZ(CInt(XCoordinate)) / 1000   'for millimetre to meter
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(1, DeflectionValue))
          Case 3
            DrawDeflectionGraph(arrDeflection_Sum)
            DeflectionValue = arrDeflection_Sum(CInt(XCoordinate)) / 1000   'for millimetre to meter
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(1, DeflectionValue))
        End Select

      Case 5 'Moment in N-mm
        MomentGraph()
        Select Case PlaneSelected
          Case 1
            ' Dividing by 10 ^ -6 multiplies by 1,000,000, so 0.002 becomes 2000 before it is
            ' formatted with type code 27.
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getMomentValue_XY(XCoordinate) / 10 ^ -6)))
          Case 2
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getMomentValue_XZ(XCoordinate) / 10 ^ -6)))
          Case 3
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getMomentValue_Sum(XCoordinate) / 10 ^ -6)))
        End Select

      Case 6 'Shear stress: with optShear checked the force functions give N/mm2
        ForceGraph()
        Select Case PlaneSelected
          Case 1
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getForceValue_XY(XCoordinate) / 10 ^ -6)))
          Case 2
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getForceValue_XZ(XCoordinate) / 10 ^ -6)))
          Case 3
            txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, (getForceValue_Sum(XCoordinate) / 10 ^ -6)))
        End Select


      Case 7  'Torsion
        ' Torsion and tension ignore PlaneSelected; each has a single curve and value.
        TorsionGraph()
        txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, CDbl(getTorsionValue(XCoordinate) / 10 ^ -6)))

      Case 8  'Tension
        TensionGraph()
        txtValue.Text = CStr(oSEDoc.UnitsOfMeasure.FormatUnit(27, CDbl(getTensionValue(XCoordinate) / 10 ^ -6)))
    End Select

    ' The bitmap is copied to pictCalRes once more after ShowAxis_Graphs, so whatever that call
    ' adds reaches the control; DrawGraph's own copy happened before it.
    ShowAxis_Graphs()
    Dim objGraphics_Control As Graphics = pictCalRes.CreateGraphics
    objGraphics_Control.DrawImage(objBitmap_GraphDrawing, 0, 0)
    objGraphics_Control.Dispose()
    pictCalRes.Refresh()
  End Sub

  ''' <summary>
  ''' Converts a pixel column to millimetres along the shaft: with a 500 px picture the margin is 50
  ''' and the plot width 400, so for a 200 mm shaft pixel 250 gives 200 × (250 − 50) / 400 = 100 mm,
  ''' rounded to 0.1 mm. If an exception is thrown the function returns 0.
  ''' </summary>
  Private Function GetActualXCoordinate(ByVal eXValue As Double) As Double
    Dim Distance_BeforeFirstDot As Double
    Dim ActualWidth As Double
    Dim RelativeAccurateXvalue As Double = eXValue

    Try
      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      GetActualXCoordinate = Shaftlength * (RelativeAccurateXvalue - Distance_BeforeFirstDot) / ActualWidth
      GetActualXCoordinate = Math.Round(GetActualXCoordinate, 1)
    Catch ex As Exception
    End Try

  End Function
  ''' <summary>
  ''' Inverse of GetActualXCoordinate, without rounding: with the same 500 px picture and 200 mm
  ''' shaft, 100 mm gives 100 × 400 / 200 + 50 = 250 px. Returns 0 if an exception is thrown.
  ''' </summary>
  Private Function GetSliderValue(ByVal XCoordinate As Double) As Double
    Dim Distance_BeforeFirstDot As Double
    Dim ActualWidth As Double

    Try
      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      GetSliderValue = XCoordinate * ActualWidth / Shaftlength + Distance_BeforeFirstDot

    Catch ex As Exception
    End Try

  End Function
  ''' <summary>
  ''' Samples the force once per millimetre in the plane chosen by the option buttons; if none is
  ''' checked the array stays all zeros and a flat line is drawn on the baseline.
  ''' </summary>
  Private Sub ForceGraph()
    Try
      Dim shaftLength As Double = calculateShaftLength()
      Dim shaftLength_MM As Double = shaftLength * 1000
      Dim loopCtr As Double
      Dim tmpIndex As Double
      ' The array runs from 0 to the whole millimetres, one sample per millimetre. For a 150.6 mm
      ' or a 150.4 mm shaft it has 151 slots, and the loop fills 0 to 150.
      Dim arrForce(CInt(Int(shaftLength_MM))) As Double

      If optXYPlane.Checked = True Then
        tmpIndex = 0
        ' A Double counter runs while it is at most the limit, so a fractional end such as 150.6
        ' is never sampled; tmpIndex tracks the same step as an integer slot.
        For loopCtr = 0 To shaftLength_MM
          arrForce(CInt(tmpIndex)) = getForceValue_XY(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      ElseIf optXZPlane.Checked = True Then
        tmpIndex = 0
        For loopCtr = 0 To shaftLength_MM
          arrForce(CInt(tmpIndex)) = getForceValue_XZ(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      ElseIf optSum.Checked = True Then
        tmpIndex = 0
        For loopCtr = 0 To shaftLength_MM
          arrForce(CInt(tmpIndex)) = getForceValue_Sum(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      End If
      DrawForceGraph(arrForce)
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Scales force samples to the picture and plots them around a mid-height baseline; the array
  ''' always has at least slot 0, so the first element seeds the minimum and maximum.
  ''' </summary>
  Private Sub DrawForceGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double

      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next

      ' Clamping keeps zero inside the scaled range: values all between 20 and 80 give a range of
      ' 0 to 80, not 20 to 80, so the baseline always has room.
      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      ' After clamping the sum is zero only when every value is zero; the factor is then the
      ' unscaled height, and zeros still plot on the baseline.
      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      ' Force takes a quarter of the fitted factor (moment, rotation and deflection take half):
      ' with ScaleHeight_GraphDrawing 400 and a range of 80, 300 / 80 = 3.75, then 0.9375 px per
      ' unit, so a value of 80 sits 75 px from the baseline.
      FactorForYValue = FactorForYValue / 4
      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      ' Pixels per millimetre, so sample i lands at the margin plus i times this factor; 400 px
      ' over 200 mm gives 2 px per millimetre.
      FactorForXValue = ActualWidth / Shaftlength
      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Same sampling as ForceGraph with the moment functions, one value per whole millimetre, handed
  ''' to DrawMomentGraph.
  ''' </summary>
  Private Sub MomentGraph()
    Try
      Dim shaftLength As Double = calculateShaftLength()
      Dim shaftLength_MM As Double = shaftLength * 1000
      Dim loopCtr As Double
      Dim tmpIndex As Double
      Dim arrMoment(CInt(Int(shaftLength_MM))) As Double

      If optXYPlane.Checked = True Then
        tmpIndex = 0
        For loopCtr = 0 To shaftLength_MM
          arrMoment(CInt(tmpIndex)) = getMomentValue_XY(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      ElseIf optXZPlane.Checked = True Then
        tmpIndex = 0
        For loopCtr = 0 To shaftLength_MM
          arrMoment(CInt(tmpIndex)) = getMomentValue_XZ(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      ElseIf optSum.Checked = True Then
        tmpIndex = 0
        For loopCtr = 0 To shaftLength_MM
          arrMoment(CInt(tmpIndex)) = getMomentValue_Sum(loopCtr)
          tmpIndex = tmpIndex + 1
        Next
      End If
      DrawMomentGraph(arrMoment)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Identical to DrawForceGraph except the fitted vertical factor is halved instead of quartered.
  ''' </summary>
  Private Sub DrawMomentGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double

      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next

      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      ' Half rather than a quarter, so the same range reaches twice as far from the baseline as a
      ' force curve does.
      FactorForYValue = FactorForYValue / 2
      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      FactorForXValue = ActualWidth / Shaftlength
      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Called by DrawSlider with a precomputed rotation array; scaling matches DrawMomentGraph.
  ''' </summary>
  Private Sub DrawRotationGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double


      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next


      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      FactorForYValue = FactorForYValue / 2

      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      FactorForXValue = ActualWidth / Shaftlength

      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Scales the raw millimetre deflection values; only the text in DrawSlider converts to metres.
  ''' </summary>
  Private Sub DrawDeflectionGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double


      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next

      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      FactorForYValue = FactorForYValue / 2

      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      FactorForXValue = ActualWidth / Shaftlength

      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Samples torque once per whole millimetre with no plane choice, taking the length in
  ''' millimetres inline.
  ''' </summary>
  Private Sub TorsionGraph()
    Try
      Dim ctr As Double
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      Dim arrTorque(CInt(Int(Shaftlength))) As Double
      Dim tmpctr As Double

      tmpctr = 0

      For ctr = 0 To Shaftlength
        arrTorque(CInt(tmpctr)) = CDbl(getTorsionValue(ctr))
        tmpctr = tmpctr + 1
      Next

      DrawTorsionGraph(arrTorque)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Torsion curves keep a quarter of the fitted factor; TensionGraph also plots through this
  ''' method.
  ''' </summary>
  Private Sub DrawTorsionGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double

      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next

      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      FactorForYValue = FactorForYValue / 4

      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      FactorForXValue = ActualWidth / Shaftlength

      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Samples tension per millimetre like TorsionGraph and plots through DrawTorsionGraph, whose
  ''' scaling is the same quarter factor as DrawTensionGraph's.
  ''' </summary>
  Private Sub TensionGraph()
    Try
      Dim ctr As Double
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      Dim arrTension(CInt(Int(Shaftlength))) As Double
      Dim tmpctr As Double

      tmpctr = 0

      For ctr = 0 To Shaftlength
        arrTension(CInt(tmpctr)) = CDbl(getTensionValue(ctr))
        tmpctr = tmpctr + 1
      Next

      DrawTorsionGraph(arrTension)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Same scaling as DrawTorsionGraph, a quarter of the fitted factor.
  ''' </summary>
  Private Sub DrawTensionGraph(ByVal GraphValues() As Double)
    Try
      Dim Message As String
      Dim ctr As Double
      Dim MaxValueAvailable As Double
      Dim MinValueAvailable As Double
      Dim FactorForYValue As Double
      Dim FactorForXValue As Double
      Dim StartYPointForGraphPlotting As Double
      Dim StartXPointForGraphPlotting As Single
      Dim StartPointForGraphPlotting As Single
      Dim Distance_BeforeFirstDot As Double
      Dim ActualWidth As Double

      MinValueAvailable = GraphValues(0)
      MaxValueAvailable = GraphValues(0)

      For ctr = 0 To UBound(GraphValues)
        If MinValueAvailable >= GraphValues(ctr) Then MinValueAvailable = GraphValues(ctr)
        If MaxValueAvailable <= GraphValues(ctr) Then MaxValueAvailable = GraphValues(ctr)
      Next

      If MaxValueAvailable < 0 Then MaxValueAvailable = 0
      If MinValueAvailable > 0 Then MinValueAvailable = 0

      If MaxValueAvailable = 0 And MinValueAvailable = 0 Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      ElseIf (MaxValueAvailable + Math.Abs(MinValueAvailable) = 0) Then
        FactorForYValue = (ScaleHeight_GraphDrawing - 100)
      Else
        FactorForYValue = (ScaleHeight_GraphDrawing - 100) / (MaxValueAvailable + Math.Abs(MinValueAvailable))
      End If

      FactorForYValue = FactorForYValue / 4

      Distance_BeforeFirstDot = pictCalRes.Width * 0.1 '10%
      StartXPointForGraphPlotting = Distance_BeforeFirstDot
      StartPointForGraphPlotting = pictCalRes.Height / 2
      Dim Shaftlength = calculateShaftLength() * 1000 'for metre to millimetre
      ActualWidth = Math.Round(pictCalRes.Width - (2 * Distance_BeforeFirstDot), 1)

      FactorForXValue = ActualWidth / Shaftlength

      DrawGraph(GraphValues, FactorForXValue, FactorForYValue, StartXPointForGraphPlotting, StartPointForGraphPlotting)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Joins consecutive samples with 3 px blue segments, so n samples give n − 1 segments and a
  ''' single sample draws nothing; tmpX counts in step with ctr.
  ''' </summary>
  Private Sub DrawGraph(ByVal GraphValues() As Double, ByVal XFactor As Double, ByVal YFactor As Double, ByVal StartX As Double, ByVal StartY As Double)
    Dim ctr As Double, tmpX As Double
    Dim x1 As Single, y1 As Single, x2 As Single, y2 As Single
    Dim objPen As New Pen(Color.Blue)

    Try
      objPen.Width = 3
      tmpX = 0
      For ctr = 0 To UBound(GraphValues) - 1

        x1 = CSng(StartX + (tmpX * XFactor))
        ' Each point is offset from StartY by value × YFactor; with StartY 150 and factor 0.9375,
        ' a value of 80 maps to y = 225.
        y1 = CSng(StartY + (GraphValues(CInt(ctr)) * YFactor))

        x2 = CSng(StartX + ((tmpX + 1) * XFactor))
        y2 = CSng(StartY + (GraphValues(CInt(ctr + 1)) * YFactor))
        objGraphics_GraphDrawing.DrawLine(objPen, x1, y1, x2, y2)

        tmpX = tmpX + 1
      Next

      ' Shows the curve as soon as it is drawn; DrawSlider copies the bitmap again later.
      Using objGraphics_Control As Graphics = pictCalRes.CreateGraphics
        objGraphics_Control.DrawImage(objBitmap_GraphDrawing, 0, 0)
      End Using
    Catch ex As Exception
    Finally
      ' Disposed in Finally so the pen is released even when drawing throws.
      objPen.Dispose()
    End Try
  End Sub
  Private Sub btnSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveAs.Click
    StartReportWriting()
  End Sub
  ''' <summary>
  ''' Builds the report data into one-element arrays and hands them to SeerReportClass.CreateReport.
  ''' </summary>
  Private Sub StartReportWriting()
    Dim SeerReport As New SeerReportClass("DTSEERV19")
    Dim lSubSection(0) As SeerReportClass.SubSectionStructure
    Dim lRows(0) As SeerReportClass.RowStructure
    Dim lHeader As SeerReportClass.ReportHeaderStructure


    Try
      ' InitializeReportClass discards its own exceptions, so CreateReport still runs with
      ' whatever the arrays hold after a failed fill.
      InitializeReportClass(lHeader, lSubSection, lRows)
      SeerReport.CreateReport(lHeader, lSubSection, lRows)
      ' ReDim without Preserve replaces the fail-reason list with one empty slot; this is skipped
      ' if CreateReport throws.
      ReDim FailReasonStringsForReport(0)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Fills local arrays through the section helpers and passes shortened copies back through the
  ''' ByRef parameters.
  ''' </summary>
  Private Sub InitializeReportClass(ByRef lReportHeader As SeerReportClass.ReportHeaderStructure, ByRef lSubSection() As SeerReportClass.SubSectionStructure, ByRef lRows() As SeerReportClass.RowStructure)
    ' Starts at -1 so the first helper is given index 0.
    Dim CurrIndexRows As Integer = -1
    Dim SubSection(0) As SeerReportClass.SubSectionStructure
    Dim Rows(0) As SeerReportClass.RowStructure
    Dim Header As SeerReportClass.ReportHeaderStructure

    ' Helpers run in a fixed order; each gets CurrIndexRows + 1 and CurrIndexRows, and the counter
    ' moves only if a helper changes it by reference.
    Try

      '-----------------------------------------------------------------------------------------
      'Initializeing the report data
      '------------------------------------------------------------------------------------------
      InitializeReportFor_Header(Header)

      '-----------------------------------------------------------------------------------------
      InitializeReportFor_Inputs(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------
      InitializeReportFor_MaterialDT(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------
      InitializeReportFor_MaterialSE(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------
      InitializeReportFor_Guide(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------
      InitializeReportFor_Results(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------
      InitializeReportFor_FailureReasons(SubSection, Rows, CurrIndexRows + 1, CurrIndexRows)
      '-----------------------------------------------------------------------------------------

      ReDim lSubSection(UBound(SubSection) - 1)
      ReDim lRows(UBound(Rows) - 1)

      ' Each copy leaves out the last slot: a SubSection with UBound 5 yields lSubSection 0 to 4
      ' with five elements copied; if nothing was added, UBound 0 gives an empty array and copies
      ' none.
      Array.Copy(SubSection, lSubSection, UBound(SubSection))
      Array.Copy(Rows, lRows, UBound(Rows))
      ' The header is handed back last, so after an exception the caller's header and arrays keep
      ' their earlier contents.
      lReportHeader = Header
    Catch ex As Exception
    End Try
  End Sub

End Class
End Namespace
