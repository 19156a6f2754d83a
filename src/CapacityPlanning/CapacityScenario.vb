' Bundles a named scenario with snapshot, risk and financial records plus a Double likelihood;
' every reference property starts as Nothing.
Namespace CapacityPlanning
Public Class CapacityScenario
    Public Property ScenarioName As String
    Public Property CapacityMetrics As CapacitySnapshot
    Public Property RiskAssessment As CapacityRiskAssessment
    Public Property FinancialImpact As FinancialImpactAnalysis
    Public Property Likelihood As Double
End Class
End Namespace
