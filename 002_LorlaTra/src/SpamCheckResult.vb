''' <summary>
''' The report of PerformSpamCheck.
''' </summary>
Public Class SpamCheckResult

    Public Property Description As String = ""

End Class
