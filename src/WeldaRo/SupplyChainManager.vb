Imports WeldaRo

Namespace WeldaRo
    ''' <summary>
    ''' None of these collections is created here, so each property is Nothing until assigned.
    ''' </summary>
    Public Class SupplyChainStatus
        ''' <summary>
        ''' Gets or Sets AvailableResources
        ''' </summary>
        Public Property AvailableResources() As List(Of Resource)
        ''' <summary>
        ''' Gets or Sets PriceTrends
        ''' </summary>
        Public Property PriceTrends() As Dictionary(Of String, Double)
        ''' <summary>
        ''' Gets or Sets SupplyChainRisks
        ''' </summary>
        Public Property SupplyChainRisks() As List(Of SupplyChainRisk)
    End Class

    ''' <summary>
    ''' Probability and Impact accept any Double; no range or scale is enforced here.
    ''' </summary>
    Public Class SupplyChainRisk
        ''' <summary>
        ''' Gets or Sets RiskID
        ''' </summary>
        Public Property RiskID() As String
        ''' <summary>
        ''' Gets or Sets RiskType
        ''' </summary>
        Public Property RiskType() As String
        ''' <summary>
        ''' Gets or Sets Probability
        ''' </summary>
        Public Property Probability() As Double
        ''' <summary>
        ''' Gets or Sets Impact
        ''' </summary>
        Public Property Impact() As Double
    End Class
End Namespace
