''' <summary>
''' One mailing job, as RetrieveJobs and RetrieveJobInformation read it.
''' </summary>
Public Class JobInformation

    Public Property JobID As String = ""
    Public Property RecipientCount As String = ""
    Public Property Status As String = ""
    Public Property From As String = ""
    Public Property SubmitDate As String = ""
    Public Property FromIP As String = ""
    Public Property MailingName As String = ""
    Public Property Subject As String = ""

End Class
