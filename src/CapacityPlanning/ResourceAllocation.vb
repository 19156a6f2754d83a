' Mutable per-period allocation record; both string-keyed count dictionaries start as Nothing, and
' utilization and efficiency are plain Doubles.
Namespace CapacityPlanning
Public Class ResourceAllocation
    Public Property Period As DateTime
    Public Property WorkforceAllocation As Dictionary(Of String, Integer)
    Public Property EquipmentAllocation As Dictionary(Of String, Integer)
    Public Property FacilityUtilization As Double
    Public Property EfficiencyScore As Double
End Class
End Namespace
