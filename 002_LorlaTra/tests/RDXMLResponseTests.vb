''' <summary>
''' Checks how CreateFromCrudeString splits an RDXML reply on degree signs into positional fields,
''' dropping each value's leading space and the RDXML and FinishedXML markers.
''' </summary>
Public Class RDXMLResponseTests

    <Fact>
    Public Sub ReadsTheValuesInOrderAndRestoresTheDegreeSign()
        Dim lResponse As New RDXMLResponse
        lResponse.CreateFromCrudeString("<RDXML>Here are the Account Stats" & Chr(176) & " 1" & Chr(176) & " bob" & Chr(176) &
                                        " J1" & Chr(176) & " 100" & Chr(176) & " 40" & Chr(176) & " 60" & Chr(176) &
                                        " 5000" & Chr(176) & " 20_mychr176_C" & Chr(176) & "<FinishedXML>")
        Assert.Equal("Here are the Account Stats", lResponse.ResponseString)
        Assert.Equal("bob", lResponse.UserName)
        Assert.Equal("60", lResponse.RemainingMails)
        ' The _mychr176_ marker becomes a degree sign only after splitting, so it never acts as a
        ' separator.
        Assert.Equal("20" & Chr(176) & "C", lResponse.Report)
    End Sub

    <Fact>
    Public Sub LeavesMissingValuesEmpty()
        Dim lResponse As New RDXMLResponse
        lResponse.CreateFromCrudeString("<RDXML>Failed" & Chr(176) & " Unknown job" & Chr(176))
        Assert.Equal("Failed", lResponse.ResponseString)
        Assert.Equal("Unknown job", lResponse.MessageToUser)
        ' Fields past the last supplied value come back as empty strings, not Nothing.
        Assert.Equal("", lResponse.JobID)
        Assert.Equal("", lResponse.Report)
    End Sub

End Class
