' Holds one command's fields as strings. CreateFromNode fills them from the attributes of an XML
' node, and ToXMLString writes them back out as a framed text string delimited by character 176.
' Any exception in either method is passed to LogCall and not rethrown.
Imports System.Xml

Class RDXMLCommand

    Public Command As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public UserEmailAddress As String = ""
    Public Fields As String = ""
    Public Logfile As String = ""
    Public Message As String = ""
    Public MacAddress As String = ""
    Public Name As String = ""
    Public SenderIP As String = ""
    Public NewPassword As String = ""
    Public JobID As String = ""
    Public RecipientCount As String = ""
    Public RecipientList As String = ""
    Public EUVersion As String = ""


    ''' <summary>
    ''' A missing attribute reads as "".
    ''' </summary>
    Public Sub CreateFromNode(ByVal aCommand As XmlNode)

        Try

            ' Each attribute is looked up by name: ?. yields Nothing for an absent one, and If
            ' turns that into an empty string. So only a failure such as a node without attributes
            ' reaches the Catch, which leaves the fields read so far in place.
            Command = If(aCommand.Attributes("CMD")?.Value, "")
            UserName = If(aCommand.Attributes("User")?.Value, "")
            Password = If(aCommand.Attributes("UserPassword")?.Value, "")
            UserEmailAddress = If(aCommand.Attributes("UserAddress")?.Value, "")
            Fields = If(aCommand.Attributes("Fields")?.Value, "")
            Logfile = If(aCommand.Attributes("Log")?.Value, "")
            Message = If(aCommand.Attributes("Message")?.Value, "")
            MacAddress = If(aCommand.Attributes("Mac")?.Value, "")
            Name = If(aCommand.Attributes("Name")?.Value, "")
            SenderIP = If(aCommand.Attributes("SenderIP")?.Value, "")
            NewPassword = If(aCommand.Attributes("NewPassword")?.Value, "")
            JobID = If(aCommand.Attributes("JobID")?.Value, "")
            RecipientCount = If(aCommand.Attributes("RecipientCount")?.Value, "")
            RecipientList = If(aCommand.Attributes("RecipientList")?.Value, "")
            EUVersion = If(aCommand.Attributes("EUVersion")?.Value, "")
        Catch ex As Exception
            LogCall("RDXMLCommand.CreateFromNode CatchAll Exception: " & ex.ToString)
        End Try
    End Sub

    Public Function ToXMLString() As String
        Try

            Dim XMLString As String = ""
            ' Each field has character 176 replaced by '_mychr176_', so the field cannot be
            ' mistaken for the separator; it is then trimmed and followed by character 176. Later
            ' fields are preceded by a space, so Command 'SEND' and UserName 'bob' start the frame
            ' as SEND, char 176, space, bob, char 176.
            XMLString = Trim(Replace(Command, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(UserName, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(Password, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(UserEmailAddress, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(Fields, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(Logfile, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(Message, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(MacAddress, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(Name, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(NewPassword, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(JobID, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(RecipientCount, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(RecipientList, Chr(176), "_mychr176_")) & Chr(176)
            XMLString = XMLString & " " & Trim(Replace(EUVersion, Chr(176), "_mychr176_")) & Chr(176)

            ' The <RDCMD> prefix and <FinishedXMLStream> suffix frame the fields in this fixed
            ' order; any exception yields an empty string instead.
            ToXMLString = "<RDCMD>" & XMLString & "<FinishedXMLStream>"
        Catch ex As Exception
            LogCall("RDXMLCommand.ToXMLString CatchAll Exception: " & ex.ToString)
            ToXMLString = ""
        End Try

    End Function

    ''' <summary>
    ''' Receives the catch-all messages from both methods above.
    ''' </summary>
    Private Sub LogCall(ByVal aParameter As String)

    End Sub

End Class
