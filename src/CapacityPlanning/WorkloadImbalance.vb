' Mutable record for one worker's load; ImbalanceRatio is stored, not computed here from current
' and average load.
Namespace CapacityPlanning
Public Class WorkloadImbalance
    Public Property WorkerID As String
    Public Property CurrentLoad As Double
    Public Property AverageLoad As Double
    Public Property ImbalanceRatio As Double
    Public Property ImpactLevel As ImpactLevel
End Class
End Namespace
