Imports WorkforcePlanning
Imports Xunit

Public Class SchedulingTests
    ''' <summary>
    ''' Each snapshot sets only WorkerCount, listed in order from oldest to newest.
    ''' </summary>
    Private Shared Function History(ParamArray counts As Integer()) As List(Of WorkforceSnapshot)
        Return counts.Select(Function(count) New WorkforceSnapshot() With {.WorkerCount = count}).ToList()
    End Function

    Private Shared Function Shift(workerId As String, project As String) As ShiftAssignment
        ' Every shift falls on the same day and hour, inside the NoW1OnP1 window.
        Return New ShiftAssignment() With {.WorkerID = workerId, .AssignedProject = project, .ShiftDate = #2026-03-02 08:00#}
    End Function

    ''' <summary>
    ''' A single constraint keeps worker W1 off project P1 over two days, the second of them the
    ''' shift day.
    ''' </summary>
    Private Shared ReadOnly NoW1OnP1 As New ConstraintEvaluator(New List(Of SchedulingConstraint) From {
        New SchedulingConstraint() With {.WorkerID = "W1", .ProjectID = "P1", .StartDate = #2026-03-01#, .EndDate = #2026-03-02#}})

    <Fact>
    Public Sub ForecastDemandCarriesTheTrendLineOn()
        Dim forecaster As New DemandForecaster()
        ' Counts 10, 12, 14 rise by 2 a day, so the next three days are forecast as 16, 18 and 20,
        ' keyed from tomorrow.
        Dim forecast = forecaster.ForecastDemand(History(10, 12, 14), TimeSpan.FromDays(3))
        Assert.Equal({Date.Today.AddDays(1), Date.Today.AddDays(2), Date.Today.AddDays(3)}, forecast.Keys)
        Assert.Equal({16, 18, 20}, forecast.Values)
        ' Counts 6, 3, 0 fall by 3 a day, giving -3 for the next day, which must be clamped to 0.
        Assert.Equal({0}, forecaster.ForecastDemand(History(6, 3, 0), TimeSpan.FromDays(1)).Values)
        ' An empty history yields an empty forecast rather than an error.
        Assert.Empty(forecaster.ForecastDemand(History(), TimeSpan.FromDays(3)))
    End Sub

    <Fact>
    Public Sub PlanCapacityRoundsRequiredWorkforceUp()
        ' The required workforce is demand divided by 0.8, rounded up: 16 / 0.8 = 20, and 17 / 0.8
        ' = 21.25, which becomes 22.
        Dim plan = New DemandForecaster().PlanCapacity(New Dictionary(Of DateTime, Integer) From {{#2026-03-02#, 16}, {#2026-03-03#, 17}}, 0.8)
        Assert.Equal(#2026-03-02#, plan(#2026-03-02#).Period)
        Assert.Equal({20, 22}, plan.Values.Select(Function(requirement) requirement.RequiredWorkforce))
    End Sub

    <Fact>
    Public Sub GetConfidenceIsTheLastFitsRSquared()
        Dim forecaster As New DemandForecaster()
        ' Before any forecast, confidence is 0.
        Assert.Equal(0.0, forecaster.GetConfidence())
        forecaster.ForecastDemand(History(10, 12, 14), TimeSpan.FromDays(1))
        Assert.Equal(1.0, forecaster.GetConfidence(), 9)
        forecaster.ForecastDemand(History(10, 14, 10, 14), TimeSpan.FromDays(1))
        ' For 10, 14, 10, 14 at x = 0 to 3, the fitted slope is 4 / 5 = 0.8, so the explained sum
        ' of squares is 0.64 × 5 = 3.2 against a total of 16, and R² = 0.2.
        Assert.Equal(0.2, forecaster.GetConfidence(), 9)
        forecaster.ForecastDemand(History(7), TimeSpan.FromDays(1))
        ' A single snapshot must give exactly 1.0.
        Assert.Equal(1.0, forecaster.GetConfidence())
    End Sub

    <Fact>
    Public Sub ComplianceScoreCountsShiftsThatBreakNoConstraint()
        ' An empty list scores 1.0 rather than dividing by zero.
        Assert.Equal(1.0, NoW1OnP1.CalculateComplianceScore(New List(Of ShiftAssignment)))
        ' Only W1 on P1 breaks the constraint, so one shift of two passes.
        Assert.Equal(0.5, NoW1OnP1.CalculateComplianceScore(New List(Of ShiftAssignment) From {Shift("W1", "P1"), Shift("W1", "P2")}))
        Dim later = Shift("W1", "P1")
        ' Moving the shift a day past the constraint's end makes it compliant.
        later.ShiftDate = #2026-03-03#
        Assert.Equal(1.0, NoW1OnP1.CalculateComplianceScore(New List(Of ShiftAssignment) From {later}))
        ' This constraint has no ProjectID, and a shift on another project during its single day
        ' must still count as a breach.
        Dim anyProject As New ConstraintEvaluator(New List(Of SchedulingConstraint) From {
            New SchedulingConstraint() With {.WorkerID = "W1", .StartDate = #2026-03-02#, .EndDate = #2026-03-02#}})
        Assert.Equal(0.0, anyProject.CalculateComplianceScore(New List(Of ShiftAssignment) From {Shift("W1", "P2")}))
    End Sub

    <Fact>
    Public Sub TabuSearchSwapsWorkersIntoACompliantSchedule()
        Dim initial As New List(Of ShiftAssignment) From {Shift("W1", "P1"), Shift("W2", "P2")}
        ' The initial schedule scores 0.5, and swapping the two workers gives a score of 1.0.
        Dim result = New TabuSearchOptimizer(5, 3).Optimize(initial, AddressOf NoW1OnP1.CalculateComplianceScore)
        Assert.Equal({"W2:P1", "W1:P2"}, result.Select(Function(item) $"{item.WorkerID}:{item.AssignedProject}"))
        Assert.Equal(1.0, NoW1OnP1.CalculateComplianceScore(result))
        ' The input list and its items must be left unchanged.
        Assert.Equal("W1", initial(0).WorkerID)
        ' ShiftAssignment does not override Equals, so this checks that the result holds new
        ' objects, not the originals.
        Assert.DoesNotContain(result(0), initial)
    End Sub
End Class
