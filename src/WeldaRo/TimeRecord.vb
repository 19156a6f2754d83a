' Logs time a worker spent on a project; HoursWorked is stored on its own and nothing here
' computes it from StartTime and EndTime.
Namespace WeldaRo
Public Class TimeRecord
    Public Property RecordID As String
    Public Property WorkerID As String
    Public Property ProjectID As String
    Public Property WorkDate As Date
    Public Property StartTime As Date
    Public Property EndTime As Date
    Public Property HoursWorked As Double
    Public Property TaskDescription As String
End Class
End Namespace
