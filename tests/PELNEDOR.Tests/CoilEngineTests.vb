Imports Xunit

Public Class CoilEngineTests

    <Fact>
    Public Sub HeatingWaterFlowIsCapacityOverTemperatureDrop()
        ARI.TE = 80 : ARI.TU = 70
        ARI.ReqPowerKcalh = 10000
        ARI.PesoSpecif = 1 : ARI.CalSpecif = 1
        AcquaCalda()
        Assert.Equal(1000.0, CDbl(ARI.QW), 3)
    End Sub

End Class
