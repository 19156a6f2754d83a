' Mutable record for one skill; Gap is stored, not computed here from required and available
' counts.
Namespace CapacityPlanning
Public Class SkillGap
    Public Property Skill As String
    Public Property RequiredCount As Integer
    Public Property AvailableCount As Integer
    Public Property Gap As Integer
    Public Property Criticality As ImpactLevel
End Class
End Namespace
