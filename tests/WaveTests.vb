Imports Wave3DStokes
Imports Xunit

Public Class WaveTests
    <Fact>
    Public Sub NewtonGivesTheCommentsExample()
        Dim w As New Wave()
        ' Here k0d = (2π/10)² · 10 / 9.8 ≈ 0.40, which gives kd ≈ 0.6806 and L = 2π·10/kd ≈ 92.32
        ' m.
        w.Newton(10, 10)
        Assert.Equal(0.6806, w.kd, 4)
        Assert.Equal(92.32, w.L, 2)
        ' C and k come from L and kd by dividing by T and d.
        Assert.Equal(w.L / 10, w.C, 9)
        Assert.Equal(w.kd / 10, w.k, 9)
        ' Group speed lies between half the phase speed and the full phase speed.
        Assert.InRange(w.Cg, w.C / 2, w.C)
    End Sub

    ' k0d = 0.40, 8.06 and 112.8: the three branches of Newton.
    <Theory>
    <InlineData(10, 10)>
    <InlineData(200, 10)>
    <InlineData(700, 5)>
    Public Sub NewtonSolvesTheDispersionRelation(d As Double, T As Double)
        Dim w As New Wave()
        w.Newton(d, T)
        Dim k0d As Double = (2 * Math.PI / T) ^ 2 * d / 9.8
        ' The solved kd must satisfy kd·tanh(kd) = k0d to six places in each branch.
        Assert.Equal(1, w.kd * Math.Tanh(w.kd) / k0d, 6)
    End Sub

    <Fact>
    Public Sub Newton3FallsBackToLinearAndGrowsWithHeight()
        Dim w As New Wave()
        w.Newton(10, 10)
        ' A height of 1e-6 m leaves the nonlinear correction negligible.
        w.Newton3(0.000001, 10, w.kd, w.k, w.C)
        Assert.Equal(w.C, w.C3, 6)
        Assert.Equal(w.Cg, w.Cg3, 6)
        ' L3 takes g = 9.81 where the rest takes 9.8.
        Assert.Equal(w.L * 9.81 / 9.8, w.L3, 6)
        Assert.Equal(0.000001, w.H3, 9)
        w.Newton3(1, 10, w.kd, w.k, w.C)
        Assert.True(w.C3 > w.C AndAlso w.L3 > w.L * 9.81 / 9.8 AndAlso w.H3 > 1)
        ' C3 and L3 share one correction: (C3 / C)^2 = L3 / L, g aside.
        Assert.Equal(w.L3 / (w.L * 9.81 / 9.8), (w.C3 / w.C) ^ 2, 6)
    End Sub

    <Fact>
    Public Sub GetZHasACrestTallerThanItsTroughIsDeep()
        Dim w As New Wave()
        w.Newton(10, 10)
        w.GetZ(1, 10, 0, 0, 0, 0, 0, w.kd, w.k)
        Dim crest As Double = w.retZ
        ' With the third argument at 5, half of T, the same point falls below zero.
        w.GetZ(1, 10, 5, 0, 0, 0, 0, w.kd, w.k)
        Assert.True(crest > 0.5 AndAlso w.retZ < 0 AndAlso crest > -w.retZ)
    End Sub

    <Fact>
    Public Sub GetZFollowsDirectionAndPhase()
        Dim w As New Wave()
        w.Newton(10, 10)
        w.GetZ(1, 10, 0, 20, 0, 0, 0, w.kd, w.k)
        Dim z As Double = w.retZ
        ' Moving 20 m along y with angle π/2 matches moving 20 m along x with angle 0.
        w.GetZ(1, 10, 0, 0, 20, Math.PI / 2, 0, w.kd, w.k)
        Assert.Equal(z, w.retZ, 9)
        ' A phase of 20k matches moving 20 m along x.
        w.GetZ(1, 10, 0, 0, 0, 0, 20 * w.k, w.kd, w.k)
        Assert.Equal(z, w.retZ, 9)
    End Sub
End Class
