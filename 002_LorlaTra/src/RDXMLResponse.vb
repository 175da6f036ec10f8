''' <summary>
''' Holds one reply of the delivery server as a set of string fields, each defaulting to "".
''' </summary>
Class RDXMLResponse

    Public Property ResponseString As String = ""
    Public Property MessageToUser As String = ""
    Public Property UserName As String = ""
    Public Property JobID As String = ""
    Public Property MaxMails As String = ""
    Public Property EmailsSent As String = ""
    Public Property RemainingMails As String = ""
    Public Property MaxSize As String = ""
    Public Property Report As String = ""


    ''' <summary>
    ''' Reads the positional record that the server sends: "<RDXML>", the values in the order of
    ''' the fields above, each followed by Chr(176), and "<FinishedXML>". Each value is trimmed and
    ''' "_mychr176_" becomes Chr(176) again. A value that is missing stays "".
    ''' </summary>
    Public Sub CreateFromCrudeString(ByVal aString As String)

        Try
            Dim lStart As Integer = InStr(aString, "<RDXML>")
            If lStart > 0 Then aString = Mid(aString, lStart + Len("<RDXML>"))
            Dim lEnd As Integer = InStr(aString, "<FinishedXML>")
            If lEnd > 0 Then aString = Left(aString, lEnd - 1)

            Dim lValues() As String = Split(aString, Chr(176))
            For i As Integer = 0 To lValues.Length - 1
                lValues(i) = Replace(Trim(lValues(i)), "_mychr176_", Chr(176))
            Next
            ReDim Preserve lValues(8)

            ResponseString = lValues(0) & ""
            MessageToUser = lValues(1) & ""
            UserName = lValues(2) & ""
            JobID = lValues(3) & ""
            MaxMails = lValues(4) & ""
            EmailsSent = lValues(5) & ""
            RemainingMails = lValues(6) & ""
            MaxSize = lValues(7) & ""
            Report = lValues(8) & ""
        Catch ex As Exception
            LogCall("RDXMLResponse.CreateFromCrudeString CatchAll Exception: " & ex.ToString)
        End Try
    End Sub

    Private Sub LogCall(ByVal aParameter As String)

    End Sub

End Class
