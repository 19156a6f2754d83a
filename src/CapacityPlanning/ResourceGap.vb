' Mutable record for one resource type; GapSize is stored, not computed here from required and
' available quantities.
Namespace CapacityPlanning
Public Class ResourceGap
    Public Property ResourceType As String
    Public Property RequiredQuantity As Integer
    Public Property AvailableQuantity As Integer
    Public Property GapSize As Integer
    Public Property Criticality As ImpactLevel
End Class
End Namespace
