''' <summary>
''' The delivery result of one recipient, as RetrieveDeliveryLog reads it.
''' </summary>
Public Class DeliveryLogItem

    Public Property EmailAddress As String = ""
    Public Property DeliveryResult As String = ""
    Public Property ResultExplanation As String = ""
    Public Property TimeDate As String = ""

End Class
