' Mutable record of a team's current, target and gap performance; Gap is stored, not computed here
' from the other two.
Namespace CapacityPlanning
Public Class PerformanceGap
    Public Property TeamID As String
    Public Property CurrentPerformance As Double
    Public Property TargetPerformance As Double
    Public Property Gap As Double
    Public Property ImprovementPotential As Double
End Class
End Namespace
