' Mutable record for one DateTime period; both string-keyed count dictionaries stay Nothing until
' a caller assigns them.
Namespace CapacityPlanning
Public Class CapacityRequirement
    Public Property Period As DateTime
    Public Property RequiredWorkforce As Integer
    Public Property RequiredSkills As Dictionary(Of String, Integer)
    Public Property EquipmentNeeds As Dictionary(Of String, Integer)
    Public Property FacilityRequirements As Double
End Class
End Namespace
