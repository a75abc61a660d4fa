Option Strict Off
Option Explicit On

Namespace Beam
''' <summary>
''' Samples the shear force, or the shear stress, at each whole position along the beam (as
''' modMomentGraph does for the moment) and draws them; the deflection graph of the values of
''' modRotationDeflection.
''' </summary>
Module modForceGraph

    Private frm As New frmBeams

    ''' <summary>GraphSelected 1 is the force, 6 the shear stress (force over the section area).</summary>
    Public Sub ForceGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, ByVal SectionLengthOnPictureBox As Double, ByVal GraphSelected As Short, ByVal PlaneSelected As Short)
        Try
            SectionLength = System.Math.Floor(SectionLength)
            Dim Values(CInt(SectionLength)) As Double
            For x As Integer = 0 To CInt(SectionLength)
                Select Case PlaneSelected
                    Case 1 : Values(x) = GetForceValuesForXYPlane(x, GraphSelected)
                    Case 2 : Values(x) = GetForceValuesForXZPlane(x, GraphSelected)
                    Case 3 : Values(x) = GetForceValuesForSumPlane(x, GraphSelected)
                End Select
            Next
            DrawMomentGraph(GraphicsObject, Values, SectionLength, SectionLengthOnPictureBox)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The shear force at X (in the graph's units, mm) in the XY plane: the support reactions left of
    ''' X less the radial loads left of X and the beam's weight up to X.
    ''' </summary>
    Public Function GetForceValuesForXYPlane(ByVal X_Force As Double, ByVal GraphSelected As Short) As Double
        Try
            Dim Beams As SEERBeams = frm.Beams
            Dim SectionLength As Double = System.Math.Floor(Beams.Section1.SectionLength * 1000)
            Dim Force As Double = 0
            Dim Counter As Short
            For Counter = 1 To Beams.SupportCount
                If X_Force > Beams(Counter).SupportDistance * 1000 Then Force += Beams(Counter).Reaction_XYPlane
            Next
            For Counter = 1 To Beams.LoadCount
                If X_Force > Beams.Loads(Counter).LoadDistance * 1000 Then Force -= Beams.Loads(Counter).RadialForce_XYPlane
            Next
            Force -= GetBeamWeight() * 9.81 / SectionLength * X_Force
            If GraphSelected = 6 Then Force = Force / Beams.Section1.SectionArea / 10 ^ 6
            Return Force
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>The shear force at X in the XZ plane (no weight acts in this plane).</summary>
    Public Function GetForceValuesForXZPlane(ByVal X_Force As Double, ByVal GraphSelected As Short) As Double
        Try
            Dim Beams As SEERBeams = frm.Beams
            Dim Force As Double = 0
            Dim Counter As Short
            For Counter = 1 To Beams.SupportCount
                If X_Force > Beams(Counter).SupportDistance * 1000 Then Force += Beams(Counter).Reaction_XZPlane
            Next
            For Counter = 1 To Beams.LoadCount
                If X_Force > Beams.Loads(Counter).LoadDistance * 1000 Then Force -= Beams.Loads(Counter).RadialForce_XZPlane
            Next
            If GraphSelected = 6 Then Force = Force / Beams.Section1.SectionArea / 10 ^ 6
            Return Force
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>The resultant of both planes.</summary>
    Public Function GetForceValuesForSumPlane(ByVal X_Force As Double, ByVal GraphSelected As Short) As Double
        Return System.Math.Sqrt(GetForceValuesForXYPlane(X_Force, GraphSelected) ^ 2 + GetForceValuesForXZPlane(X_Force, GraphSelected) ^ 2)
    End Function

    ''' <summary>The deflection along the beam in a plane (3 the resultant), as RotationGraph does for the rotation.</summary>
    Public Sub DeflectionGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, ByVal SectionLengthOnPictureBox As Double, ByVal GraphSelected As Short, ByVal PlaneSelected As Short)
        Try
            Dim GraphValues(CInt(System.Math.Floor(SectionLength))) As Double
            For Count As Integer = 0 To UBound(GraphValues)
                GraphValues(Count) = modRotationDeflection.DeflectionGraphValues(Count, PlaneSelected)
            Next
            DrawRotationGraph(GraphicsObject, GraphValues, SectionLength, SectionLengthOnPictureBox)
        Catch ex As Exception
        End Try
    End Sub

End Module
End Namespace
