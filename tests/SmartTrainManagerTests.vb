Imports Xunit

Public Class SmartTrainManagerTests
    ''' <summary>
    ''' Every test class builds on this seeded manager, so the expected routes, positions and
    ''' conditions all come from Initialize.
    ''' </summary>
    Friend Shared Function Seeded() As SmartTrainManager
        Dim manager As New SmartTrainManager()
        manager.Initialize()
        Return manager
    End Function

    Friend Shared Function Route(manager As SmartTrainManager, trainId As String) As String
        ' Each train's route is read back as text from its report entry, which joins stations with
        ' " -> ".
        Return CStr(manager.GetTrainReport(trainId)("Route"))
    End Function

    <Fact>
    Public Sub InitializeSeedsAndResetSystemRestores()
        ' The seeded state has Train001 on A, B, C, D, E, Train002 at E and segment C at Warning.
        Dim manager = Seeded()
        Assert.Equal("A -> B -> C -> D -> E", Route(manager, "Train001"))
        Assert.Equal("E", manager.GetTrainReport("Train002")("CurrentPosition"))
        Assert.Contains("  C: Warning", manager.GenerateStatusReport())
        manager.UpdateTrainRoute("Train001", New List(Of String) From {"A", "C"})
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"C", 2}})
        manager.UpdateTrainPositions()
        ' Resetting restores the seeded route, position and conditions, and sets the status back
        ' to Ready.
        manager.ResetSystem()
        Assert.Equal("A -> B -> C -> D -> E", Route(manager, "Train001"))
        Assert.Equal("A", manager.GetTrainReport("Train001")("CurrentPosition"))
        Assert.Contains("  C: Warning", manager.GenerateStatusReport())
        Assert.StartsWith("System Status: Ready", manager.GenerateStatusReport())
        ' Reset does not clear the history, so the earlier route change stays logged next to a
        ' second entry.
        Assert.Equal(2, manager.GetRouteChangeHistory().Count)
    End Sub

    <Fact>
    Public Sub FindOptimalRouteCheapestOrEmpty()
        Dim manager = Seeded()
        ' The cheapest route from A to E skips C.
        Assert.Equal({"A", "B", "D", "E"}, manager.FindOptimalRoute("Train001", "E"))
        ' An unknown destination gives an empty route rather than an error.
        Assert.Empty(manager.FindOptimalRoute("Train001", "Z"))
    End Sub

    <Fact>
    Public Sub UpdateTrainRouteValidatesAndLogs()
        Dim manager = Seeded()
        Assert.True(manager.ValidateRoute("Train001", New List(Of String) From {"A", "B", "D"}))
        ' A to D is rejected, as is an empty route.
        Assert.False(manager.ValidateRoute("Train001", New List(Of String) From {"A", "D"}))
        Assert.False(manager.ValidateRoute("Train001", New List(Of String)))
        manager.UpdateTrainRoute("Train001", New List(Of String) From {"A", "C"})
        ' An unknown train is ignored and nothing is logged for it.
        manager.UpdateTrainRoute("Unknown", New List(Of String) From {"A"})
        Assert.Equal("A -> C", Route(manager, "Train001"))
        Dim history = manager.GetRouteChangeHistory()
        Assert.Single(history)
        Assert.EndsWith("Route changed for Train001", history(0))
        ' The returned history is a copy, so clearing it leaves the manager's log intact; only
        ' ClearRouteChangeHistory empties that log.
        history.Clear()
        Assert.Single(manager.GetRouteChangeHistory())
        manager.ClearRouteChangeHistory()
        Assert.Empty(manager.GetRouteChangeHistory())
    End Sub

    <Fact>
    Public Sub TrackConditionsDriveSpeedAndMaintenance()
        Dim manager = Seeded()
        ' With A in good condition the speed factor is 1.0.
        Assert.Equal(1.0, manager.GetSpeedAdjustment("Train001"))
        ' Z is not a track segment, so it is ignored and never shows up in the status report.
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"A", 2}, {"Z", 2}})
        ' Condition 2 on Train001's segment A gives a speed factor of 0.4.
        Assert.Equal(0.4, manager.GetSpeedAdjustment("Train001"))
        ' Recommendations come out in segment order: immediate maintenance for A at 2, recommended
        ' maintenance for C at 1.
        Assert.Equal({"Immediate maintenance required for track A", "Maintenance recommended for track C"}, manager.GetMaintenanceRecommendations())
        Assert.DoesNotContain("Z:", manager.GenerateStatusReport())
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"A", 1}})
        Assert.Equal(0.7, manager.GetSpeedAdjustment("Train001"))
        ' The out-of-range condition 7 gives 0.5, different from the factors for 1 and 2.
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"A", 7}})
        Assert.Equal(0.5, manager.GetSpeedAdjustment("Train001"))
    End Sub

    <Fact>
    Public Sub DetectsAndPredictsConflicts()
        Dim manager = Seeded()
        ' Train001 and Train003 both start at A, which is the one current conflict.
        Assert.Equal({"Conflict at position A"}, manager.DetectConflicts())
        ' Looking 4 minutes ahead finds meetings at C after 2 minutes and at E after 4.
        Assert.Equal({"Predicted conflict at C in 2 minutes", "Predicted conflict at E in 4 minutes"}, manager.PredictConflicts(4))
    End Sub

    <Fact>
    Public Sub UpdateTrainPositionsAndRunSimulationStep()
        Dim manager = Seeded()
        ' One step moves Train003 to C and Train001 to B.
        manager.UpdateTrainPositions()
        Assert.Equal({"Train003"}, manager.GetTrainsAtStation("C"))
        Assert.Equal({"Train001"}, manager.GetTrainsAtStation("B"))
        ' Three more steps bring Train001 to E, the end of its route, and the warning on C stays.
        manager.RunSimulation(3)
        Assert.Equal("E", manager.GetTrainReport("Train001")("CurrentPosition"))
        Assert.Contains("  C: Warning", manager.GenerateStatusReport())
    End Sub

    <Fact>
    Public Sub ReportsAndStatistics()
        Dim manager = Seeded()
        Dim report = manager.GenerateStatusReport()
        Assert.Contains("  Train003: A", report)
        Assert.Contains("Active Conflicts: 1", report)
        Dim stats = manager.GetSystemStatistics()
        Assert.Equal(3, stats("TotalTrains"))
        Assert.Equal(1, stats("ActiveConflicts"))
        ' No train is off its route in the seeded state, so efficiency is 100.
        Assert.Equal(100.0, stats("SystemEfficiency"))
        Assert.Empty(manager.CheckSystemHealth())
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"E", 2}})
        manager.UpdateTrainRoute("Train003", New List(Of String) From {"A", "E"})
        ' The health check lists route problems before trains on critical segments: Train003's A,
        ' E route is invalid, and Train002 stands on E, which is now at condition 2.
        Assert.Equal({"Invalid route for train Train003", "Train Train002 at critical track segment E"}, manager.CheckSystemHealth())
        Dim train = manager.GetTrainReport("Train001")
        Assert.Equal(3, train("Priority"))
        Assert.Equal(True, train("RouteValid"))
        ' An unknown train gives an empty report.
        Assert.Empty(manager.GetTrainReport("Unknown"))
        Assert.Equal({"Train001", "Train003"}, manager.GetTrainsAtStation("A"))
        ' A fresh manager is used because this manager's routes and conditions have changed, and
        ' the average cost is compared to two decimal places.
        Assert.Equal(3.83, Seeded().CalculateAverageRouteCost(), 2)
    End Sub

    <Fact>
    Public Sub PrioritiesAndRouteOptimization()
        Dim manager = Seeded()
        ' Priorities are clamped to the range 1 to 10, and an unknown train reads as 10.
        manager.SetTrainPriority("Train001", 0)
        manager.SetTrainPriority("Train002", 15)
        Assert.Equal(1, manager.GetTrainPriority("Train001"))
        Assert.Equal(10, manager.GetTrainPriority("Train002"))
        Assert.Equal(10, manager.GetTrainPriority("Unknown"))
        ' Route optimisation moves both trains that start at A onto A, B, D, E.
        manager.OptimizeRoutes()
        Assert.Equal("A -> B -> D -> E", Route(manager, "Train001"))
        Assert.Equal("A -> B -> D -> E", Route(manager, "Train003"))
        Dim byPriority = Seeded()
        byPriority.OptimizeRoutesByPriority()
        Assert.Equal("A -> B -> D -> E", Route(byPriority, "Train003"))
    End Sub

    <Fact>
    Public Sub EmergencyStopAndExport()
        Dim manager = Seeded()
        ' The emergency stop sets the status text and is logged as the last history entry.
        manager.EmergencyStop()
        Assert.StartsWith("System Status: Emergency Stop", manager.GenerateStatusReport())
        Assert.EndsWith("EMERGENCY STOP ACTIVATED", manager.GetRouteChangeHistory().Last())
        Dim xml = manager.ExportToXml()
        Assert.Contains("<SystemStatus>Emergency Stop</SystemStatus>", xml)
        ' The export lists each route as comma-separated stations and each track by its condition
        ' number.
        Assert.Contains("<Train id=""Train003"">A,C,E</Train>", xml)
        Assert.Contains("<Track id=""C"">1</Track>", xml)
    End Sub
End Class
