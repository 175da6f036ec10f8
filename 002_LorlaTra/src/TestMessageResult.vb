''' <summary>
''' The SMTP code and reply of a job's first recipient, as RetrieveTestMessageResult reads them.
''' </summary>
Public Class TestMessageResult

    Public Property ResultCode As String = ""
    Public Property ResultExplanation As String = ""

End Class
