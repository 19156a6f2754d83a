' Describes one scheduled shift: worker and project, each as an ID plus a name, along with the
' date, start and end times, location and availability status.
Namespace WeldaRo
Public Class ScheduleEntry
    Public Property WorkerID As String
    Public Property WorkerName As String
    Public Property ProjectID As String
    Public Property ProjectName As String
    Public Property WorkDate As Date
    Public Property StartTime As Date
    Public Property EndTime As Date
    Public Property Location As String
    Public Property Status As AvailabilityStatus
End Class
End Namespace
