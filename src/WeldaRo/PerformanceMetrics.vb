' Stores three unvalidated scores for one worker: productivity, quality and attendance.
Namespace WeldaRo
Public Class PerformanceMetrics
    Public Property WorkerID As String
    Public Property ProductivityScore As Double
    Public Property QualityScore As Double
    Public Property AttendanceScore As Double
End Class
End Namespace
