' Bundles scheduling limits, with no validation: workers per shift, default hours, overtime
' threshold, minimum rest and maximum consecutive days.
Namespace WeldaRo
Public Class SchedulingSettings
    Public Property MaxWorkersPerShift As Integer
    Public Property DefaultWorkHours As Double
    Public Property OvertimeThreshold As Double
    Public Property MinRestHours As Double
    Public Property MaxConsecutiveDays As Integer
End Class
End Namespace
