Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Starts the mail service replacement on free loopback ports for the tests: one that delivers at
''' once and one that holds new jobs in Delivering for an hour, both with an SSL port.
''' </summary>
Public Module MailService

    ''' <summary>
    ''' Ports of the immediate, delayed and SSL listeners. StartServers sets them once, and
    ''' NewClient reads them.
    ''' </summary>
    Private mPort As Integer, mDelayedPort As Integer, mSSLPort As Integer

    ''' <summary>
    ''' Initialising this field writes the data file and starts every listener.
    ''' </summary>
    Public ReadOnly DataFile As String = StartServers()

    Private Function StartServers() As String
        ' Each run gets its own file under a GUID name, so separate runs share no accounts or
        ' jobs.
        Dim lData = Path.Combine(Path.GetTempPath(), "alnedex-tests-" & Guid.NewGuid().ToString("N") & ".txt")
        ' Account lines hold login, address, name, an admin flag (set only for admin), credits and
        ' maximum size. The form and response lines serve the forms test, and the donotemail line
        ' blocks one address for the demo account.
        File.WriteAllText(lData, String.Join(vbLf,
            "account|demo|demo123|demo@shop.example|Demo Shop|0|1000|1048576",
            "account|admin|admin123|admin@mailservice.example|Administrator|1|10000|1048576",
            "account|poor|poor123|poor@shop.example|Poor Shop|0|2|1048576",
            "account|counter|counter123|counter@shop.example|Counter Shop|0|10|1048576",
            "account|forms|forms123|forms@shop.example|Form Shop|0|10|1048576",
            "form|forms|7|Sign-up|Join us",
            "response|7|2026/01/05 10:00|a@example.org|yes",
            "response|7|2026/02/05 10:00|b@example.org|no",
            "response|7|2026/03/05 10:00|c@example.org|yes",
            "donotemail|demo|blocked@example.org||2026/01/01 08:00:00|Unsubscribed|by link") & vbLf)
        Dim lCertificate = TrustedCertificate()
        ' Both servers share one data file. The second Store argument is how long new jobs stay in
        ' Delivering: 0 here, and 3600 for the delayed server.
        Dim lServer As New AlnedexServer.Server(New AlnedexServer.Store(lData, 0))
        ' DlgAccountSetup takes the port as an Int16: a free port below 32768.
        Dim lTry = 20000 + New Random().Next(10000)
        ' Tries ports upward from a random start until Listen succeeds. A SocketException means
        ' the port is taken, and the port Listen returns ends the loop.
        While mPort = 0
            Try
                mPort = lServer.Listen(lTry, False, Nothing)
            Catch ex As Net.Sockets.SocketException
                lTry += 1
            End Try
        End While
        ' Port 0 lets the system pick a free port.
        mSSLPort = lServer.Listen(0, True, lCertificate)
        mDelayedPort = New AlnedexServer.Server(New AlnedexServer.Store(lData, 3600)).Listen(0, False, Nothing)
        Return lData
    End Function

    ''' <summary>A certificate for localhost, made once with openssl and trusted through cert-sync --user.</summary>
    Private Function TrustedCertificate() As X509Certificate2
        Dim lFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "alnedex-test")
        Dim lPfx = Path.Combine(lFolder, "localhost.pfx")
        ' The certificate is made and trusted only when no pfx exists yet, and later runs load the
        ' existing one.
        If Not File.Exists(lPfx) Then
            Directory.CreateDirectory(lFolder)
            ' The subjectAltName matches the name that NewClient sets as
            ' AutothenticationCertificateName.
            Run("openssl", "req -x509 -newkey rsa:2048 -nodes -subj ""/CN=localhost/O=LorlaTra tests"" -addext subjectAltName=DNS:localhost -days 3650 -keyout key.pem -out cert.pem", lFolder)
            Run("openssl", "pkcs12 -export -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 -out localhost.pfx -inkey key.pem -in cert.pem -passout pass:test", lFolder)
            ' cert-sync --user makes the user's list the one it is given: the certificates it holds stay in it.
            Dim lBundle = File.ReadAllText(Path.Combine(lFolder, "cert.pem"))
            Dim lTrusted = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "new-certs", "Trust")
            If Directory.Exists(lTrusted) Then lBundle &= String.Concat(Directory.GetFiles(lTrusted).Select(Function(f) vbLf & File.ReadAllText(f)))
            File.WriteAllText(Path.Combine(lFolder, "trusted.pem"), lBundle)
            Run("cert-sync", "--user trusted.pem", lFolder)
        End If
        ' Loads the certificate together with its key so that the SSL listener can present it.
        Return New X509Certificate2(lPfx, "test")
    End Function

    Private Sub Run(aProgram As String, anArguments As String, aFolder As String)
        ' Standard output is read to the end before WaitForExit so the child process cannot block
        ' on a full pipe.
        Dim lStart As New ProcessStartInfo(aProgram, anArguments) With {.WorkingDirectory = aFolder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using lProcess = Process.Start(lStart)
            lProcess.StandardOutput.ReadToEnd()
            lProcess.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Each client points at loopback. aDelayed selects the server that holds jobs, and the SSL
    ''' port and certificate name are always set, so switching on UseSSL needs nothing more.
    ''' </summary>
    Public Function NewClient(aUser As String, aPassword As String, Optional aDelayed As Boolean = False) As AlnedexClient
        Dim lClient As New AlnedexClient
        lClient.ServerIP = "127.0.0.1"
        lClient.ServerPort = If(aDelayed, mDelayedPort, mPort)
        lClient.SSLPort = mSSLPort
        lClient.AutothenticationCertificateName = "localhost"
        lClient.UserName = aUser
        lClient.Password = aPassword
        Return lClient
    End Function

    Public Function Demo(Optional aDelayed As Boolean = False) As AlnedexClient
        Return NewClient("demo", "demo123", aDelayed)
    End Function

    ''' <summary>
    ''' A minimal message with sender, subject and one word of plain text. All other settings keep
    ''' their defaults, including the removal link and tracking.
    ''' </summary>
    Public Function Message(aSubject As String) As MessageDefinition
        Dim lMessage As New MessageDefinition
        lMessage.FromAddress = "news@shop.example"
        lMessage.SubjectLine = aSubject
        lMessage.PlainText = "Hello"
        Return lMessage
    End Function

    ''' <summary>
    ''' Each address becomes a row whose FirstName is derived from it. Addresses pass through
    ''' unchecked, so tests can include invalid rows.
    ''' </summary>
    Public Function Contacts(ParamArray anAddresses() As String) As DataTable
        Dim lTable As New DataTable
        lTable.Columns.Add("Email")
        lTable.Columns.Add("FirstName")
        For Each lAddress In anAddresses
            lTable.Rows.Add(lAddress, "Name of " & lAddress)
        Next
        Return lTable
    End Function

End Module
