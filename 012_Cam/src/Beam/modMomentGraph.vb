Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERModel

Namespace Beam
''' <summary>
''' Samples bending moment, or bending stress, at each whole position along the beam and passes the
''' samples to DrawGraph.
''' </summary>
Module modMomentGraph

	'the size of this array is Number of divisions plus 1
	'This is the main array which stores all the values
	'that are Used to plot the graph.
	'This array is used by the graphing routine to draw
	'the graph.
	Public MomentGraphValues() As Double

	''' <summary>
	''' All load and support data in this module is read through this instance's Beams property.
	''' </summary>
	Private frm As New frmBeams

	'Number of segments into which the shaft length is to be divided.
	Private NumberOfShaftDivisions As Double

	'this is the Value by which the X is incremented
	Private IncrementXBy As Double

	'Purpose			This subroutine calculates the moment values along the section and draws the graph

	Public Sub MomentGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, ByVal SectionLengthOnPictureBox As Double, ByVal GraphSelected As Short, ByVal PlaneSelected As Short)
		Dim currentX As Double
		Dim ValueCounter As Double 'This variable is used to distinguish between the graph values

		Try
			' The floored length is also the division count, so IncrementXBy is 1 for any length
			' of 1 or more. The array holds one value per whole unit: 2500.7 gives 2501 samples at
			' 0, 1, ..., 2500.
			SectionLength = System.Math.Floor(SectionLength)

			NumberOfShaftDivisions = SectionLength
			IncrementXBy = SectionLength / NumberOfShaftDivisions

			ReDim MomentGraphValues(CInt(NumberOfShaftDivisions))

			'start at zero
			'store the value
			'increase x by IncrementXBy


			Dim Counter As Double
			' 1 is the XY plane, 2 is XZ and 3 is the combined plane. Any other value leaves every
			' sample at 0.
			Select Case PlaneSelected
				Case 1
					Counter = 0
					For currentX = 0 To SectionLength Step IncrementXBy
						MomentGraphValues(CInt(Counter)) = GetMomentValuesForXYPlane(currentX, GraphSelected)
						Counter = Counter + 1
					Next currentX

				Case 2
					Counter = 0
					For currentX = 0 To SectionLength Step IncrementXBy
						MomentGraphValues(CInt(Counter)) = GetMomentValuesForXZPlane(currentX, GraphSelected)
						Counter = Counter + 1
					Next currentX

				Case 3
					Counter = 0
					For currentX = 0 To SectionLength Step IncrementXBy
						MomentGraphValues(CInt(Counter)) = GetMomentValuesForSumPlane(currentX, GraphSelected)
						Counter = Counter + 1
					Next currentX
			End Select
		   
			DrawMomentGraph(GraphicsObject, MomentGraphValues, SectionLength, SectionLengthOnPictureBox)

		Catch ex As Exception
			' Any failure, including one while drawing, ends the routine silently.
			Exit Sub
		End Try
	End Sub

	''' <summary>
	''' Moment at X_Moment from everything to its left. Positions are load distances times 1000, and
	''' arms are divided by 1000 again before multiplying by forces.
	''' </summary>
	Public Function GetMomentValuesForXYPlane(ByVal X_Moment As Double, ByVal GraphSelected As Short) As Double

		'This function calculates the moment value for a given distance X
		'Declare variables

		Dim Counter As Short
		Dim DistanceCurrentLoadFromLeft As Double
		Dim DistanceCurrentSupportFromLeft As Double

		Try
			Dim NumberOfLoads As Short
			Dim NumberOfSupports As Short
			Dim ValueForWeight As Double
			Dim TotalMomentOfLoadsToTheLeft As Double
			Dim DistanceCurrentSupportFromRight As Double
			Dim ArrayOfSupportReactions(1) As Double
			Dim ArrayOfSupportMoments(1) As Double

			NumberOfLoads = frm.Beams.LoadCount
			NumberOfSupports = frm.Beams.SupportCount
			Dim SectionLength As Double 'the section length
			' Scaled by 1000 to match X_Moment and the load and support positions.
			SectionLength = frm.Beams.Section1.SectionLength * 1000
			SectionLength = System.Math.Floor(SectionLength)

			' Indexed from 1 to match the support collection, so element 0 stays 0.
			ReDim ArrayOfSupportReactions(NumberOfSupports)
			For Counter = 1 To NumberOfSupports
				ArrayOfSupportReactions(Counter) = frm.Beams(Counter).Reaction_XYPlane
			Next Counter

			ReDim ArrayOfSupportMoments(NumberOfSupports)
			For Counter = 1 To NumberOfSupports
				ArrayOfSupportMoments(Counter) = frm.Beams(Counter).Moment_XYPlane
			Next Counter

			' Self-weight spread as a uniform load per unit length, included only in this plane. A
			' weight of 50 over 2000 gives 50 × 9.81 / 2000 = 0.245 per unit.
			ValueForWeight = GetBeamWeight() * 9.81 / SectionLength
			'initialize the required variables
			TotalMomentOfLoadsToTheLeft = 0

			For Counter = 1 To NumberOfLoads

				DistanceCurrentLoadFromLeft = frm.Beams.Loads(Counter).LoadDistance * 1000
				' The comparison is strict, so a load exactly at X_Moment only counts from the
				' next sample on.
				If X_Moment > DistanceCurrentLoadFromLeft Then
					' Loads to the left subtract force times arm and their applied moment. Support
					' reactions below add with the opposite sign.
					TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft - frm.Beams.Loads(Counter).RadialForce_XYPlane * (X_Moment - DistanceCurrentLoadFromLeft) / 1000 - frm.Beams.Loads(Counter).BendingMoment_XYPlane
				End If
			Next Counter

			For Counter = 1 To NumberOfSupports

				DistanceCurrentSupportFromLeft = frm.Beams(Counter).SupportDistance * 1000
				If X_Moment > DistanceCurrentSupportFromLeft Then
					TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft + ArrayOfSupportReactions(Counter) * (X_Moment - DistanceCurrentSupportFromLeft) / 1000 - ArrayOfSupportMoments(Counter)

				End If

			Next Counter
			' Uniform-load moment w·x²/2, with the /1000 rescaling the arm. At x = 1000 with w =
			' 0.245 this subtracts 0.245 × 1000000 / 2000 = 122.6.
			TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft - ValueForWeight * System.Math.Pow(X_Moment, 2) / 2000
			' Graph type 5 turns moment into bending stress: divide by the XX section modulus,
			' then multiply by 1000.
			If GraphSelected = 5 Then
				TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft / frm.Beams.Section1.BendingSectionModulus_XX * 1000
			End If
			GetMomentValuesForXYPlane = TotalMomentOfLoadsToTheLeft

		Catch ex As Exception
			' On any error this point's value is 0.
			Exit Function
		End Try
	End Function

	''' <summary>
	''' Same as the XY version, but with XZ forces, moments and reactions, the YY section modulus
	''' for stress, and no self-weight term.
	''' </summary>
	Public Function GetMomentValuesForXZPlane(ByVal X_Moment As Double, ByVal GraphSelected As Short) As Double
		'This function calculates the moment value for a given distance X
		'Declare variables
		Dim Counter As Short

		Try

			Dim NumberOfLoads As Short
			Dim NumberOfSupports As Short
			Dim TotalMomentOfLoadsToTheLeft As Double
			Dim ArrayOfSupportReactions(1) As Double
			Dim ArrayOfSupportMoments(1) As Double
			Dim DistanceCurrentSupportFromLeft As Double
			Dim DistanceCurrentLoadFromLeft As Double

			NumberOfLoads = frm.Beams.LoadCount
			NumberOfSupports = frm.Beams.SupportCount
			Dim SectionLength As Double 'the section length
			SectionLength = frm.Beams.Section1.SectionLength

			ReDim ArrayOfSupportReactions(NumberOfSupports)
			For Counter = 1 To NumberOfSupports
				ArrayOfSupportReactions(Counter) = frm.Beams(Counter).Reaction_XZPlane
			Next Counter

			ReDim ArrayOfSupportMoments(NumberOfSupports)
			For Counter = 1 To NumberOfSupports
				ArrayOfSupportMoments(Counter) = frm.Beams(Counter).Moment_XZPlane
			Next Counter

			TotalMomentOfLoadsToTheLeft = 0

			For Counter = 1 To NumberOfLoads

				DistanceCurrentLoadFromLeft = frm.Beams.Loads(Counter).LoadDistance * 1000
				If X_Moment > DistanceCurrentLoadFromLeft Then
					TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft - frm.Beams.Loads(Counter).RadialForce_XZPlane * (X_Moment - DistanceCurrentLoadFromLeft) / 1000 - frm.Beams.Loads(Counter).BendingMoment_XZPlane
				End If
			Next Counter

			For Counter = 1 To NumberOfSupports

				DistanceCurrentSupportFromLeft = frm.Beams(Counter).SupportDistance * 1000
				If X_Moment > DistanceCurrentSupportFromLeft Then
					TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft + ArrayOfSupportReactions(Counter) * (X_Moment - DistanceCurrentSupportFromLeft) / 1000 - ArrayOfSupportMoments(Counter)
				End If

			Next Counter
			If GraphSelected = 5 Then
				TotalMomentOfLoadsToTheLeft = TotalMomentOfLoadsToTheLeft / frm.Beams.Section1.BendingSectionModulus_YY * 1000
			End If
			GetMomentValuesForXZPlane = TotalMomentOfLoadsToTheLeft
		Catch ex As Exception
			Exit Function
		End Try

	End Function

	Public Function GetMomentValuesForSumPlane(ByVal X_Moment As Double, ByVal GraphTypeSelected As Short) As Double

		Try
			Dim MomentReturnedFromXYPlane As Double
			Dim MomentReturnedFromXZPlane As Double

			MomentReturnedFromXYPlane = GetMomentValuesForXYPlane(X_Moment, GraphTypeSelected)
			MomentReturnedFromXZPlane = GetMomentValuesForXZPlane(X_Moment, GraphTypeSelected)
			' Resultant of the two planes, sqrt(XY² + XZ²), which is never negative. For example,
			' 30 and 40 give 50.
			GetMomentValuesForSumPlane = System.Math.Pow(System.Math.Pow(MomentReturnedFromXYPlane, 2) + System.Math.Pow(MomentReturnedFromXZPlane, 2), 0.5)

		Catch ex As Exception
			Exit Function
		End Try

	End Function

	Public Sub DrawMomentGraph(ByVal GraphicsObject As System.Drawing.Graphics, ByVal GraphValues() As Double, ByVal SectionLength As Double, ByVal SectionLengthOnPictureBox As Double)
		Dim Counter As Double
		Dim MomentGraphPBX As Double 'length of the graph
		Dim MomentGraphPBY As Double 'length of the graph
		Dim MaxGraphValue As Double
		Dim MinGraphValue As Double
		Dim UnitHeight As Double
		Dim unitLength As Double

		Try

			' The margin is 10% of ControlWidth and is also the left offset passed to DrawGraph.
			LeftRightMargin = ControlWidth * 0.1

			MomentGraphPBX = CSng(LeftRightMargin)
			MomentGraphPBY = CSng(ControlHeight / 2)

			'Calculate the unit length
			unitLength = SectionLengthOnPictureBox / SectionLength

			'find the max and minimum values
			MaxGraphValue = GraphValues(0)
			MinGraphValue = GraphValues(0)
            ' After this loop MaxGraphValue holds the smallest sample and MinGraphValue the
            ' largest.
            For Counter = 0 To UBound(GraphValues)
                If MaxGraphValue >= GraphValues(Counter) Then MaxGraphValue = GraphValues(Counter)
                If MinGraphValue <= GraphValues(Counter) Then MinGraphValue = GraphValues(Counter)
            Next Counter
			' The clamping makes the span always include zero.
			If MinGraphValue < 0 Then MinGraphValue = 0
			If MaxGraphValue > 0 Then MaxGraphValue = 0
			'If both of them are zero then
			If MinGraphValue = 0 And MaxGraphValue = 0 Then
				UnitHeight = ControlHeight - 80
            ElseIf MinGraphValue + System.Math.Abs(MaxGraphValue) = 0 Then
                UnitHeight = ControlHeight - 80
            Else
                ' Zero sits at mid-height, so the larger extreme fills half of ControlHeight minus
                ' 80. Samples from -40 to 60 with ControlHeight 480 give 400 / 120, about 3.3 units
                ' of height per unit.
                UnitHeight = (ControlHeight - 80) / (2 * System.Math.Max(MinGraphValue, System.Math.Abs(MaxGraphValue)))
            End If
			DrawGraph(GraphicsObject, GraphValues, unitLength, UnitHeight, LeftRightMargin, ControlHeight / 2)

		Catch ex As Exception
			Exit Sub
		End Try

	End Sub
End Module
End Namespace
