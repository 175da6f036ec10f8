''' <summary>
''' Each AlnedexClient job against the mail service replacement, and the error paths the client checks.
''' </summary>
Public Class AlnedexClientTests

    ''' <summary>
    ''' Joins the values with "|" so that one Assert.Equal checks them all and a failure shows every
    ''' value at once.
    ''' </summary>
    Private Shared Function Values(ParamArray aValues() As String) As String
        Return String.Join("|", aValues)
    End Function

    ''' <summary>
    ''' The counter account starts with 10 credits. Sending to two contacts moves "used" from 0 to 2
    ''' and "left" from 10 to 8, so each recipient costs one credit.
    ''' </summary>
    <Fact>
    Public Sub AccountStatsCountTheCreditsUsed()
        Dim lClient = NewClient("counter", "counter123")
        Dim lStats = lClient.RetrieveAccountStat()
        Assert.False(lClient.HasError)
        Assert.Equal("10|0|10|1048576", Values(lStats.TotalEmailCredits, lStats.EmailCreditsUsed, lStats.EmailCreditsLeft, lStats.MaximumEmailSize))
        lClient.SendMailing(Message("Count"), Contacts("x@example.org", "y@example.org"))
        lStats = lClient.RetrieveAccountStat()
        Assert.Equal("2|8", Values(lStats.EmailCreditsUsed, lStats.EmailCreditsLeft))
    End Sub

    ''' <summary>
    ''' A wrong password does not throw. HasError turns true, GetErrorDetails holds the server's
    ''' reason, and later retrievals such as RetrieveJobs return Nothing.
    ''' </summary>
    <Fact>
    Public Sub WrongLoginEndsInHasErrorWithTheReason()
        Dim lClient = NewClient("demo", "wrong")
        lClient.RetrieveAccountStat()
        Assert.True(lClient.HasError)
        Assert.Equal("Invalid user name or password", lClient.GetErrorDetails())
        Assert.Null(lClient.RetrieveJobs())
    End Sub

    ''' <summary>
    ''' Without a login, CreateTrial returns the new user name, and that account gets 100 credits. A
    ''' second trial for the same email address returns "failed" and names the reason.
    ''' </summary>
    <Fact>
    Public Sub CreatesATrialAccountOnce()
        Dim lClient = NewClient("", "")
        Dim lUser = lClient.CreateTrial("Tina Trial", "tina@example.org", "tina1")
        Assert.False(lClient.HasError)
        Assert.Equal("100", NewClient(lUser, "tina1").RetrieveAccountStat().TotalEmailCredits)
        Assert.Equal("failed", lClient.CreateTrial("Tina", "tina@example.org", "tina2"))
        Assert.Equal("There is an account for tina@example.org already", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' The optional IP and admin login create a trial for another person. A non-admin login and a
    ''' wrong admin password both return "failed", and here the reason is read from
    ''' GetLastServerResponse.
    ''' </summary>
    <Fact>
    Public Sub OnlyAnAdministratorCreatesATrialForSomeoneElse()
        Dim lClient = NewClient("", "")
        Dim lUser = lClient.CreateTrial("Olaf", "olaf@example.org", "olaf1", "127.0.0.1", "admin", "admin123")
        Assert.Equal("0", NewClient(lUser, "olaf1").RetrieveAccountStat().EmailCreditsUsed)
        Assert.Equal("failed", lClient.CreateTrial("Paula", "paula@example.org", "paula1", "127.0.0.1", "demo", "demo123"))
        Assert.Equal("no admin account", lClient.GetLastServerResponse())
        Assert.Equal("failed", lClient.CreateTrial("Paula", "paula@example.org", "paula1", "127.0.0.1", "admin", "wrong"))
        Assert.Equal("Invalid Admin Login", lClient.GetLastServerResponse())
    End Sub

    ''' <summary>
    ''' Only two of the three rows count as recipients because the row without an address is
    ''' dropped. The address on the .invalid host is still sent and later fails as host unknown.
    ''' MailingName takes the subject.
    ''' </summary>
    <Fact>
    Public Sub SendsATableToItsValidAddresses()
        Dim lClient = Demo()
        Dim lJobID = lClient.SendMailing(Message("Table mailing"), Contacts("anna@example.org", "no address", "carl@nowhere.invalid"))
        Assert.False(lClient.HasError)
        Dim lJob = lClient.RetrieveJobInformation(lJobID)
        Assert.Equal("2|Table mailing|news@shop.example", Values(lJob.RecipientCount, lJob.MailingName, lJob.From))
    End Sub

    ''' <summary>
    ''' The table is checked before anything is sent. A missing Email column and a column with no
    ''' valid address each return "failed" with their own reason.
    ''' </summary>
    <Fact>
    Public Sub RefusesATableWithoutEmailColumnOrValidAddress()
        Dim lTable As New DataTable
        lTable.Columns.Add("Name")
        lTable.Rows.Add("Anna")
        Dim lClient = Demo()
        Assert.Equal("failed", lClient.SendMailing(Message("No column"), lTable))
        Assert.Equal("no email field supplied", lClient.GetErrorDetails())
        Assert.Equal("failed", lClient.SendMailing(Message("No address"), Contacts("nobody")))
        Assert.Equal("no contacts supplied", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' The list overload takes ";"-ended fields on CRLF-separated lines, a header line of field
    ''' names in the same form, and a row count. SendMIMEMailing takes raw MIME text, the sender,
    ''' the list, the header and the count as a string. The raw job's subject comes from its Subject
    ''' header.
    ''' </summary>
    <Fact>
    Public Sub SendsAListAndARawMime()
        Dim lClient = Demo()
        Dim lListJob = lClient.SendMailing(Message("List mailing"), "anna@example.org;Anna;" & vbCrLf & "ben@example.org;Ben;" & vbCrLf, "Email;FirstName;", 2)
        Dim lMimeJob = lClient.SendMIMEMailing("Subject: Raw mime" & vbCrLf & vbCrLf & "Hi", "news@shop.example", "carl@example.org;" & vbCrLf, "Email;", "1")
        Dim lJobs = lClient.RetrieveJobs()
        Dim lList = lJobs.First(Function(j) j.JobID = lListJob)
        Dim lMime = lJobs.First(Function(j) j.JobID = lMimeJob)
        Assert.Equal("List mailing|2|Raw mime|1", Values(lList.Subject, lList.RecipientCount, lMime.Subject, lMime.RecipientCount))
    End Sub

    ''' <summary>
    ''' The poor account has 2 credits, so three recipients are refused before sending, and the
    ''' reason states both numbers.
    ''' </summary>
    <Fact>
    Public Sub RefusesAMailingBeyondTheCreditsLeft()
        Dim lClient = NewClient("poor", "poor123")
        Assert.Equal("failed", lClient.SendMailing(Message("Too many"), Contacts("a@example.org", "b@example.org", "c@example.org")))
        Assert.Equal("Not enough credits left: 2 for 3 recipients", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' The subject keeps its non-ASCII letters and its ";" unchanged in both Subject and
    ''' MailingName. The three recipients end as one success, one host unknown and one do-not-email
    ''' hit from the seeded list, which gives 3|1|0|1|0|0|1|0. The test result is the SMTP code and
    ''' reply for the first recipient.
    ''' </summary>
    <Fact>
    Public Sub ReadsAJobItsStatisticsAndTestResult()
        Dim lClient = Demo()
        Dim lJobID = lClient.SendMailing(Message("Grüße; aus Łódź"), Contacts("anna@example.org", "carl@nowhere.invalid", "blocked@example.org"))
        Dim lJob = lClient.RetrieveJobs().First(Function(j) j.JobID = lJobID)
        Assert.Equal("Grüße; aus Łódź|Grüße; aus Łódź|Finished", Values(lJob.Subject, lJob.MailingName, lJob.Status))
        Dim lStats = lClient.RetrieveJobStatistics(lJobID)
        Assert.Equal("3|1|0|1|0|0|1|0", Values(lStats.TotalRecipients, lStats.Success, lStats.UserUnknown, lStats.HostUnknown,
                                               lStats.RelayDenied, lStats.OtherError, lStats.DoNotEmail, lStats.Timeout))
        Dim lTest = lClient.RetrieveTestMessageResult(lJobID)
        Assert.Equal("250|250 OK", Values(lTest.ResultCode, lTest.ResultExplanation))
    End Sub

    ''' <summary>
    ''' With EncodeBase64 the subject goes out as an encoded word, and RetrieveJobs returns it
    ''' decoded.
    ''' </summary>
    <Fact>
    Public Sub ReadsBackASubjectSentAsAnEncodedWord()
        Dim lMessage = Message("Café")
        lMessage.EncodeBase64 = True
        Dim lClient = Demo()
        Dim lJobID = lClient.SendMailing(lMessage, Contacts("anna@example.org"))
        Assert.Equal("Café", lClient.RetrieveJobs().First(Function(j) j.JobID = lJobID).Subject)
    End Sub

    ''' <summary>
    ''' The listener sends part of a reply and then stays silent for 5 seconds. With a 1000 ms
    ''' Timeout the call must finish within the 5000 ms wait and leave the status TIME_OUT. Running
    ''' the call on a task lets the test fail instead of hanging.
    ''' </summary>
    <Fact>
    Public Sub GivesUpOnAServerThatStopsInTheMiddleOfItsReply()
        Dim lListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lListener.Start()
        Threading.Tasks.Task.Run(Sub()
                                     Using lSocket = lListener.AcceptSocket()
                                         lSocket.Send(Text.Encoding.UTF8.GetBytes("<RDXML>Here are"))
                                         Threading.Thread.Sleep(5000)
                                     End Using
                                 End Sub)
        Dim lClient = Demo()
        lClient.ServerPort = CType(lListener.LocalEndpoint, Net.IPEndPoint).Port
        lClient.Timeout = 1000
        Assert.True(Threading.Tasks.Task.Run(Sub() lClient.RetrieveAccountStat()).Wait(5000))
        Assert.Equal(AlnedexClient.ConnectionStatus.TIME_OUT, lClient.GetConnectionStatus())
        lListener.Stop()
    End Sub

    ''' <summary>
    ''' An unknown job ID makes retrievals return Nothing and actions return False, with the reason
    ''' in GetErrorDetails.
    ''' </summary>
    <Fact>
    Public Sub AnUnknownJobFailsWithTheReason()
        Dim lClient = Demo()
        Assert.Null(lClient.RetrieveJobInformation("NOSUCHJOB"))
        Assert.Equal("Unknown job 'NOSUCHJOB'", lClient.GetErrorDetails())
        Assert.Null(lClient.RetrieveDeliveryLog("NOSUCHJOB"))
        Assert.False(lClient.CancelMailing("NOSUCHJOB"))
    End Sub

    ''' <summary>
    ''' Demo(True) uses the server that keeps new jobs in Delivering, so the job can still be
    ''' paused. A second pause is refused, a retry is refused while the job is Delivering, and a
    ''' resume is refused after the cancel.
    ''' </summary>
    <Fact>
    Public Sub PausesResumesAndCancelsAMailing()
        Dim lClient = Demo(True)
        Dim lJobID = lClient.SendMailing(Message("Held"), Contacts("anna@example.org"))
        Assert.True(lClient.PauseMailing(lJobID))
        Assert.False(lClient.PauseMailing(lJobID))
        Assert.Equal("Paused", lClient.RetrieveJobInformation(lJobID).Status)
        Assert.True(lClient.ResumeMailing(lJobID))
        Assert.Equal("Delivering", lClient.RetrieveJobInformation(lJobID).Status)
        Assert.False(lClient.RetryMailing(lJobID))
        Assert.True(lClient.CancelMailing(lJobID))
        Assert.False(lClient.ResumeMailing(lJobID))
        Assert.Equal("Canceled", lClient.RetrieveJobInformation(lJobID).Status)
    End Sub

    ''' <summary>
    ''' The double "@" address fails with result 5. The log times carry seconds, so the one-second
    ''' sleep lets the retried attempt get a different TimeDate. The job is Finished again after the
    ''' retry.
    ''' </summary>
    <Fact>
    Public Sub RetriesTheFailedRecipientsOfAFinishedMailing()
        Dim lClient = Demo()
        Dim lJobID = lClient.SendMailing(Message("Retry"), Contacts("anna@example.org", "bad@@example.org"))
        Dim lFirst = lClient.RetrieveDeliveryLog(lJobID).Single(Function(x) x.DeliveryResult = "5")
        Threading.Thread.Sleep(1000)
        Assert.True(lClient.RetryMailing(lJobID))
        Dim lLog = lClient.RetrieveDeliveryLog(lJobID)
        Assert.NotEqual(lFirst.TimeDate, lLog.Single(Function(x) x.DeliveryResult = "5").TimeDate)
        Assert.Equal("Finished", lClient.RetrieveJobInformation(lJobID).Status)
    End Sub

    <Fact>
    Public Sub ReadsWhatRecipientsDid()
        Dim lClient = Demo()
        ' The delivery log follows recipient order with code and explanation: 1 for success, 3 for
        ' host unknown, 6 for the do-not-email list. Lines appended to the data file then fake a
        ' view, a click and two list entries, and the later calls see them.
        Dim lJobID = lClient.SendMailing(Message("Results"), Contacts("ulla@example.org", "carl@nowhere.invalid", "blocked@example.org"))
        Dim lLog = lClient.RetrieveDeliveryLog(lJobID)
        Assert.Equal("ulla@example.org;1;250 OK carl@nowhere.invalid;3;550 Host unknown blocked@example.org;6;Not sent: on the do-not-email list",
                     String.Join(" ", lLog.Select(Function(x) x.EmailAddress & ";" & x.DeliveryResult & ";" & x.ResultExplanation)))
        File.AppendAllText(DataFile, "event|" & lJobID & "|ulla@example.org|View|2026/12/01 12:00:00" & vbLf &
                                     "event|" & lJobID & "|ulla@example.org|Click|2026/12/01 12:01:00" & vbLf &
                                     "donotemail|demo|ulla@example.org|" & lJobID & "|2026/12/01 12:05:00|Unsubscribed|link" & vbLf &
                                     "donotemail|demo|carl@nowhere.invalid|" & lJobID & "|2026/12/01 12:05:00|InvUser|" & vbLf)
        Assert.Equal("View Click", String.Join(" ", lClient.RetrieveTrackingLog(lJobID).Select(Function(x) x.Type)))
        ' Of the two list lines for this job, only the Unsubscribed one comes back.
        Dim lDoNotEmail = lClient.RetrieveDoNotEmailListForJob(lJobID).Single()
        Assert.Equal("ulla@example.org|Unsubscribed", Values(lDoNotEmail.EmailAddress, lDoNotEmail.Type))
        ' RetrieveSpecialQuery returns the addresses that match a delivery result code or an event
        ' type. An unknown query name gives Nothing and a reason.
        Assert.Equal("carl@nowhere.invalid", lClient.RetrieveSpecialQuery(lJobID, "Result", "3"))
        Assert.Equal("ulla@example.org", lClient.RetrieveSpecialQuery(lJobID, "Event", "Click"))
        Assert.Null(lClient.RetrieveSpecialQuery(lJobID, "Opened", ""))
        Assert.Equal("Unknown query 'Opened'", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' Each phrase found adds its weight, here 1.0 for one and 2.0 for the other, and the report
    ''' ends with the total of 3.0. Setting CustomMime to a single space replaces the built message,
    ''' so the check then fails as empty.
    ''' </summary>
    <Fact>
    Public Sub ChecksAMessageForSpamTriggers()
        Dim lMessage = Message("Offer")
        lMessage.PlainText = "Act now, it is FREE!"
        lMessage.InsertRemovalLink = False
        Dim lClient = Demo()
        Assert.Equal("""free"" found 1 time(s): 1.0" & vbCrLf & """act now"" found 1 time(s): 2.0" & vbCrLf & "Total score: 3.0", lClient.PerformSpamCheck(lMessage).Description)
        lMessage.CustomMime = " "
        Assert.Null(lClient.PerformSpamCheck(lMessage))
        Assert.Equal("The message is empty", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' Rows without a valid address are skipped, so three rows yield 2. Importing again into the
    ''' same category name gives the same category ID, and the Email field may stand anywhere in the
    ''' header. A header without Email gives Nothing.
    ''' </summary>
    <Fact>
    Public Sub ImportsTheContactsWithAnAddress()
        Dim lClient = Demo()
        Dim lResult = lClient.ImportContacts("Email;FirstName;", "anna@example.org;Anna;" & vbCrLf & "nobody;No;" & vbCrLf & "ben@example.org;Ben;" & vbCrLf, "Customers")
        Assert.Equal("2", lResult.RecordCount)
        Assert.Equal(lResult.ImportFileCategoryID, lClient.ImportContacts("FirstName;Email;", "Dora;dora@example.org;", "Customers").ImportFileCategoryID)
        Assert.Null(lClient.ImportContacts("Name;", "Anna;", "Customers"))
        Assert.Equal("No email field", lClient.GetErrorDetails())
    End Sub

    ''' <summary>
    ''' The seeded form has three responses, two of them marked yes. A start time after the first
    ''' response leaves 2 responses and 1 new sign-up.
    ''' </summary>
    <Fact>
    Public Sub CountsTheResponsesOfTheFormsSinceAStart()
        Dim lClient = NewClient("forms", "forms123")
        Dim lForm = lClient.RetrieveForms("").Single()
        Assert.Equal("7|Sign-up|Join us|3|2", Values(lForm.ID, lForm.FormName, lForm.Heading, lForm.ResponseCount, lForm.NewSignUpCount))
        lForm = lClient.RetrieveForms("2026/02/01 00:00").Single()
        Assert.Equal("2|1", Values(lForm.ResponseCount, lForm.NewSignUpCount))
    End Sub

    ''' <summary>
    ''' Tokens are 32 characters long and differ on each call. Each domain key is a new DKIM record,
    ''' and a name that is not a domain gives Nothing.
    ''' </summary>
    <Fact>
    Public Sub CreatesLoginTokensAndDomainKeys()
        Dim lClient = Demo()
        Dim lToken = lClient.CreateLoginToken()
        Assert.Equal(32, lToken.Length)
        Assert.NotEqual(lToken, lClient.CreateLoginToken())
        Dim lKey = lClient.CreateDomainkey("shop.example")
        Assert.StartsWith("v=DKIM1; k=rsa; p=MIGfMA0GCSqGSIb3DQEBAQUAA4GNADCBiQKBgQ", lKey)
        Assert.NotEqual(lKey, lClient.CreateDomainkey("shop.example"))
        Assert.Null(lClient.CreateDomainkey("not a domain"))
    End Sub

    ''' <summary>
    ''' With UseSSL the client uses the SSLPort and certificate name set by NewClient.
    ''' GetLastServerResponse holds the server's message text after the call.
    ''' </summary>
    <Fact>
    Public Sub WorksThroughSSL()
        Dim lClient = Demo()
        lClient.UseSSL = True
        Assert.Equal("1000", lClient.RetrieveAccountStat().TotalEmailCredits)
        Assert.False(lClient.HasError)
        Assert.Equal("Here are the Account Stats", lClient.GetLastServerResponse())
        Assert.Equal(AlnedexClient.ConnectionStatus.SUCCESSFUL, lClient.GetConnectionStatus())
        Dim lJobID = lClient.SendMailing(Message("Über SSL"), Contacts("anna@example.org"))
        Assert.Equal("Über SSL", lClient.RetrieveJobs().First(Function(j) j.JobID = lJobID).Subject)
    End Sub

End Class
