''' <summary>
''' Checks that CreateFromNode reads an RDCMD element's attributes and replaces earlier field values
''' even when attributes are absent.
''' </summary>
Public Class RDXMLCommandTests

    <Fact>
    Public Sub ReadsACommandNodeThatLacksAttributesWholeWithNothingOfTheLastCommand()
        Dim lDocument As New Xml.XmlDocument
        lDocument.LoadXml("<RDCMD CMD=""RetrieveInfo"" User=""ann"" UserPassword=""pw"" Message=""hello""/>")
        Dim lCommand As New RDXMLCommand With {.JobID = "J1", .EUVersion = "v1"}
        lCommand.CreateFromNode(lDocument.DocumentElement)
        ' The two empty trailing slots show that JobID and EUVersion lost their preset values.
        Assert.Equal("RetrieveInfo|ann|hello||", String.Join("|", lCommand.Command, lCommand.UserName, lCommand.Message, lCommand.JobID, lCommand.EUVersion))
    End Sub

End Class
