''' <summary>
''' The number of contacts taken and the ID of their category, as ImportContacts reads them.
''' </summary>
Public Class ContactImportResult

    Public Property RecordCount As String = ""
    Public Property ImportFileCategoryID As String = ""

End Class
