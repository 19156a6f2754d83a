Imports WeldaRo

Namespace WeldaRo
    ''' <summary>
    ''' Nothing here relates MinimumBuffer to MaximumCapacity; unset values stay 0.
    ''' </summary>
    Public Class ResourceCapacity
        ''' <summary>
        ''' Gets or Sets ResourceType
        ''' </summary>
        Public Property ResourceType() As String
        ''' <summary>
        ''' Gets or Sets MaximumCapacity
        ''' </summary>
        Public Property MaximumCapacity() As Integer
        ''' <summary>
        ''' Gets or Sets MinimumBuffer
        ''' </summary>
        Public Property MinimumBuffer() As Integer
        ''' <summary>
        ''' Gets or Sets LeadTime
        ''' </summary>
        Public Property LeadTime() As Integer
    End Class
End Namespace
