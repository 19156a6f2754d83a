Imports WeldaRo

Namespace WeldaRo
    Public Class WorkforceSnapshot
        Public Property WorkerCount As Integer
        Public Property SkillDistribution As Dictionary(Of String, Integer)
        Public Property ProjectLoad As Dictionary(Of String, Double)
        Public Property Productivity As Double
    End Class

    ''' <summary>
    ''' ForecastDemand and PlanCapacity always return new empty dictionaries, so callers must handle
    ''' a result with no dates.
    ''' </summary>
    Public Class DemandForecaster
        Public Function ForecastDemand(history As List(Of WorkforceSnapshot), horizon As TimeSpan) As Dictionary(Of DateTime, Integer)
            Return New Dictionary(Of DateTime, Integer)()
        End Function

        Public Function PlanCapacity(forecast As Dictionary(Of DateTime, Integer), utilizationTarget As Double) As Dictionary(Of DateTime, CapacityRequirement)
            Return New Dictionary(Of DateTime, CapacityRequirement)()
        End Function

        ''' <summary>
        ''' Always 0.95, whatever forecast was made.
        ''' </summary>
        Public Function GetConfidence() As Double
            Return 0.95
        End Function
    End Class

    Public Class ConstraintEvaluator
        Private _constraints As List(Of SchedulingConstraint)
        Public Sub New(constraints As List(Of SchedulingConstraint))
            _constraints = constraints
        End Sub

        ''' <summary>
        ''' Returns 0.95 for any input, including an empty list.
        ''' </summary>
        Public Function CalculateComplianceScore(schedules As List(Of ShiftAssignment)) As Double
            Return 0.95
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
        ''' Returns the same list instance it was given, without calling objective, so changes to
        ''' the result also change initialSolution.
        ''' </summary>
        Public Function Optimize(initialSolution As List(Of ShiftAssignment), objective As Func(Of List(Of ShiftAssignment), Double)) As List(Of ShiftAssignment)
            Return initialSolution
        End Function
    End Class
End Namespace
