''' <summary>
''' The credits and the largest message size of an account, as RetrieveAccountStat reads them.
''' </summary>
Public Class AccountStatus

    Public Property TotalEmailCredits As String = ""
    Public Property EmailCreditsUsed As String = ""
    Public Property EmailCreditsLeft As String = ""
    Public Property MaximumEmailSize As String = ""

End Class
