''' <summary>
''' The library's example: LorlaTraExample SERVER PORT CONTACTS.csv
''' Opens the account setup when no login is saved, prints the account stats, sends a short
''' mailing to the contacts of the CSV file (first line: the column names, one of them Email) and
''' lists the jobs.
''' </summary>
Module Program

    ''' <summary>
    ''' Returns 2 when an argument is missing, 1 when the login, the stats or the mailing fails, and
    ''' 0 once every step has passed. The argument count is checked before any client is made.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: LorlaTraExample SERVER PORT CONTACTS.csv")
            Return 2
        End If

        Dim lClient As New AlnedexClient
        lClient.ServerIP = args(0)
        lClient.ServerPort = CInt(args(1))
        ' The user name is checked twice: once to decide whether to open the setup dialog, and
        ' again afterwards, because the dialog can close without a login being saved.
        If lClient.UserName = "" Then lClient.EditAccountSettings()
        If lClient.UserName = "" Then
            Console.Error.WriteLine("No login saved.")
            Return 1
        End If

        Dim lStats = lClient.RetrieveAccountStat()
        ' Failures do not throw here. HasError is read after each call, and GetErrorDetails gives
        ' the reason text.
        If lClient.HasError Then
            Console.Error.WriteLine("Account stats failed: " & lClient.GetErrorDetails())
            Return 1
        End If
        Console.WriteLine("Account " & lClient.UserName & ": " & lStats.EmailCreditsLeft & " of " & lStats.TotalEmailCredits &
                          " credits left, " & lStats.EmailCreditsUsed & " used, messages up to " & lStats.MaximumEmailSize & " bytes")

        Dim lContacts As New DataTable
        Dim lLines = File.ReadAllLines(args(2))
        ' The names on the first line become the table's columns, and each later line fills them
        ' in order. Blank lines are skipped so they add no empty contacts.
        For Each lName In lLines(0).Split(","c)
            lContacts.Columns.Add(lName.Trim())
        Next
        For Each lLine In lLines.Skip(1)
            If lLine.Trim() <> "" Then lContacts.Rows.Add(lLine.Split(","c))
        Next

        Dim lMessage As New MessageDefinition
        lMessage.FromAddress = "news@shop.example"
        lMessage.SubjectLine = "Hello from LorlaTra"
        lMessage.PlainText = "Hello [FirstName]," & vbLf & "this is our newsletter."
        lMessage.HtmlText = "<html><body><p>Hello [FirstName],</p><p>this is our newsletter.</p></body></html>"

        ' On failure SendMailing returns "failed" instead of a job ID, as the tests show, so
        ' HasError is checked before the ID is printed.
        Dim lJobID = lClient.SendMailing(lMessage, lContacts)
        If lClient.HasError Then
            Console.Error.WriteLine("Sending failed: " & lClient.GetErrorDetails())
            Return 1
        End If
        Console.WriteLine("Mailing sent as job " & lJobID & " to " & lContacts.Rows.Count & " contacts")

        Console.WriteLine("Jobs:")
        ' Lists the account's jobs, and the mailing just sent is among them.
        For Each lJob In lClient.RetrieveJobs()
            Console.WriteLine("  " & lJob.JobID & "  " & lJob.Status & "  " & lJob.RecipientCount & " recipients  " & lJob.SubmitDate & "  " & lJob.Subject)
        Next
        Return 0
    End Function

End Module
