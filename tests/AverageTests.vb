''' <summary>
''' Each test drives one average through the Averages helper and checks the value after every Add,
''' together with Replace, snapshots and Reset. The theory runs one set of expectations against both
''' clsAverageWeighted and clsSMA.
''' </summary>
Public Class AverageTests
    Private Shared Function Averages(a As clsAverage, ParamArray values As Double()) As Double()
        Return values.Select(Function(v)
                                 a.Add(v)
                                 Return a.Average
                             End Function).ToArray()
    End Function

    <Fact>
    Public Sub Job3_MeanDeviationAndText()
        Dim a As New clsAverage(8)
        Assert.Equal(0, a.Average)
        Assert.Equal(0D, a.StandardDeviation)
        Assert.Null(a.ToStringArray)
        Assert.Equal("", a.ToOutput)
        Averages(a, 2, 4, 4, 4, 5, 5, 7, 9)
        ' The values 2,4,4,4,5,5,7,9 have mean 5, and their squared deviations sum to 32; 32 / 8 =
        ' 4 gives 2, so the population deviation is expected.
        Assert.Equal(5, a.Average)
        Assert.Equal(2D, a.StandardDeviation)
        Dim b As New clsAverage(2)
        Averages(b, 1, 3)
        Assert.Equal({"1" & vbCrLf, "3" & vbCrLf}, b.ToStringArray)
        Assert.Equal("1" & vbCrLf & "3" & vbCrLf, b.ToOutput)
    End Sub

    <Fact>
    Public Sub Job4_ExponentialMovesFromThePreviousAverage()
        Dim a As New clsAverageExponential(9)
        Dim steps = Averages(a, 10, 20)
        ' A size of 9 gives a weight of 2 / (9 + 1) = 0.2, starting from 0: 0.2 × 10 = 2, then 2 +
        ' 0.2 × (20 − 2) = 5.6.
        Assert.Equal(2.0, steps(0), 9)
        Assert.Equal(5.6, steps(1), 9)
        ' Each Replace is expected to start from the earlier average of 2, so both calls give 2 +
        ' 0.2 × 28 = 7.6 rather than compounding.
        a.Replace(30)
        a.Replace(30)
        Assert.Equal(7.6, a.Average, 9)
        a.SnapshotCreate()
        a.Add(50)
        a.SnapshotRestore()
        Assert.Equal(7.6, a.Average, 9)
        a.Reset()
        Averages(a, 10)
        Assert.Equal(2.0, a.Average, 9)
    End Sub

    <Theory, InlineData(GetType(clsAverageWeighted)), InlineData(GetType(clsSMA))>
    Public Sub Job5And6_WeightedSeedsThenLowersOlderWeights(kind As Type)
        Dim make = Function() CType(Activator.CreateInstance(kind, 3), clsAverage)
        Dim a = make()
        ' Until three values are held, the result is the plain mean (10, 40 gives 25). Once full,
        ' the weights apply: 10, 40, 70 gives 300 / 6 = 50, and 40, 70, 80 gives 420 / 6 = 70.
        Assert.Equal({10.0, 25, 50, 70}, Averages(a, 10, 40, 70, 80))
        a.Replace(20)
        ' 40, 70, 20 weighted 1, 2, 3
        Assert.Equal(40.0, a.Average, 9)
        a.SnapshotCreate()
        Averages(a, 1, 2)
        a.SnapshotRestore()
        Assert.Equal(40.0, a.Average, 9)
        ' 70, 20, 100 weighted 1, 2, 3
        Assert.Equal(410 / 6, Averages(a, 100).Single(), 9)
        Dim seeded = make()
        Averages(seeded, 10)
        seeded.Replace(20)
        ' Replace on a lone value leaves only 20, and adding 40 then gives the plain mean of 30.
        Assert.Equal({20.0, 30}, {seeded.Average, Averages(seeded, 40).Single()})
    End Sub
End Class
