Imports Xunit

Public Class ForecastTests
    <Fact>
    Public Sub ForecastLoadFollowsTheDailyPeaksFromTheCurrentHour()
        ' The time is captured before the call so the first slot can be bounded on both sides: it
        ' must fall between one hour after this moment and one hour after the call returns,
        ' whatever the clock reads when the test runs.
        Dim before = DateTime.Now
        Dim forecasts = SmartTrainManagerTests.Seeded().ForecastLoad(24)
        Assert.Equal(24, forecasts.Count)
        Assert.InRange(forecasts(0).TimeSlot, before.AddHours(1), DateTime.Now.AddHours(1))
        ' Each of the 23 gaps between neighbouring slots must be 3600 seconds, compared to one
        ' decimal place, so the 24 slots form an unbroken hourly run.
        Assert.All(Enumerable.Range(1, 23), Sub(i) Assert.Equal(3600, (forecasts(i).TimeSlot - forecasts(i - 1).TimeSlot).TotalSeconds, 1))
        Assert.All(forecasts, Sub(item) Assert.InRange(item.PredictedLoad, 0, 100))
        ' Single throws unless exactly one slot has the given clock hour, so this also checks that
        ' 24 hourly slots cover every hour once.
        Dim loadAt = Function(hour As Integer) forecasts.Single(Function(item) item.TimeSlot.Hour = hour).PredictedLoad
        ' The morning hour must forecast more load than the small hours, and the evening hour more
        ' than early afternoon.
        Assert.True(loadAt(8) > loadAt(3))
        Assert.True(loadAt(18) > loadAt(13))
    End Sub

    <Fact>
    Public Sub PredictTrainDelayGrowsWithTrackCondition()
        Dim manager = SmartTrainManagerTests.Seeded()
        Dim good = manager.PredictTrainDelay("Train003", 2)
        Assert.Equal("Train003", good.TrainID)
        Assert.InRange(good.ConfidenceLevel, 0.0, 1.0)
        Assert.InRange(good.ValidUntil, DateTime.Now.AddHours(2).AddSeconds(-5), DateTime.Now.AddHours(2))
        ' Segment A is set to condition 1 between the two predictions, and the later delay must
        ' exceed the first by more than a minute.
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"A", 1}})
        Dim warning = manager.PredictTrainDelay("Train003", 2)
        Assert.True(warning.PredictedDelayMinutes > good.PredictedDelayMinutes + 1)
        Assert.Throws(Of KeyNotFoundException)(Function() manager.PredictTrainDelay("Unknown", 2))
    End Sub

    <Fact>
    Public Sub OptimizeTrafficFlowFindsOverloadedStations()
        Dim result = SmartTrainManagerTests.Seeded().OptimizeTrafficFlow()
        Assert.Equal(3, result.TotalTrainsOptimized)
        ' Only A and E count as bottlenecks, each carrying 3 trains against a capacity of 2, which
        ' gives a severity of 3 / 2 = 1.5.
        Assert.Equal("A 3/2 1.5 E 3/2 1.5", String.Join(" ", result.IdentifiedBottlenecks.Select(Function(item) $"{item.SegmentID} {item.CurrentLoad}/{item.Capacity} {item.Severity}")))
    End Sub
End Class
