Imports Xunit

Public Class RouteJobTests
    ''' <summary>
    ''' Both helpers pass straight through to the shared helpers in SmartTrainManagerTests, so every
    ''' route test starts from the same seeded state.
    ''' </summary>
    Private Shared Function Seeded() As SmartTrainManager
        Return SmartTrainManagerTests.Seeded()
    End Function

    Private Shared Function Route(manager As SmartTrainManager, trainId As String) As String
        Return SmartTrainManagerTests.Route(manager, trainId)
    End Function

    <Fact>
    Public Sub FindOptimalRouteCostsEverySimplePath()
        Dim manager = Seeded()
        ' From Train002's end, E, the cheapest path back to A is the reverse of A, B, D, E.
        Assert.Equal({"E", "D", "B", "A"}, manager.FindOptimalRoute("Train002", "A"))
        ' Raising B and D to 2 and setting C to 0 makes the path through C the cheapest.
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"B", 2}, {"D", 2}, {"C", 0}})
        Assert.Equal({"E", "C", "A"}, manager.FindOptimalRoute("Train002", "A"))
    End Sub

    <Fact>
    Public Sub ResolveConflictsReroutesLowerPriorityFromItsStart()
        Dim manager = Seeded()
        ' Train003's seeded route is already A, C, E, as the export test shows, so only Train001
        ' is rerouted and only one change is logged.
        manager.ResolveConflicts()
        Assert.Equal("A -> C -> E", Route(manager, "Train001"))
        Assert.Equal("A -> C -> E", Route(manager, "Train003"))
        Assert.EndsWith("Route changed for Train001", manager.GetRouteChangeHistory().Single())
    End Sub

    <Fact>
    Public Sub CalculateSystemEfficiencyCountsTrainsOffTheirRoute()
        Dim manager = Seeded()
        Assert.Equal(100.0, manager.CalculateSystemEfficiency())
        manager.UpdateTrainRoute("Train003", New List(Of String) From {"B", "D"})
        ' Giving Train003 a route of B, D, which does not start where the train stands at A, drops
        ' efficiency to 64.17, compared to two decimal places.
        Assert.Equal(64.17, manager.CalculateSystemEfficiency(), 2)
    End Sub

    <Fact>
    Public Sub HillClimbingKeepsAValidRouteWithTheSameEnds()
        Dim manager = Seeded()
        ' The detour through C, B and D gives hill climbing room to improve.
        manager.UpdateTrainRoute("Train001", New List(Of String) From {"A", "C", "B", "D", "E"})
        Dim result = manager.OptimizeRouteByHillClimbing("Train001", 50)
        Assert.True(manager.ValidateRoute("Train001", result))
        Assert.Equal("A", result.First())
        Assert.Equal("E", result.Last())
        ' The stored route keeps the detour, so the climbed route is only returned and never
        ' written back.
        Assert.Equal("A -> C -> B -> D -> E", Route(manager, "Train001"))
        ' Without an iteration count, Train003's route stays A, C, E.
        Assert.Equal({"A", "C", "E"}, manager.OptimizeRouteByHillClimbing("Train003"))
    End Sub

    <Fact>
    Public Sub PredictMaintenanceNeedsRanksRiskWithinTheHorizon()
        Dim manager = Seeded()
        Dim schedules = manager.PredictMaintenanceNeeds(30)
        ' With a 30-day horizon, the expected order is B and D at Normal, then A, C and E at High.
        Assert.Equal("B:Normal D:Normal A:High C:High E:High", String.Join(" ", schedules.Select(Function(item) $"{item.SegmentID}:{item.Priority}")))
        ' Each scheduled date, rounded to whole days from now, lines up with the order above.
        Assert.Equal({20, 20, 15, 14, 18}, schedules.Select(Function(item) CInt(Math.Round((item.ScheduledDate - DateTime.Now).TotalDays))))
        ' The fourth schedule, segment C, is expected to take 2 + 0.65 × 4 = 4.6 hours.
        Assert.Equal(TimeSpan.FromHours(2 + 0.65 * 4), schedules(3).EstimatedDuration)
        ' C is due in 14 days, so a 14-day horizon keeps it and drops the others.
        Assert.Equal({"C"}, manager.PredictMaintenanceNeeds(14).Select(Function(item) item.SegmentID))
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"B", 2}})
        ' Setting B to condition 2 makes its schedule Critical, and it then comes last.
        Assert.Equal(SmartTrainManager.MaintenancePriority.Critical, manager.PredictMaintenanceNeeds(30).Last().Priority)
    End Sub

    <Fact>
    Public Sub RerouteDynamicallyAvoidsForeseenHotspots()
        Dim manager = Seeded()
        manager.RerouteDynamically()
        ' Train002's route is the reverse of the other two, and all three avoid C.
        Assert.Equal("A -> B -> D -> E", Route(manager, "Train001"))
        Assert.Equal("E -> D -> B -> A", Route(manager, "Train002"))
        Assert.Equal("A -> B -> D -> E", Route(manager, "Train003"))
    End Sub

    <Fact>
    Public Sub ImportFromXmlRestoresExportedRoutesAndConditions()
        Dim manager = Seeded()
        ' The export is taken before the route and condition changes, so importing it must undo
        ' both.
        Dim xml = manager.ExportToXml()
        manager.UpdateTrainRoute("Train001", New List(Of String) From {"A", "C"})
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"C", 2}})
        manager.ImportFromXml(xml)
        Assert.Equal("A -> B -> C -> D -> E", Route(manager, "Train001"))
        Assert.Contains("  C: Warning", manager.GenerateStatusReport())
        Assert.StartsWith("System Status: Data Imported", manager.GenerateStatusReport())
        ' The import is logged as the last history entry.
        Assert.EndsWith("System data imported from XML", manager.GetRouteChangeHistory().Last())
    End Sub
End Class
