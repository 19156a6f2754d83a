' Mutable record holding an overall and three component risk scores as Doubles; MitigationPlans
' starts as Nothing.
Namespace CapacityPlanning
Public Class CapacityRiskAssessment
    Public Property OverallRisk As Double
    Public Property WorkforceRisk As Double
    Public Property EquipmentRisk As Double
    Public Property FacilityRisk As Double
    Public Property MitigationPlans As List(Of String)
End Class
End Namespace
