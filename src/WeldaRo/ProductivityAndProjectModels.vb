' Two plain data holders: a worker's hours, tasks and quality score under a team, and a project's
' deadline, status, budget and required skills.
Imports WeldaRo

Namespace WeldaRo
    Public Class WorkerProductivityRecord
        Public Property WorkerID() As String
        Public Property HoursWorked() As Double
        Public Property TasksCompleted() As Integer
        Public Property QualityScore() As Double
        Public Property TeamID() As String
    End Class

    Public Class ProjectInfo
        Public Property ProjectID() As String
        Public Property ProjectName() As String
        Public Property Deadline() As DateTime
        Public Property Status() As ProjectStatus
        Public Property Budget() As Decimal
        ''' <summary>
        ''' No initializer, so this is Nothing until a list is assigned.
        ''' </summary>
        Public Property RequiredSkills() As List(Of String)
    End Class
End Namespace
