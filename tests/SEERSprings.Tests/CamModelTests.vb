Imports System.IO
Imports SEERModel
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' clsCamsModel.RSE_Camprofile, the routine the cam calculator's Create calls, on the cam template.
<Collection("The running host")>
Public Class CamModelTests
    Implements IDisposable

    Private ReadOnly mHost As New SolidEdgeHost.Application()

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
    End Sub

    Private Function CamPart() As Object
        Return mHost.Documents.Add("SolidEdge.PartDocument", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SEER", "Templates", "SEER_Cam.par"))
    End Function

    ''' <summary>A closed profile of n points on a circle of radius r (metres), as x, y pairs.</summary>
    Private Shared Function Circle(ByVal n As Integer, ByVal r As Double) As Double()
        Dim lPoints(5000) As Double
        For i As Integer = 0 To n - 1
            lPoints(2 * i) = r * Math.Cos(2 * Math.PI * i / (n - 1))
            lPoints(2 * i + 1) = r * Math.Sin(2 * Math.PI * i / (n - 1))
        Next
        Return lPoints
    End Function

    <Fact>
    Public Sub ACamProfileWithTooFewPointsIsNotBuilt()
        Dim lDoc As Object = CamPart()
        Dim lDims(2) As clsCamsModel.dim_array
        Dim lNames As clsCamsModel.SystemNames

        Assert.Equal(2S, New clsCamsModel().RSE_Camprofile(Circle(2, 0.08), 0.08, 0, 3, 2, 12, lDims, lNames))
        Assert.Equal(1, CInt(lDoc.Models.Item(1).ExtrudedProtrusions.Count))
    End Sub
End Class
