' Carries one notification's identifier, recipient, subject, body, priority and timestamp as
' settable properties with no behavior.
Namespace WeldaRo
Public Class NotificationMessage
    Public Property MessageID As String
    Public Property Recipient As String
    Public Property Subject As String
    Public Property Body As String
    Public Property Priority As AlertPriority
    Public Property Timestamp As Date
End Class
End Namespace
