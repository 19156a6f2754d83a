' Holds data-only model classes with no logic of their own. They cover health-and-safety report
' figures, per-requirement compliance counts, a workforce requirements forecast, productivity
' pattern analysis and scheduling constraints. The forecast nests confidence intervals, trend
' results, resource implications and a risk assessment. No class validates or derives its values.
' Collection properties start as Nothing, so callers must assign a list or dictionary before
' adding to it.
Namespace WorkforcePlanning
' Health and Safety Report Models
Public Class HealthAndSafetyReport
    Public Property Department As String
    Public Property ReportingPeriodStart As Date
    Public Property ReportingPeriodEnd As Date
    Public Property TotalWorkers As Integer
    Public Property IncidentCount As Integer
    Public Property SafetyScore As Double
    Public Property TrainingCompletionRate As Double
    Public Property EquipmentComplianceRate As Double
    Public Property Recommendations As List(Of String)

End Class

Public Class ComplianceRequirementMetrics
    Public Property RequirementID As String
    Public Property RequirementName As String
    Public Property ComplianceRate As Double
    Public Property CompliantWorkers As Integer
    ''' <summary>
    ''' ComplianceRate is stored apart from the two worker counts, and nothing here keeps the rate
    ''' consistent with them.
    ''' </summary>
    Public Property NonCompliantWorkers As Integer
    Public Property DueDate As Date
    Public Property Status As ComplianceStatus
End Class

' Requirements Management Models
Public Class WorkforceRequirementsForecast
    ''' <summary>
    ''' ForecastPeriod is a duration, not anchored to any start date.
    ''' </summary>
    Public Property ForecastPeriod As TimeSpan
    ''' <summary>
    ''' DailyRequirements and ConfidenceIntervals are separate Date-keyed dictionaries, and nothing
    ''' ties their key sets together. Date keys compare including the time of day, so 00:00 and
    ''' 09:00 on the same day are different keys.
    ''' </summary>
    Public Property DailyRequirements As Dictionary(Of Date, Integer)
    Public Property ConfidenceIntervals As Dictionary(Of Date, ConfidenceInterval)
    Public Property SkillRequirements As Dictionary(Of String, TrendAnalysisResult)
    Public Property ResourceImplications As ResourceImplicationSummary
    Public Property RiskAssessment As RiskAssessmentResult
    Public Property GeneratedDate As Date
    Public Property ModelAccuracy As Double
End Class

Public Class ConfidenceInterval
    Public Property LowerBound As Double
    Public Property UpperBound As Double
    Public Property ConfidenceLevel As Double
End Class

Public Class TrendAnalysisResult
    Public Property TrendDirection As TrendDirection
    Public Property RateOfChange As Double
    Public Property StatisticalSignificance As Double
End Class

Public Class ResourceImplicationSummary
    Public Property RequiredEquipment As Dictionary(Of String, Integer)
    Public Property TrainingNeeds As Dictionary(Of String, Integer)
    Public Property BudgetImpact As Decimal
End Class

Public Class RiskAssessmentResult
    Public Property OverallRiskScore As Double
    Public Property RiskFactors As List(Of RiskFactor)
    Public Property MitigationStrategies As List(Of String)
End Class

Public Class RiskFactor
    Public Property FactorName As String
    Public Property RiskLevel As Double
    Public Property Impact As Double
End Class

' Performance Optimization Models
Public Class ProductivityPatternAnalysis
    Public Property PeakProductivityDay As DayOfWeek
    ''' <summary>
    ''' PeakProductivityHour is a plain Integer, so no hour range is enforced here.
    ''' </summary>
    Public Property PeakProductivityHour As Integer
    Public Property MostProductiveSeason As String
    Public Property HourDayCorrelation As Double
    Public Property SeasonalVariation As Double
    Public Property TopPerformingTeams As List(Of String)
    Public Property LowPerformingTeams As List(Of String)
    Public Property ImprovementRecommendations As List(Of String)
    ''' <summary>
    ''' This uses the same TrendAnalysisResult type as the forecast's per-skill SkillRequirements
    ''' values.
    ''' </summary>
    Public Property TrendAnalysis As TrendAnalysisResult
    Public Property StatisticalSummary As StatisticalSummaryResult
End Class

Public Class StatisticalSummaryResult
    Public Property Mean As Double
    Public Property Median As Double
    Public Property StandardDeviation As Double
    ''' <summary>
    ''' Variance and StandardDeviation are set independently, and neither is computed from the
    ''' other.
    ''' </summary>
    Public Property Variance As Double
    Public Property Skewness As Double
    Public Property Kurtosis As Double
End Class


Public Class SchedulingConstraint
    Public Property ConstraintID As String
    Public Property ConstraintType As ConstraintType
    Public Property WorkerID As String
    Public Property ProjectID As String
    ''' <summary>
    ''' StartDate and EndDate are not checked for order, so an EndDate before StartDate is accepted.
    ''' </summary>
    Public Property StartDate As Date
    Public Property EndDate As Date
    Public Property Priority As ConstraintPriority
End Class

End Namespace
