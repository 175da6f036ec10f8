''' <summary>
''' One form of the account, as RetrieveForms reads it.
''' </summary>
Public Class FormInformation

    Public Property ID As String = ""
    Public Property FormName As String = ""
    Public Property Heading As String = ""
    Public Property ResponseCount As String = ""
    Public Property NewSignUpCount As String = ""

End Class
