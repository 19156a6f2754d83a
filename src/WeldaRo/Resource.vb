' Records a quantity of one resource type with its equipment status and last maintenance date.
Namespace WeldaRo
Public Class Resource
    Public Property ResourceID As String
    Public Property ResourceType As String
    Public Property Quantity As Integer
    Public Property Status As EquipmentStatus
    Public Property LastMaintenance As Date
End Class
End Namespace
