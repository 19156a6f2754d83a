' Declares plain data holders for schedule optimization and validation results, completion
' forecasts, outsourced resource needs and capacity plans, with no logic of their own. The types
' nest: both result classes carry ConstraintViolation lists, alternative schedules are lists of
' ShiftAssignment, ResourceRequirement holds VendorOption and ResourceRiskAssessment objects, and
' CapacityPlan holds a CapacitySnapshot. None defines a constructor, so every list, dictionary and
' object property stays Nothing until a caller assigns it.
Namespace WeldaRo
Public Class ScheduleOptimizationResult
Public Property OptimizationScore As Double
Public Property ConstraintViolations As List(Of ConstraintViolation)
Public Property WorkerSatisfaction As Double
Public Property CostEfficiency As Double
Public Property FairnessIndex As Double
''' <summary>
''' Each inner list is one alternative schedule, given as its shift assignments; nothing here limits
''' or orders the outer list.
''' </summary>
Public Property AlternativeSchedules As List(Of List(Of ShiftAssignment))
Public Property ProblematicConstraints As List(Of SchedulingConstraint)
End Class

Public Class ConstraintViolation
Public Property ConstraintID As String
Public Property ViolationType As String
Public Property Severity As ConstraintPriority
Public Property Impact As String
End Class

Public Class ShiftAssignment
Public Property WorkerID As String
''' <summary>
''' ShiftDate, StartTime and EndTime are set independently, so callers must keep them consistent
''' with each other.
''' </summary>
Public Property ShiftDate As Date
Public Property StartTime As Date
Public Property EndTime As Date
Public Property ShiftType As ShiftType
Public Property AssignedProject As String
End Class

Public Class ScheduleValidationResult
Public Property IsValid As Boolean
Public Property Violations As List(Of ConstraintViolation)
Public Property ValidationTime As Date
End Class

Public Class CompletionForecast
Public Property ProjectID As String
Public Property MeanCompletionTime As Double
Public Property StandardDeviation As Double
Public Property Percentile90 As Double
Public Property Percentile10 As Double
Public Property OnTimeProbability As Double
Public Property RiskFactors As List(Of RiskFactor)
''' <summary>
''' Tuple items are read-only, so changing the interval means assigning a new Tuple, with the bounds
''' read as Item1 and Item2.
''' </summary>
Public Property ConfidenceInterval As Tuple(Of Double, Double)
Public Property SensitivityAnalysis As Dictionary(Of String, Double)
End Class

Public Class ResourceRequirement
Public Property ProjectID As String
Public Property ResourceType As String
Public Property RequiredQuantity As Integer
''' <summary>
''' InternalAvailable and ExternalRequired are not derived from RequiredQuantity here, so whoever
''' fills this object must keep the three in step.
''' </summary>
Public Property InternalAvailable As Integer
Public Property ExternalRequired As Integer
Public Property RecommendedVendors As List(Of VendorOption)
''' <summary>
''' Money uses Decimal, which avoids the binary rounding that the Double ratings and risks accept.
''' </summary>
Public Property EstimatedCost As Decimal
Public Property RiskAssessment As ResourceRiskAssessment
End Class

Public Class VendorOption
Public Property VendorID As String
Public Property VendorName As String
Public Property ResourceType As String
Public Property DailyRate As Decimal
Public Property QualityRating As Double
Public Property AvailableQuantity As Integer
Public Property AvailableFrom As Date
Public Property LeadTime As Integer
End Class

Public Class ResourceRiskAssessment
Public Property OverallRisk As Double
Public Property SupplyRisk As Double
Public Property CostRisk As Double
Public Property QualityRisk As Double
Public Property MitigationStrategies As List(Of String)
End Class

Public Class CapacityPlan
''' <summary>
''' The horizon is a duration, not an end date; callers add it to a start date themselves.
''' </summary>
Public Property PlanningHorizon As TimeSpan
Public Property CurrentCapacity As CapacitySnapshot
Public Property ProjectedRequirements As List(Of CapacityRequirement)
Public Property IdentifiedGaps As List(Of ResourceGap)
Public Property ProposedSolutions As List(Of GapSolution)
Public Property OptimizedAllocation As ResourceAllocation
Public Property RiskAssessment As CapacityRiskAssessment
Public Property FinancialImpact As FinancialImpactAnalysis
Public Property GeneratedDate As Date
Public Property ScenarioAnalysis As Dictionary(Of String, CapacityScenario)
End Class

Public Class CapacitySnapshot
Public Property TotalWorkforce As Integer
Public Property SkilledWorkers As Integer
''' <summary>
''' Key matching depends on the comparer chosen by whoever creates the dictionary.
''' </summary>
Public Property EquipmentCapacity As Dictionary(Of String, Integer)
Public Property FacilityCapacity As Double
Public Property UtilizationRate As Double
End Class
End Namespace
