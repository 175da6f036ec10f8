''' <summary>
''' One entry of the do-not-email list, as RetrieveDoNotEmailListForJob reads it.
''' </summary>
Public Class DoNotEmailListItem

    Public Property EmailAddress As String = ""
    Public Property JobID As String = ""
    Public Property TimeDate As String = ""
    Public Property Type As String = ""

End Class
