Imports System.Threading.Tasks
Imports PriteRa
Imports Xunit

' The spring engines called as the spring calculators call them.
Public Class SpringCalculationTests

    ' An ANSI extension spring of music wire (the table's wires are 0.7 to 6.5 mm), hot coiled,
    ' which takes only wires of 8 mm and more: no wire of the table can be used. Outside diameter
    ' 20 mm, 100 to 300 N, working stroke 20 mm, full length 100 mm; G_DT 3 and 4 are the
    ' deflection methods 3 and 4, G_DAD 1 with the deflection constraint, 0 without it.
    Private Shared Function HotCoiledExtension(ByVal Method As Short, ByVal Constrained As Short) As clsTensSpringC.Struct_TensSpgOutputs
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 1, .G_DT = Method, .G_DAD = Constrained,
            .G_DSD = If(Constrained = 1, 2S, 1S), .G_SI = 1, .G_ST = 1, .G_IAD = 1, .G_SL = 1, .G_DI = 1, .startDia = 0.7, .endDia = 6.5,
            .txtminimumforce = 100, .txtmaximumforce = 300, .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1,
            .cbocoilprocess_1 = 1, .txtod = 20, .txtWorkStrk = 20, .txtfulllength = 100, .txtprelength = 80,
            .txtminDeflection = 5, .txtmaxDeflection = 50}
        Dim lRun As Task(Of clsTensSpringC.Struct_TensSpgOutputs) = Task.Run(Function() New clsTensSpringC().Advanced_Calculate(i))
        Assert.True(lRun.Wait(TimeSpan.FromSeconds(120)), "The calculation did not end.")
        Return lRun.Result
    End Function

    ' With no usable wire the calculation ends and reports the spring as failed, "no wire found"
    ' (code 2) among the reasons.
    <Theory>
    <InlineData(3S, 1S)>
    <InlineData(3S, 0S)>
    <InlineData(4S, 1S)>
    <InlineData(4S, 0S)>
    Public Sub AnExtensionSpringWithNoUsableWireEndsAsFailed(ByVal Method As Short, ByVal Constrained As Short)
        Dim lOut As clsTensSpringC.Struct_TensSpgOutputs = HotCoiledExtension(Method, Constrained)
        Assert.False(lOut.lblSprChkRes)
        Assert.Contains("2##", lOut.FailureString)
    End Sub

End Class
