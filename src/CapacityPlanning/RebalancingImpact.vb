' Mutable record of short- and long-term Double impacts, a risk level, a worker count and a
' Decimal cost.
Namespace CapacityPlanning
Public Class RebalancingImpact
    Public Property ShortTermImpact As Double
    Public Property LongTermImpact As Double
    Public Property RiskLevel As RiskLevel
    Public Property AffectedWorkers As Integer
    Public Property CostImplication As Decimal
End Class
End Namespace
