' Links a worker to a project for a date with assigned hours and an assignment status.
Namespace WeldaRo
Public Class WorkerAssignment
    Public Property WorkerID As String
    Public Property ProjectID As String
    Public Property AssignmentDate As Date
    Public Property HoursAssigned As Double
    Public Property Status As AssignmentStatus
End Class
End Namespace
