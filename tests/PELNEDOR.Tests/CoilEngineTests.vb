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

    <Fact>
    Public Sub FinOfRatioOneIsAsEfficientAsAStraightFin()
        ' X = w * Sqrt(2 f / (KF * 1000 * YF)) = 1.2, and all the outer area is fin, so ETA = EFF.
        ARI.NF = 1 : ARI.RR = 1 : ARI.w = 1.2
        ARI.f = 100 : ARI.KF = 0.2 : ARI.YF = 1
        ARI.ASUP = 1 : ARI.AP = 0 : ARI.AO = 1
        FinEffic()
        Assert.Equal(Math.Tanh(1.2) / 1.2, 1 / (1 + ARI.RF * ARI.f), 2)
    End Sub

End Class
