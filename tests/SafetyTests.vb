Imports Xunit

Public Class SafetyTests
    <Fact>
    Public Sub HandleEmergencyDelaysLaterTrainsOfASharedPriority()
        Dim manager = SmartTrainManagerTests.Seeded()
        ' With the seeded priorities no train is delayed, so the history stays empty.
        manager.HandleEmergency()
        Assert.Empty(manager.GetRouteChangeHistory())
        ' Setting Train003 to priority 3 gives it the same priority as Train001, and the one
        ' logged change is a 7.5-minute delay for Train003.
        manager.SetTrainPriority("Train003", 3)
        manager.HandleEmergency()
        Assert.EndsWith(": Delay Train003 by 7.5 minutes", manager.GetRouteChangeHistory().Single())
    End Sub

    <Fact>
    Public Sub AssessRealTimeSafetyRecommendsActionsAndRanksRisk()
        Dim manager = SmartTrainManagerTests.Seeded()
        Dim assessment = manager.AssessRealTimeSafety()
        ' Recommendations are cast to SafetyAction, so every item must be one.
        Dim actions = assessment.Recommendations.Cast(Of SmartTrainManager.SafetyAction)().ToList()
        Assert.Equal(2, actions.Count)
        ' Braking must come before the speed cut, and the speed cut's parameter must be 36,
        ' compared to six decimal places.
        Assert.Equal(SmartTrainManager.SafetyActionType.ApplyBrakes, actions(0).ActionType)
        Assert.Equal(SmartTrainManager.SafetyActionType.ReduceSpeed, actions(1).ActionType)
        Assert.Equal(36.0, actions(1).ParameterValue, 6)
        ' No segment is critical under the seeded conditions.
        Assert.Empty(assessment.CriticalSegments)
        ' Train001 and Train003 both start at A, where the seeded conflict is, and they are the
        ' two high-risk trains; they are sorted by ID because their order is not checked.
        Assert.Equal({"Train001", "Train003"}, assessment.HighRiskTrains.Select(Function(risk) risk.TrainID).OrderBy(Function(id) id))
        ' The last high-risk train's risk level must be above the overall score.
        Assert.True(assessment.HighRiskTrains.Last().RiskLevel > assessment.OverallRiskScore)

        ' One position step moves the trains, and setting D to condition 2 makes D the only
        ' critical segment, which must bring an EmergencyStop into the recommendations.
        manager.UpdateTrainPositions()
        manager.UpdateTrackConditions(New Dictionary(Of String, Integer) From {{"D", 2}})
        assessment = manager.AssessRealTimeSafety()
        Assert.Equal({"D"}, assessment.CriticalSegments)
        Assert.Contains(assessment.Recommendations.Cast(Of SmartTrainManager.SafetyAction)(), Function(action) action.ActionType = SmartTrainManager.SafetyActionType.EmergencyStop)
    End Sub

    <Fact>
    Public Sub CoordinateEmergencyPlansEvacuationToSafeStations()
        Dim plan = SmartTrainManagerTests.Seeded().CoordinateEmergency(SmartTrainManager.EmergencyCategory.Fire, "C")
        ' A fire at C affects all three trains in the seeded state.
        Assert.Equal({"Train001", "Train002", "Train003"}, plan.AffectedTrains)
        ' One evacuation route leads to each other station, A, B, D and E, in that order, and each
        ' takes one minute.
        Assert.Equal({"A", "B", "D", "E"}, plan.EvacuationRoutes.Select(Function(route) route.Destination))
        Assert.All(plan.EvacuationRoutes, Sub(route) Assert.Equal(TimeSpan.FromMinutes(1), route.EstimatedTime))
        ' The route to E goes straight from C.
        Assert.Equal({"C", "E"}, plan.EvacuationRoutes.Last().Path)
        Dim manager = SmartTrainManagerTests.Seeded()
        manager.UpdateTrainPositions()
        ' After one step only Train002 is affected by a fire at A, and the evacuation routes start
        ' at A and lead to B, D and E.
        Dim later = manager.CoordinateEmergency(SmartTrainManager.EmergencyCategory.Fire, "A")
        Assert.Equal({"Train002"}, later.AffectedTrains)
        Assert.Equal({"B", "D", "E"}, later.EvacuationRoutes.Select(Function(route) route.Destination))
        Assert.Equal({"A", "C", "E"}, later.EvacuationRoutes.Last().Path)
    End Sub

    <Fact>
    Public Sub CreateAuditTrailChainsEveryRecordToTheOnesBefore()
        Dim first, second As List(Of SmartTrainManager.AuditRecord)
        Dim manager As SmartTrainManager
        ' Both managers are rebuilt until their trails have the same timestamps, so the hash
        ' differences checked below cannot come from timing.
        Do
            manager = SmartTrainManagerTests.Seeded()
            Dim changed = SmartTrainManagerTests.Seeded()
            ' The two managers differ only in their first operation: an emergency stop on one, a
            ' reset on the other.
            manager.EmergencyStop()
            changed.ResetSystem()
            For Each other In {manager, changed}
                other.UpdateTrainRoute("Train001", New List(Of String) From {"A", "B"})
                other.UpdateTrainRoute("Train002", New List(Of String) From {"E", "D"})
            Next
            first = manager.CreateAuditTrail()
            second = changed.CreateAuditTrail()
        Loop Until first.Select(Function(record) record.Timestamp).SequenceEqual(second.Select(Function(record) record.Timestamp))
        ' Operation IDs count up from 1 as strings.
        Assert.Equal({"1", "2", "3"}, first.Select(Function(record) record.OperationID))
        Assert.Equal({"EMERGENCY STOP ACTIVATED", "Route changed for Train001", "Route changed for Train002"}, first.Select(Function(record) record.OperationType))
        ' After the first record, both trails hold the same operation types.
        Assert.Equal(first.Select(Function(record) record.OperationType).Skip(1), second.Select(Function(record) record.OperationType).Skip(1))
        ' Every hash differs between the trails, including records 2 and 3, which match in type
        ' and timestamp, so each hash must depend on the records before it.
        Assert.All(Enumerable.Range(0, 3), Sub(i) Assert.NotEqual(first(i).Hash, second(i).Hash))
        ' Building the trail again gives the same hashes, so it depends only on the logged
        ' history.
        Assert.Equal(first.Select(Function(record) record.Hash), manager.CreateAuditTrail().Select(Function(record) record.Hash))
    End Sub
End Class
