Imports WeldaRo

Namespace WeldaRo
    Public Class WorkforceSnapshot
        Public Property WorkerCount As Integer
        Public Property SkillDistribution As Dictionary(Of String, Integer)
        Public Property ProjectLoad As Dictionary(Of String, Double)
        Public Property Productivity As Double
    End Class

    ''' <summary>
    ''' ForecastDemand returns an empty dictionary for an empty history, so callers must handle a
    ''' result with no dates.
    ''' </summary>
    Public Class DemandForecaster
        Private _confidence As Double

        ''' <summary>
        ''' Carries the least-squares line through the snapshots' WorkerCount values (the index as
        ''' time) on to each of horizon.Days days from tomorrow, rounded and never below 0.
        ''' </summary>
        Public Function ForecastDemand(history As List(Of WorkforceSnapshot), horizon As TimeSpan) As Dictionary(Of DateTime, Integer)
            Dim forecast As New Dictionary(Of DateTime, Integer)()
            If history.Count = 0 Then Return forecast

            Dim counts As Double() = history.Select(Function(snapshot) CDbl(snapshot.WorkerCount)).ToArray()
            Dim meanIndex As Double = (counts.Length - 1) / 2
            Dim meanCount As Double = counts.Average()
            Dim spread As Double = Enumerable.Range(0, counts.Length).Sum(Function(i) (i - meanIndex) ^ 2)
            Dim slope As Double = If(spread > 0, Enumerable.Range(0, counts.Length).Sum(Function(i) (i - meanIndex) * (counts(i) - meanCount)) / spread, 0)
            Dim line As Func(Of Double, Double) = Function(index) meanCount + slope * (index - meanIndex)

            Dim totalSquares As Double = counts.Sum(Function(count) (count - meanCount) ^ 2)
            Dim residualSquares As Double = Enumerable.Range(0, counts.Length).Sum(Function(i) (counts(i) - line(i)) ^ 2)
            _confidence = If(totalSquares > 0, Math.Max(0, 1 - residualSquares / totalSquares), 1)

            For day As Integer = 0 To horizon.Days - 1
                forecast(Date.Today.AddDays(day + 1)) = Math.Max(0, CInt(Math.Round(line(counts.Length + day))))
            Next
            Return forecast
        End Function

        ''' <summary>
        ''' The workforce each date needs so that its demand fills utilizationTarget of it.
        ''' </summary>
        Public Function PlanCapacity(forecast As Dictionary(Of DateTime, Integer), utilizationTarget As Double) As Dictionary(Of DateTime, CapacityRequirement)
            Return forecast.ToDictionary(Function(entry) entry.Key, Function(entry) New CapacityRequirement() With {
                .Period = entry.Key,
                .RequiredWorkforce = CInt(Math.Ceiling(entry.Value / utilizationTarget))
            })
        End Function

        ''' <summary>
        ''' The R squared of the last ForecastDemand line, between 0 and 1; 0 before any forecast.
        ''' </summary>
        Public Function GetConfidence() As Double
            Return _confidence
        End Function
    End Class

    Public Class ConstraintEvaluator
        Private _constraints As List(Of SchedulingConstraint)
        Public Sub New(constraints As List(Of SchedulingConstraint))
            _constraints = constraints
        End Sub

        ''' <summary>
        ''' The share of assignments that break no constraint; an empty list scores 1. A constraint
        ''' forbids its worker any shift from StartDate to EndDate, both included, on its project
        ''' only when one is given.
        ''' </summary>
        Public Function CalculateComplianceScore(schedules As List(Of ShiftAssignment)) As Double
            If schedules.Count = 0 Then Return 1
            Dim compliant As Integer = schedules.Where(Function(shift) Not _constraints.Any(Function(constraint) constraint.WorkerID = shift.WorkerID AndAlso
                shift.ShiftDate.Date >= constraint.StartDate.Date AndAlso shift.ShiftDate.Date <= constraint.EndDate.Date AndAlso
                (String.IsNullOrEmpty(constraint.ProjectID) OrElse constraint.ProjectID = shift.AssignedProject))).Count()
            Return compliant / schedules.Count
        End Function
    End Class

    Public Class TabuSearchOptimizer
        Private _maxIterations As Integer
        Private _tabuListSize As Integer
        Public Sub New(maxIterations As Integer, tabuListSize As Integer)
            _maxIterations = maxIterations
            _tabuListSize = tabuListSize
        End Sub

        ''' <summary>
        ''' Maximizes objective: each step moves to the best swap of WorkerID between two
        ''' assignments that is not tabu, and makes that swap tabu. Returns copies of the best
        ''' solution seen; initialSolution and its items stay unchanged.
        ''' </summary>
        Public Function Optimize(initialSolution As List(Of ShiftAssignment), objective As Func(Of List(Of ShiftAssignment), Double)) As List(Of ShiftAssignment)
            Dim current As List(Of ShiftAssignment) = CopySolution(initialSolution)
            Dim best As List(Of ShiftAssignment) = CopySolution(current)
            Dim bestScore As Double = objective(best)
            Dim tabuList As New Queue(Of Tuple(Of Integer, Integer))()

            For iteration As Integer = 1 To _maxIterations
                Dim stepSolution As List(Of ShiftAssignment) = Nothing
                Dim stepScore As Double = Double.MinValue
                Dim stepSwap As Tuple(Of Integer, Integer) = Nothing

                For first As Integer = 0 To current.Count - 2
                    For second As Integer = first + 1 To current.Count - 1
                        Dim swap As New Tuple(Of Integer, Integer)(first, second)
                        If Not tabuList.Contains(swap) Then
                            Dim candidate As List(Of ShiftAssignment) = CopySolution(current)
                            candidate(first).WorkerID = current(second).WorkerID
                            candidate(second).WorkerID = current(first).WorkerID
                            Dim score As Double = objective(candidate)
                            If score > stepScore Then
                                stepSolution = candidate
                                stepScore = score
                                stepSwap = swap
                            End If
                        End If
                    Next
                Next

                If stepSolution Is Nothing Then Exit For
                current = stepSolution
                tabuList.Enqueue(stepSwap)
                If tabuList.Count > _tabuListSize Then tabuList.Dequeue()
                If stepScore > bestScore Then
                    best = CopySolution(current)
                    bestScore = stepScore
                End If
            Next

            Return best
        End Function

        Private Shared Function CopySolution(solution As List(Of ShiftAssignment)) As List(Of ShiftAssignment)
            Return solution.Select(Function(shift) New ShiftAssignment() With {
                .WorkerID = shift.WorkerID,
                .ShiftDate = shift.ShiftDate,
                .StartTime = shift.StartTime,
                .EndTime = shift.EndTime,
                .ShiftType = shift.ShiftType,
                .AssignedProject = shift.AssignedProject
            }).ToList()
        End Function
    End Class
End Namespace
