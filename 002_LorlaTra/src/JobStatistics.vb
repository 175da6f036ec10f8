''' <summary>
''' The counts of a job's recipients by result, as RetrieveJobStatistics reads them.
''' </summary>
Public Class JobStatistics

    Public Property JobID As String = ""
    Public Property TotalRecipients As String = ""
    Public Property Success As String = ""
    Public Property UserUnknown As String = ""
    Public Property HostUnknown As String = ""
    Public Property RelayDenied As String = ""
    Public Property OtherError As String = ""
    Public Property DoNotEmail As String = ""
    Public Property Timeout As String = ""

End Class
