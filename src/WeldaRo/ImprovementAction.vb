Namespace WeldaRo
    ''' <summary>
    ''' SourceWorker and TargetWorker are separate strings that may each stay Nothing.
    ''' </summary>
    Public Class ImprovementAction
        ''' <summary>
        ''' Gets or Sets ActionID
        ''' </summary>
        Public Property ActionID() As String
        ''' <summary>
        ''' Gets or Sets ActionType
        ''' </summary>
        Public Property ActionType() As InterventionType
        ''' <summary>
        ''' Gets or Sets TargetWorker
        ''' </summary>
        Public Property TargetWorker() As String
        ''' <summary>
        ''' Gets or Sets SourceWorker
        ''' </summary>
        Public Property SourceWorker() As String

        ''' <summary>
        ''' When unset, these default to 0.0, 0 and ActionPriority.Low respectively.
        ''' </summary>
        Public Property ImpactScore() As Double
        Public Property ImplementationEffort() As Integer
        Public Property Priority() As ActionPriority
    End Class
End Namespace
