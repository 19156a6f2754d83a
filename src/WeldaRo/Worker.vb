' Profile of one worker: identity, department, role, skills, Decimal pay rates, status, and hire
' and certification-expiry dates; Skills stays Nothing until a list is assigned.
Namespace WeldaRo
Public Class Worker
    Public Property WorkerID As String
    Public Property FullName As String
    Public Property Department As String
    Public Property Role As String
    Public Property Skills As List(Of String)
    Public Property HourlyRate As Decimal
    Public Property OvertimeRate As Decimal
    Public Property Status As WorkerStatus
    Public Property HireDate As Date
    Public Property CertificationExpiry As Date
End Class
End Namespace
