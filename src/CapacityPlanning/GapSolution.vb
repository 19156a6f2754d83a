' Describes one candidate solution by strategy, resources, duration, Decimal cost and risk level;
' RequiredResources starts as Nothing.
Namespace CapacityPlanning
Public Class GapSolution
    Public Property SolutionID As String
    Public Property SolutionType As CapacityStrategy

    Public Property RequiredResources As Dictionary(Of String, Integer)
    Public Property ImplementationTime As TimeSpan
    Public Property Cost As Decimal
    Public Property RiskLevel As RiskLevel
End Class
End Namespace
