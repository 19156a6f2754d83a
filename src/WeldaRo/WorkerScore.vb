Namespace WeldaRo
    Public Class WorkerScore
        ''' <summary>
        ''' Gets or Sets WorkerID
        ''' </summary>
        Public Property WorkerID() As String
        ''' <summary>
        ''' Gets or Sets SkillMatchScore
        ''' </summary>
        Public Property SkillMatchScore() As Double
        ''' <summary>
        ''' Gets or Sets PerformanceScore
        ''' </summary>
        Public Property PerformanceScore() As Double
        ''' <summary>
        ''' Gets or Sets AvailabilityScore
        ''' </summary>
        Public Property AvailabilityScore() As Double
        ''' <summary>
        ''' Gets or Sets ExperienceScore
        ''' </summary>
        Public Property ExperienceScore() As Double
        ''' <summary>
        ''' Gets or Sets TeamCompatibilityScore
        ''' </summary>
        Public Property TeamCompatibilityScore() As Double

        ''' <summary>
        ''' OverallScore is stored, not computed from the five scores above, so it must be set
        ''' separately and can disagree with them.
        ''' </summary>
        Public Property OverallScore() As Double
    End Class
End Namespace
