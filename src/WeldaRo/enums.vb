' Named value sets for the scheduling, workforce and supply models. No member is given an explicit
' value, so each member's value is its position counting from 0, and Integer conversion,
' comparison and the default of an unset field all follow that order.
Namespace WeldaRo
    Public Enum CapacityStrategy
        Hiring
        Training
        EquipmentPurchase
        Outsourcing
        ProcessOptimization
    End Enum

    Public Enum EquipmentStatus
        Available
        InUse
        Maintenance
        Retired
    End Enum

    Public Enum DefectSeverity
        Minor
        Moderate
        Major
        Critical
    End Enum

    Public Enum ConstraintPriority
        Low
        Medium
        High
        Mandatory
    End Enum

    Public Enum ImpactLevel
        Low
        Medium
        High
        Critical
    End Enum

    Public Enum TrendDirection
        Increasing
        Decreasing
        Stable
        Volatile
    End Enum

    Public Enum ConfidenceLevel
        Low
        Medium
        High
    End Enum

    ''' <summary>
    ''' Used as the keys of SkillInventory.SkillLevelDistribution; Basic is 0 and Expert is 3.
    ''' </summary>
    Public Enum SkillLevel
        Basic
        Intermediate
        Advanced
        Expert
    End Enum

    ''' <summary>
    ''' The order here runs from the top rating down, so Outstanding is 0 and Unsatisfactory is 4,
    ''' the reverse of the level enums, where a larger value is a higher step.
    ''' </summary>
    Public Enum PerformanceRating
        Outstanding
        ExceedsExpectations
        MeetsExpectations
        NeedsImprovement
        Unsatisfactory
    End Enum

    Public Enum EvaluationCriterion
        Productivity
        Quality
        Attendance
        Teamwork
    End Enum

    Public Enum AvailabilityStatus
        Confirmed
        Tentative
        Cancelled
        Modified
    End Enum

    Public Enum ShiftType
        Day
        Night
        Weekend
        Holiday
        Overtime
    End Enum

    Public Enum ConstraintType
        Availability
        SkillRequirement
        Certification
        RestPeriod
        MaximumHours
    End Enum

    Public Enum AssignmentStatus
        Assigned
        Completed
        Cancelled
        Pending
    End Enum

    ''' <summary>
    ''' ProjectInfo.Status has this type, so a ProjectInfo whose Status is never set reads as
    ''' NotStarted, the 0 member.
    ''' </summary>
    Public Enum ProjectStatus
        NotStarted
        InProgress
        OnHold
        Completed
        Cancelled
    End Enum

    Public Enum AlertPriority
        Low
        Normal
        High
        Critical
    End Enum

    Public Enum ComplianceStatus
        Compliant
        PartiallyCompliant
        NonCompliant
        Overdue
    End Enum

    Public Enum FatigueImpact
        Minimal
        Moderate
        Significant
        High
    End Enum

    ''' <summary>
    ''' ImprovementAction.ActionType has this type and reads Reassignment until it is assigned.
    ''' </summary>
    Public Enum InterventionType
        Reassignment
        Training
        Mentoring
        ProcessChange
        ResourceReallocation
    End Enum

    ''' <summary>
    ''' ImprovementAction.Priority has this type, so an action whose priority is never set is Low;
    ''' Urgent is 3.
    ''' </summary>
    Public Enum ActionPriority
        Low
        Normal
        High
        Urgent
    End Enum

    Public Enum WorkerStatus
        Active
        OnLeave
        Terminated
        Suspended
    End Enum

    Public Enum TaskPriority
        Low
        Normal
        High
        Critical
    End Enum

    Public Enum IncidentCategory
        Safety
        Equipment
        Behavioral
        Environmental
    End Enum

    Public Enum IncidentSeverity
        Minor
        Moderate
        Major
        Critical
    End Enum

    Public Enum RiskLevel
        Low
        Medium
        High
        Critical
    End Enum

    ''' <summary>
    ''' Four members, from Debug at 0 to Critical at 3.
    ''' </summary>
    Public Enum LogLevel
        Debug
        Info
        Warning
        Critical
    End Enum
End Namespace
