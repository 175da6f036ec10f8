''' <summary>
''' One view or click of a recipient, as RetrieveTrackingLog reads it.
''' </summary>
Public Class TrackingLogItem

    Public Property EmailAddress As String = ""
    Public Property Type As String = ""
    Public Property TimeDate As String = ""

End Class
