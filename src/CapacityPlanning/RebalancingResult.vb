' Mutable result record of improvement figures, action counts, an elapsed TimeSpan, a nested
' impact record and follow-up strings.
Namespace CapacityPlanning
Public Class RebalancingResult
    Public Property WorkloadBalanceImprovement As Double
    Public Property SkillBalanceImprovement As Double
    Public Property PerformanceImprovement As Double
    ''' <summary>
    ''' Nothing here keeps ActionsExecuted at or below TotalActions.
    ''' </summary>
    Public Property ActionsExecuted As Integer
    Public Property TotalActions As Integer
    Public Property ExecutionTime As TimeSpan
    Public Property ImpactAssessment As RebalancingImpact
    Public Property FollowUpRecommendations As List(Of String)
End Class
End Namespace
