Imports WeldaRo

Namespace WeldaRo
    ''' <summary>
    ''' SkillLevelDistribution is Nothing until assigned, and reading a level missing from it
    ''' through the indexer throws KeyNotFoundException.
    ''' </summary>
    Public Class SkillInventory
        ''' <summary>
        ''' Gets or Sets Skill
        ''' </summary>
        Public Property Skill() As String
        ''' <summary>
        ''' Gets or Sets WorkersWithSkill
        ''' </summary>
        Public Property WorkersWithSkill() As Integer
        ''' <summary>
        ''' Gets or Sets SkillLevelDistribution
        ''' </summary>
        Public Property SkillLevelDistribution() As Dictionary(Of SkillLevel, Integer)

        Public Property Demand() As Integer
        ''' <summary>
        ''' SurplusDeficit is stored on its own and is not recomputed when Demand or
        ''' WorkersWithSkill change.
        ''' </summary>
        Public Property SurplusDeficit() As Integer
    End Class

    Public Class TeamMetrics
        ''' <summary>
        ''' Gets or Sets TeamID
        ''' </summary>
        Public Property TeamID() As String
        ''' <summary>
        ''' Gets or Sets TeamSize
        ''' </summary>
        Public Property TeamSize() As Integer
        ''' <summary>
        ''' Gets or Sets AveragePerformance
        ''' </summary>
        Public Property AveragePerformance() As Double
        ''' <summary>
        ''' Gets or Sets PerformanceVariance
        ''' </summary>
        Public Property PerformanceVariance() As Double
        ''' <summary>
        ''' Gets or Sets SkillDiversity
        ''' </summary>
        Public Property SkillDiversity() As Double
    End Class
End Namespace
