' Assigns a worker to a project on a date with shift hours, a task description, and separate
' priority and status values.
Namespace WeldaRo
Public Class TaskAssignment
    Public Property WorkerID As String
    Public Property ProjectID As String
    Public Property AssignmentDate As Date
    Public Property ShiftHours As Double
    Public Property TaskDescription As String
    Public Property Priority As TaskPriority
    Public Property Status As AssignmentStatus
End Class
End Namespace
