Imports System
Imports WeldaRo

Namespace WeldaRo
    ''' <summary>
    ''' These load figures are independent Doubles defaulting to 0; nothing ties PeakLoad to
    ''' CurrentLoad or HistoricalAverage.
    ''' </summary>
    Public Class WorkerLoad
        ''' <summary>
        ''' Gets or Sets WorkerID
        ''' </summary>
        Public Property WorkerID() As String
        ''' <summary>
        ''' Gets or Sets CurrentLoad
        ''' </summary>
        Public Property CurrentLoad() As Double
        ''' <summary>
        ''' Gets or Sets HistoricalAverage
        ''' </summary>
        Public Property HistoricalAverage() As Double
        ''' <summary>
        ''' Gets or Sets PeakLoad
        ''' </summary>
        Public Property PeakLoad() As Double
        ''' <summary>
        ''' Gets or Sets LoadVariance
        ''' </summary>
        Public Property LoadVariance() As Double
    End Class
End Namespace
