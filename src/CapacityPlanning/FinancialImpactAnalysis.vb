' Mutable record of investment figures: money amounts use Decimal, ROI a Double, and payback a
' TimeSpan.
Namespace CapacityPlanning
Public Class FinancialImpactAnalysis
    Public Property InitialInvestment As Decimal
    Public Property OngoingCosts As Decimal
    Public Property ExpectedROI As Double
    Public Property PaybackPeriod As TimeSpan
    Public Property NPV As Decimal
End Class
End Namespace
