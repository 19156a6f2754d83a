' Plain data classes for workforce allocation records, with no methods or validation, so every
' field is an auto-property that callers fill and read directly. Unset properties keep type
' defaults: Nothing for strings and lists, zero for numbers, and DateTime.MinValue for dates.
' EmergencyReallocation holds WorkerReassignment records through its ReassignedWorkers list.
' Trend, rating and incident fields use the TrendDirection, PerformanceRating, IncidentCategory
' and IncidentSeverity types.
Namespace Workforce
''' <summary>
''' Resource conflict model
''' </summary>
Public Class ResourceConflict
    ''' <summary>
    ''' Identifiers are free strings, and nothing here checks that they match existing projects or
    ''' resources.
    ''' </summary>
    Public Property ProjectID As String
    Public Property ResourceID As String
    ''' <summary>
    ''' The shortfall is not computed here; for example, Required 5 and Available 3 must be compared
    ''' by the caller to get a gap of 2.
    ''' </summary>
    Public Property RequiredQuantity As Integer
    Public Property AvailableQuantity As Integer
    Public Property ConflictDate As DateTime
End Class

''' <summary>
''' Resource redistribution model
''' </summary>
Public Class ResourceRedistribution
    ''' <summary>
    ''' Source and destination are unchecked strings, so the same project can appear on both sides.
    ''' </summary>
    Public Property SourceProject As String
    Public Property DestinationProject As String
    ''' <summary>
    ''' There is no range check, so zero or negative counts are accepted.
    ''' </summary>
    Public Property WorkerCount As Integer
    Public Property RedistributionDate As DateTime
End Class

''' <summary>
''' Resource summary
''' </summary>
Public Class ResourceSummary
    ' Worker statistics
    Public Property TotalWorkers As Integer
    Public Property ActiveWorkers As Integer
    Public Property OnLeaveWorkers As Integer

    ' Project statistics
    Public Property TotalProjects As Integer
    Public Property ActiveProjects As Integer
    Public Property CompletedProjects As Integer
    Public Property UpcomingDeadlines As Integer

    ' Productivity analysis
    Public Property AverageProductivity As Double
    ''' <summary>
    ''' Both dates stay DateTime.MinValue when no productivity data was assigned.
    ''' </summary>
    Public Property HighestProductivityDay As DateTime
    Public Property LowestProductivityDay As DateTime

    ' Cost statistics
    Public Property TotalLaborCost As Decimal
    Public Property OvertimeCost As Decimal
    Public Property ProjectedMonthlyCost As Decimal

    ' Resource utilization
    Public Property ResourceUtilizationRate As Double
    Public Property UnderutilizedResources As Integer
    Public Property OverutilizedResources As Integer

    ' Trends
    Public Property ProductivityTrend As TrendDirection
    Public Property CostTrend As TrendDirection
    Public Property ResourceTrend As TrendDirection
End Class

''' <summary>
''' Worker performance evaluation model
''' </summary>
Public Class WorkerPerformanceEvaluation
    Public Property WorkerID As String
    Public Property WorkerName As String
    Public Property EvaluationPeriodStart As DateTime
    Public Property EvaluationPeriodEnd As DateTime

    ' Evaluation scores
    Public Property ProductivityScore As Double
    Public Property QualityScore As Double
    Public Property AttendanceScore As Double
    Public Property TeamworkScore As Double
    ''' <summary>
    ''' OverallScore is stored, not derived, so it need not agree with the four scores above it.
    ''' </summary>
    Public Property OverallScore As Double

    ' Evaluation result
    Public Property PerformanceCategory As PerformanceRating
    ''' <summary>
    ''' Lists start as Nothing, not empty, so callers must create them before calling Add or
    ''' iterating.
    ''' </summary>
    Public Property Recommendations As List(Of String)
End Class

''' <summary>
''' Worker development plan model
''' </summary>
Public Class WorkerDevelopmentPlan
    Public Property WorkerID As String
    Public Property StartDate As DateTime
    Public Property EndDate As DateTime
    Public Property TargetAreas As List(Of String)
    Public Property TrainingRequirements As List(Of String)
    Public Property MentorAssignment As String
    ''' <summary>
    ''' This list also starts as Nothing until it is assigned.
    ''' </summary>
    Public Property ReviewSchedule As List(Of DateTime)
End Class

''' <summary>
''' Emergency resource reallocation model
''' </summary>
Public Class EmergencyReallocation
    Public Property EmergencyProjectID As String
    Public Property RequiredWorkers As Integer
    ''' <summary>
    ''' RequiredWorkers is never compared with this list's count.
    ''' </summary>
    Public Property ReassignedWorkers As List(Of WorkerReassignment)
    Public Property AffectedProjects As List(Of String)
    Public Property ImplementationTime As DateTime
End Class

''' <summary>
''' Worker reassignment model
''' </summary>
Public Class WorkerReassignment
    Public Property WorkerID As String
    Public Property FromProject As String
    Public Property ToProject As String
    Public Property ReassignmentDate As DateTime
    ''' <summary>
    ''' The two fields are independent, and ExpectedDuration defaults to TimeSpan.Zero even when
    ''' Temporary is True.
    ''' </summary>
    Public Property Temporary As Boolean
    Public Property ExpectedDuration As TimeSpan
End Class

''' <summary>
''' Worker incident model
''' </summary>
Public Class WorkerIncident
    Public Property IncidentID As String
    Public Property WorkerID As String
    Public Property IncidentDate As DateTime
    Public Property IncidentType As IncidentCategory
    Public Property Severity As IncidentSeverity
    Public Property Description As String
    Public Property Resolution As String
End Class
End Namespace
