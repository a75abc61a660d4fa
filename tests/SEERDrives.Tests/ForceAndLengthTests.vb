Imports Xunit

' Chain and timing belt results of the default designs (ISO) against the hand calculation.
Public Class ForceAndLengthTests

    ' Chain 16A (25.506 N/m, 2.6 kg/m), z1 25 at 1000 rev/min: d1 = 25.4 / sin(7.2 deg) = 202.66 mm,
    ' chain speed v = pi d1 n / 60000 = 10.61 m/s, centrifugal force q v^2 / 9.81 = m v^2 = 292.76 N.
    <Fact>
    Public Sub ChainCentrifugalForceIsItsMassPerMetreTimesTheSpeedSquared()
        Chain.modIOVariables.StdChoosen = 2
        Chain.modIOVariables.EditFlag = False
        Dim force As Double
        DriveTests.WithDialog(New Chain.frmChains(), Sub(frm) force = DriveTests.Field(frm, "Chains").CentrifugalForceResult)
        Dim v As Double = Math.PI * 25.4 / Math.Sin(Math.PI / 25) * 1000 / 60000
        Assert.Equal(292.76, 2.6 * v ^ 2, 2)
        Assert.Equal(2.6 * v ^ 2, force, 3)
    End Sub

    ' Timing belt L (9.525 mm), 10 and 10 teeth, C 200 mm: 52.5 belt teeth by the formula, the
    ' standard belt of 50 teeth is 50 x 9.525 = 476.25 mm long (designation 187.5, stored as 188),
    ' and the corrected centre distance is (476.25 - 10 x 9.525) / 2 = 190.5 mm.
    <Fact>
    Public Sub TimingBeltStandardLengthIsItsTeethTimesThePitch()
        SyncBelt.modIOVariables.StdChoosen = 2
        SyncBelt.modIOVariables.EditFlag = False
        Dim standard, corrected As Double
        DriveTests.WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                                              Dim belt As Object = DriveTests.Field(frm, "SyncBelt")
                                                              standard = belt.StandardBeltPitchLengthResult * 1000
                                                              corrected = belt.CorrectedCenterDistanceResult_1_2 * 1000
                                                          End Sub)
        Assert.Equal(476.25, standard, 6)
        Assert.InRange(corrected, (standard - 95.25) / 2 - 0.05, (standard - 95.25) / 2 + 0.05)
    End Sub

End Class
