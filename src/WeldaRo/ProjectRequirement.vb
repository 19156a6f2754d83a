' Describes a project's staffing need; RequiredSkills stays Nothing until a caller assigns a list.
Namespace WeldaRo
Public Class ProjectRequirement
    Public Property ProjectID As String
    Public Property RequiredSkills As List(Of String)
    Public Property WorkerCount As Integer
    Public Property WorkLocation As String
    Public Property PrimaryTask As String
    Public Property Deadline As Date
End Class
End Namespace
