' Holds a worker's regular and overtime hours for one date, an overtime rate and a stored payment
' amount.
Namespace WeldaRo
Public Class OvertimeRecord
    Public Property WorkerID As String
    Public Property WorkDate As Date
    Public Property RegularHours As Double
    Public Property OvertimeHours As Double
    Public Property OvertimeRate As Double
    Public Property CalculatedPayment As Decimal
End Class
End Namespace
