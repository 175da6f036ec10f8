Imports System.Text
Imports System.Windows.Forms
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Security.Cryptography

Public Class AlnedexClient
    Public Event GotResult(ByVal aResult As String)

    Private mServerIP As String = ""
    Private mServerPort As Integer = 0
    Private mServerSSLPort As Integer = 443
    Private mProxyServer As String = ""
    Private mHasError As Boolean = False
    Private mErrorDetails As String = ""
    Private mConnectionStatus As ConnectionStatus
    Private mUserName As String = ""
    Private mPassword As String = ""
    Private mApplicationName As String = "AlnedexConnect.NET"
    Private mLastResponseString As String = ""
    Private mLastResponseComment As String = ""
    Private mTimeout As Integer = 30000
    Private mUseSSL = False
    Private mAutothenticationCertificateName = "mailservice.example"
    Private mPurchaseUrl As String = ""
    Private mTermsAndConditionsUrl As String = ""

    ' Maximum length of xml strings transmitted at one time.
    Private Const mMaxBuffString = 16000

    Public Sub New()
        mUserName = My.Settings.RDUsername
        mPassword = UnprotectPassword(My.Settings.RDPassword)
    End Sub

    ''' <summary>
    ''' The saved password is kept encrypted for the current user.
    ''' </summary>
    Friend Shared Function ProtectPassword(aPassword As String) As String
        Return Convert.ToBase64String(ProtectedData.Protect(UTF8Encoding.UTF8.GetBytes(aPassword), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' A password that an older version saved in plain text is read as it is.
    ''' </summary>
    Friend Shared Function UnprotectPassword(aSavedPassword As String) As String
        Try
            Return UTF8Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(aSavedPassword), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return aSavedPassword
        End Try
    End Function

    ''' <summary>
    ''' Pass in the Certificate name - for example LorlaTra.com
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property AutothenticationCertificateName() As String
        Get
            Return mAutothenticationCertificateName
        End Get
        Set(ByVal Value As String)
            mAutothenticationCertificateName = Value
        End Set
    End Property

    ''' <summary>
    ''' Pass in a Proxy Server if required
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property ProxyServer() As String
        Get
            Return mProxyServer
        End Get
        Set(ByVal Value As String)
            mProxyServer = Value
        End Set
    End Property


    ''' <summary>
    ''' You can set a custom server IP - just leave it empty
    ''' to use production servers.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property ServerIP() As String
        Get
            Return mServerIP
        End Get
        Set(ByVal Value As String)
            mServerIP = Value
        End Set
    End Property

    ''' <summary>
    ''' You can set a custom server port - just leave it empty.
    ''' to use production servers.  Non-SSL only.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property ServerPort() As Integer
        Get
            Return mServerPort
        End Get
        Set(ByVal Value As Integer)
            mServerPort = Value
        End Set
    End Property

    ''' <summary>
    ''' You can set a custom server port - just leave it empty.
    ''' to use production servers.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property SSLPort() As Integer
        Get
            Return mServerSSLPort
        End Get
        Set(ByVal Value As Integer)
            mServerSSLPort = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this to true to use SSL
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property UseSSL() As Boolean
        Get
            Return mUseSSL
        End Get
        Set(ByVal Value As Boolean)
            mUseSSL = Value
        End Set
    End Property

    ''' <summary>
    ''' You can set a timeout on connecting to the servers -
    ''' default is 30 seconds
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal Value As Integer)
            mTimeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves the last response from the server.  This is
    ''' typically enough to tell whether you have logged in
    ''' successfully or not. If you are using our production servers
    ''' there is a chance the servers are being upgraded
    ''' and are not available.  In that case the response may
    ''' be something like "Server in Maintenance".
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function GetLastServerResponse() As String
        Return mLastResponseString
    End Function

    ''' <summary>
    ''' Retrieves the last server comment.  There are times
    ''' when the response code may contain more information.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function GetLastServerComment() As String
        Return mLastResponseComment
    End Function

    ''' <summary>
    ''' If there are any errors in connecting and logging in,
    ''' this function will return true.  Some errors may not be
    ''' detected by this function.  If you enter a wrong password,
    ''' for instance, this error is not considered an AlnedexClient error,
    ''' and True will not be returned.  To find out errors returned
    ''' by the server, use the GetLastServerResponse function.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function HasError() As Boolean
        Return mHasError
    End Function

    ''' <summary>
    ''' If HasError returns true, this function may retrieve additional
    ''' error information.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function GetErrorDetails() As String
        Return mErrorDetails
    End Function

    ''' <summary>
    ''' If for some reason you are unable to connect to the server,
    ''' this status will provide some clues as to what might be
    ''' wrong.  Any error returned by the server is listed in
    ''' GetLastServerResponse.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function GetConnectionStatus() As ConnectionStatus
        Return mConnectionStatus
    End Function

    ''' <summary>
    ''' Login name for your account.  Most commands require UserName and Password.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property UserName() As String
        Get
            Return mUserName
        End Get
        Set(ByVal Value As String)
            mUserName = Value
        End Set
    End Property

    ''' <summary>
    ''' Password for your login account.  Most commands require UserName and Password.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' ApplicationName ideally should be "LorlaTra + your company name
    ''' and version of your application. We will use it to identify your application
    ''' and will contact you should we notice a problem.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property ApplicationName() As String
        Get
            Return mApplicationName
        End Get
        Set(ByVal Value As String)
            If Value.Length() > 45 Then
                mApplicationName = Value.Substring(0, 45)
            Else
                mApplicationName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' PurchaseURL should indicate a page on your website where
    ''' a user can go to purchase email credits.
    ''' If your purchase url has been registered with us,
    ''' no need to populate this.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property PurchaseUrl() As String
        Get
            Return mPurchaseUrl
        End Get
        Set(ByVal Value As String)
            If Value.Length() > 255 Then
                mPurchaseUrl = Value.Substring(0, 255)
            Else
                mPurchaseUrl = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' TermsAndConditionsUrl should indicate a page on your website where
    ''' a user can find Terms And Conditions for your service.
    ''' If your purchase url has been registered with us,
    ''' no need to populate this.
    ''' </summary>
    ''' <value>
    ''' </value>
    Public Property TermsUrl() As String
        Get
            Return mTermsAndConditionsUrl
        End Get
        Set(ByVal Value As String)
            If Value.Length() > 255 Then
                mTermsAndConditionsUrl = Value.Substring(0, 255)
            Else
                mTermsAndConditionsUrl = Value
            End If
        End Set
    End Property


    Public Enum ConnectionStatus
        INITIALZED
        SUCCESSFUL
        OTHER_ERROR
        SOCKET_READ_ERROR
        TIME_OUT
    End Enum

    ''' <summary>
    ''' Use this function to retrieve stats for your account
    ''' </summary>
    Public Function RetrieveAccountStat() As AccountStatus
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse
        Dim lAccountInfo As AccountStatus
        Dim lEmptyResult As New AccountStatus

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RetrieveInfo"
            .UserName = UserName
            .Password = Password
        End With

        lResponse = SendCommand(lCommand)
        lAccountInfo = New AccountStatus

        If lResponse.ResponseString = "Here are the Account Stats" Then
            lAccountInfo.TotalEmailCredits = lResponse.MaxMails
            lAccountInfo.EmailCreditsUsed = lResponse.EmailsSent()
            lAccountInfo.EmailCreditsLeft = lResponse.RemainingMails()
            lAccountInfo.MaximumEmailSize = lResponse.MaxSize()
            Return lAccountInfo
        End If
        If lResponse.ResponseString = "Failed" Then
            mHasError = True
            Return lEmptyResult
        End If
        mHasError = True
        If Not String.IsNullOrEmpty(lResponse.MessageToUser) Then
            mErrorDetails = lResponse.MessageToUser
        End If
        Return lEmptyResult
    End Function

    ''' <summary>
    ''' Use this function to retrieve ALL available forms for your account
    ''' </summary>
    Public Function RetrieveForms(ByVal aStartTimeDate As String) As List(Of FormInformation)
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse
        Dim lList As New List(Of FormInformation)

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RDRetrieveForms"
            .UserName = UserName
            .Password = Password
            .Message = aStartTimeDate
        End With

        lResponse = SendCommand(lCommand)

        If lResponse.ResponseString = "RDListOfForms" Then
            Dim lArray = lResponse.MessageToUser.Split(Chr(13))
            For Each lLine In lArray
                Dim lJI = New FormInformation
                If Not String.IsNullOrWhiteSpace(lLine) Then
                    Try
                        Dim lElements As String() = lLine.Split(";"c)
                        lJI.ID = lElements(0)
                        lJI.FormName = lElements(1)
                        lJI.Heading = lElements(2)
                        lJI.ResponseCount = lElements(3)
                        lJI.NewSignUpCount = lElements(4)

                        lList.Add(lJI)
                    Catch ex As Exception
                        lJI.FormName = "Could not parse"
                        lJI.ID = "error"
                        lList.Add(lJI)
                    End Try
                End If
            Next


        Else
            mHasError = True
            mErrorDetails = lResponse.MessageToUser
            Return Nothing
        End If

        Return lList
    End Function

    ''' <summary>
    ''' Use this function to retrieve ALL available jobs for your account
    ''' </summary>
    Public Function RetrieveJobs(Optional aNumberOfJobs As Int32 = 50) As List(Of JobInformation)
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse
        Dim lList As New List(Of JobInformation)

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RDGetListOfJobs"
            .UserName = UserName
            .Password = Password
        End With

        lResponse = SendCommand(lCommand)

        If lResponse.ResponseString = "RDListOfJobs" Then
            Dim lArray = lResponse.MessageToUser.Split(Chr(13))
            For Each lLine In lArray
                Dim lJI = New JobInformation
                If Not String.IsNullOrWhiteSpace(lLine) Then
                    Try
                        Dim lElements As String() = lLine.Split(";"c)
                        lJI.RecipientCount = lElements(0)
                        lJI.Status = lElements(1)
                        lJI.From = lElements(2)
                        lJI.SubmitDate = lElements(3)
                        lJI.FromIP = lElements(4)
                        lJI.MailingName = ConvertFromBase64(lElements(5))
                        lJI.JobID = lElements(6)
                        lJI.Subject = ConvertFromBase64(lElements(7).Replace(Chr(176), ";"c))

                        lList.Add(lJI)
                    Catch ex As Exception
                        lJI.MailingName = "Could not parse"
                        lJI.JobID = "error"
                        lList.Add(lJI)
                    End Try
                End If
            Next


        Else
            mHasError = True
            mErrorDetails = lResponse.MessageToUser
            Return Nothing
        End If

        Return lList
    End Function

    Private Function ConvertFromBase64(aString As String) As String
        Dim st = aString
        If st.Contains("=?UTF-8?B?") Then
            st = st.Replace("=?UTF-8?B?", "")
            st = st.Replace("?=", "").TrimEnd("="c)
            st = st.PadRight(st.Length + (4 - st.Length Mod 4) Mod 4, "="c)
            Dim bytes As Byte() = Convert.FromBase64String(st)
            st = System.Text.UTF8Encoding.UTF8.GetString(bytes)
            Return st
        Else
            Return st
        End If

    End Function
    ''' <summary>
    ''' This function retrieves job tracking information for a specified jobID.
    ''' </summary>
    Public Function RetrieveTrackingLog(aJobID As String) As List(Of TrackingLogItem)
        Dim lList As New List(Of TrackingLogItem)
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RDGetClicksViews"
            .UserName = UserName
            .Password = Password
            .JobID = aJobID
        End With

        lResponse = SendCommand(lCommand)

        If lResponse.ResponseString() = "RDGetClicksViewsOk" Then
            Dim lArray = lResponse.Report.Split(Chr(13))
            For Each lLine In lArray
                Dim lTI As New TrackingLogItem
                Dim lLines = lLine.Split(";"c)
                If lLines.Count > 2 Then
                    lTI.EmailAddress = lLines(0)
                    lTI.Type = lLines(1)
                    lTI.TimeDate = lLines(2)
                    lList.Add(lTI)
                End If
            Next
            Return lList
        Else
            mErrorDetails = lResponse.MessageToUser
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' This function retrieves special query information for a specified jobID.
    ''' </summary>
    Public Function RetrieveSpecialQuery(aJobID As String, aSpecialQuery As String, aSpecialQueryParameter As String) As String
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RDGetSpecialQuery"
            .UserName = UserName
            .Password = Password
            .JobID = aJobID
            .Name = aSpecialQuery
            .Message = aSpecialQueryParameter

        End With

        lResponse = SendCommand(lCommand)

        If lResponse.ResponseString() = "RDGetSpecialQueryOk" Then
            Return lResponse.Report
        Else
            mErrorDetails = lResponse.MessageToUser
            Return Nothing
        End If
    End Function


    Public Function RetrieveDeliveryLog(aJobID As String) As List(Of DeliveryLogItem)
        Dim lList As New List(Of DeliveryLogItem)
        Dim lCommand As New RDXMLCommand
        Dim lResponse As RDXMLResponse

        'Make sure we can log in, get maxmails and other values etc.
        With lCommand
            .EUVersion = ApplicationName
            .Command = "RetrieveReport"
            .UserName = UserName
            .Password = Password
            .JobID = aJobID
        End With

        lResponse = SendCommand(lCommand)

        If lResponse.ResponseString() = "Report retrieved successfully" Then
            Dim lArray = lResponse.Report.Split(Chr(13))
            For Each lLine In lArray
                Dim lTI As New DeliveryLogItem
                Dim lLines = lLine.Split(";"c)
                If lLines.Count() = 5 Then
                    lTI.EmailAddress = lLines(0)
                    lTI.DeliveryResult = lLines(1)
                    lTI.ResultExplanation = lLines(2)
                    lTI.TimeDate = lLines(3)
                    lList.Add(lTI)
                End If
            Next
            Return lList
        Else
            mErrorDetails = lResponse.MessageToUser
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Runs a spam check for your message and returns a report.
    ''' </summary>
    ''' <remarks>
    ''' LEARNING AND RELEVANCY TIPS -> Make sure you show all the fields in your MessageDefinition
    ''' in the UI, even those you inherit if you edit the message.  For example, if your intro message
    ''' says "Thank you for signing up [firstname]!", make sure the field firstname is also
    ''' PROPOSED to the user.
    ''' 
    ''' SMALL IMAGES -> Using many small images may lead to
    ''' spam filtering too.
    ''' </remarks>
    Public Function PerformSpamCheck(aMessageDefinition As MessageDefinition) As SpamCheckResult
        Dim lSpamCheckResult As New SpamCheckResult

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "CheckSpamTriggers"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .Message = aMessageDefinition.GetMimeCode()
                .UserEmailAddress = aMessageDefinition.FromAddress()
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "SpamTriggerReport" Then

                lSpamCheckResult.Description = lResponse.MessageToUser

            ElseIf lResponse.ResponseString = "Failed" Then
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser) Then
                    mErrorDetails = lResponse.MessageToUser
                End If
                Return Nothing

            ElseIf lResponse.ResponseString = "SpamTriggerFailed" Then
                If Not String.IsNullOrEmpty(lResponse.MessageToUser) Then
                    mErrorDetails = lResponse.MessageToUser
                End If
                mHasError = True
                Return Nothing
            Else
                Return Nothing
            End If

        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in PerformSpamCheck():" & ex.ToString
            Return Nothing
        End Try

        Return lSpamCheckResult

    End Function

    Private Function AutoRetrieveServerIPAndPort() As Boolean
        Dim lServerData As String = GetAlnedexServerAddress()
        Dim lResults As String()

        lResults = lServerData.Split(":"c)

        If lResults.Count = 2 Then
            ServerIP = lResults(0)
            ServerPort = lResults(1)
            Return True
        End If

        'No second colon - not a valid string then..
        Return False

    End Function

    ''' <summary>
    ''' Downloads the most recent server address from our server.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function GetAlnedexServerAddress() As String
        Dim lGetServerAddress As New System.Net.WebClient
        Try
            Dim lResponseString As String
            lResponseString = lGetServerAddress.DownloadString("https://www.mailservice.example/rds.htm")
            Return lResponseString
        Catch ex As Exception
            Return "Failure: " & ex.ToString & " - please check your internet connection"
        End Try
    End Function

    Private Function SendCommand(ByVal aCommand As RDXMLCommand) As RDXMLResponse
        aCommand.EUVersion = ApplicationName

        If (UseSSL) Then
            Return SendSSLCommand(aCommand)
        Else
            Return SendUnencryptedCommand(aCommand)
        End If

    End Function


    Private Function SendSSLCommand(ByRef aCommand As RDXMLCommand) As RDXMLResponse
        Dim lResponse As New RDXMLResponse()
        lResponse.ResponseString() = "Failed"
        mConnectionStatus = ConnectionStatus.INITIALZED
        mHasError = False
        Try


            If String.IsNullOrEmpty(ServerIP) Then
                If Not AutoRetrieveServerIPAndPort() Then
                    lResponse.MessageToUser() = "Could not retrieve server IP and port number"
                    Return lResponse
                End If
            End If

            Dim client = New TcpClient(ServerIP, SSLPort)
            Console.WriteLine("Client connected.")
            ' Create an SSL stream that will close the client's stream.
            Dim sslStream As SslStream = New SslStream(client.GetStream(), False, New RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate), Nothing)
            sslStream.ReadTimeout = 30000
            sslStream.WriteTimeout = 30000
            ' Set timeouts for the read and write to 30 seconds.

            ' The server name must match the name on the server certificate.
            Try
                sslStream.AuthenticateAsClient(AutothenticationCertificateName)
            Catch e As AuthenticationException
                Console.WriteLine("Exception: {0}", e.Message)
                If e.InnerException IsNot Nothing Then
                    Console.WriteLine("Inner exception: {0}", e.InnerException.Message)
                End If
                lResponse.MessageToUser() = "Error: Authentication failed. " & e.ToString
                mHasError = True
                mErrorDetails = lResponse.MessageToUser()
                client.Close()
                Return lResponse
            End Try

            Dim lArrayOut As Byte() = UTF8Encoding.UTF8.GetBytes(aCommand.ToXMLString())

            'Wait for it to be ready..
            Dim lTimeWaited = 0
            While sslStream.CanWrite = False
                System.Threading.Thread.Sleep(10)
                lTimeWaited += 10
                If lTimeWaited > 300000 Then
                    Beep()
                End If
            End While

            sslStream.Write(lArrayOut)
            sslStream.Flush()

            lTimeWaited = 0
            Dim lResults As String = ""
            While sslStream.CanRead = False
                System.Threading.Thread.Sleep(10)
                lTimeWaited += 10
                If lTimeWaited > 300000 Then
                    'Timeout
                End If
            End While
            ReadSSLResponse(sslStream, lResults)
            client.Close()
            sslStream.Close()

            lResponse.CreateFromCrudeString(lResults)
            mConnectionStatus = ConnectionStatus.SUCCESSFUL
            RaiseEvent GotResult(lResponse.ResponseString())

        Catch ex As Exception
            lResponse.MessageToUser = "Error: " & ex.ToString()
            mHasError = True
            mErrorDetails = lResponse.MessageToUser
            mConnectionStatus = ConnectionStatus.OTHER_ERROR
        End Try
        mLastResponseString = lResponse.ResponseString()
        mLastResponseComment = lResponse.MessageToUser()
        Return lResponse

    End Function

    Private Shared Function ReadSSLResponse(ByVal sslStream As SslStream, ByRef aString As String) As Boolean
        Dim buffer() As Byte = New Byte(mMaxBuffString) {}
        Dim lStringBuilder As New StringBuilder()
        Dim lHasReadXMLBegin As Boolean = False
        Dim lNumberOfBytesRead As Integer = -1

        Do
            lNumberOfBytesRead = sslStream.Read(buffer, 0, buffer.Length)
            Dim lDecoder As Decoder = System.Text.Encoding.UTF8.GetDecoder()
            Dim lChars(lDecoder.GetCharCount(buffer, 0, lNumberOfBytesRead) - 1) As Char

            lDecoder.GetChars(buffer, 0, lNumberOfBytesRead, lChars, 0)
            Dim lcurString As String = New String(lChars)

            'See if it is an RDVersion - Sync
            If Not lHasReadXMLBegin Then

                If lcurString.IndexOf("<RDXML>") = -1 Then
                    Return False
                End If

                lHasReadXMLBegin = True
            End If

            lStringBuilder.Append(lChars)

            'Make sure to exit all by our special marker - FinishedXMLStream
            If lStringBuilder.ToString.IndexOf("<FinishedXMLStream>") <> -1 Then
                Exit Do
            End If

            If lNumberOfBytesRead = 0 Then
                Exit Do
            End If
        Loop

        aString = lStringBuilder.ToString()
        Return True
    End Function

    Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate,
                                                 ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) _
        As Boolean
        If sslPolicyErrors = SslPolicyErrors.None Then
            Return True
        End If

        Console.WriteLine("Certificate error: {0}", sslPolicyErrors)

        ' Do not allow this client to communicate with unauthenticated servers.
        Return False
    End Function


    ''' <summary>
    ''' Sends the command to the server and returns a response.
    ''' If anything in the connect fails, mHasError becomes
    ''' true and mConnectionStatus will return the reason why
    ''' the connection failed.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function SendUnencryptedCommand(ByRef aCommand As RDXMLCommand) As RDXMLResponse
        Dim lResponse As New RDXMLResponse()
        lResponse.ResponseString() = "Failed"
        mConnectionStatus = ConnectionStatus.INITIALZED
        mHasError = False

        Try
            If String.IsNullOrEmpty(ServerIP) Then
                If Not AutoRetrieveServerIPAndPort() Then
                    lResponse.MessageToUser() = "Could not retrieve server IP and port number"
                    Return lResponse
                End If
            End If

            Dim iTimedOut As Int32

            Dim iBytesReceived As Int32
            Dim iReadBytes As Int32
            Dim sCumulativeReceivedA As String
            Dim sLastMsgReceivedA As String
            Dim iTimeout As Int32

            Dim iResult As Int32 = 0
            Dim socket As Socket = New Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream,
                                                Sockets.ProtocolType.Tcp)

            Try
                socket.Connect(ServerIP, Convert.ToInt32(ServerPort))
            Catch ex As SocketException
                iResult = ex.ErrorCode
                mHasError = True
                mConnectionStatus = ConnectionStatus.OTHER_ERROR
                mErrorDetails = "AlnedexClient.ConnectToServer: Could not connect to " & ServerIP & ":" & ServerPort
                Return lResponse
            End Try

            sCumulativeReceivedA = ""
            sLastMsgReceivedA = ""
            iTimeout = Timeout
            iTimedOut = 0

            If ((iResult = 0) And socket.Connected) Then
                Dim bArray() As Byte
                bArray = New Byte(mMaxBuffString) {}


                LogCall("Alnedex.SendCommand: Begin of transmission to " & ServerIP)
                Dim lSuccessfulSubmit = SubmitData(aCommand.ToXMLString(), socket)
                System.Threading.Thread.Sleep(500)
                sCumulativeReceivedA = ""
                While socket.Connected
                    sLastMsgReceivedA = ""
                    iBytesReceived = socket.Available()


                    While (iBytesReceived > 0)
                        iTimedOut = 0
                        iBytesReceived = socket.Available()

                        Try
                            iReadBytes = socket.Receive(bArray)
                        Catch ex As Exception
                            'Something went very wrong
                            mHasError = True

                            mErrorDetails = "Alnedex.SendCommand.SocketReadError: " & ex.ToString()
                            mConnectionStatus = ConnectionStatus.SOCKET_READ_ERROR
                            iReadBytes = 0
                            socket.Close()
                            lResponse = New RDXMLResponse()
                            lResponse.ResponseString() = "Failed"
                            Return lResponse
                        End Try

                        sLastMsgReceivedA = System.Text.Encoding.UTF8.GetString(bArray, 0, iReadBytes)

                        sCumulativeReceivedA = sCumulativeReceivedA & sLastMsgReceivedA
                        System.Threading.Thread.Sleep(100)
                        iBytesReceived = socket.Available()
                    End While

                    If sLastMsgReceivedA = "" Then
                        iTimedOut = iTimedOut + 300
                        If iTimedOut >= iTimeout Then
                            mHasError = True
                            mErrorDetails = "Timeout connecting to " & ServerIP & ":" & ServerPort
                            mConnectionStatus = ConnectionStatus.TIME_OUT
                            lResponse = New RDXMLResponse()
                            lResponse.ResponseString() = "Failed"
                            Return lResponse
                        End If

                        'Let's take a nap if we have not gotten enough data yet
                        System.Threading.Thread.Sleep(300)
                    Else
                        iTimedOut = 0
                        If InStr(sCumulativeReceivedA, "<FinishedXML>") > 0 Then
                            lResponse = New RDXMLResponse()
                            lResponse.CreateFromCrudeString(sCumulativeReceivedA)
                            Exit While
                        End If
                    End If
                End While


                socket.Close()
                socket = Nothing
                mHasError = False
                mConnectionStatus = ConnectionStatus.SUCCESSFUL

                RaiseEvent GotResult(lResponse.ResponseString())
            End If

        Catch ex As Exception
            mHasError = True
            mErrorDetails = "RDSClient.ConnectToServer.Error: " & ex.ToString()
            mConnectionStatus = ConnectionStatus.OTHER_ERROR
        End Try

        mLastResponseString = lResponse.ResponseString()
        mLastResponseComment = lResponse.MessageToUser()

        Return lResponse

    End Function

    ''' <summary>
    ''' Sends the string aString to the server, is typically used
    ''' to send an entire email.
    ''' Will verify that socket is still writeable and send data
    ''' in many small chunks for efficiency.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function SubmitData(ByVal aString As String, ByVal aSocket As Socket) As Boolean
        Try
            Dim lBuffToSend(mMaxBuffString) As Byte
            Dim lChars() As Char

            Dim lMaxSendSize As Integer
            Dim lCurSendSize As Integer
            Dim lCharsSent As Integer
            Dim lLengthOfString As Integer

            Dim lSubStr As String

            'First, get max data to send
            lMaxSendSize = lBuffToSend.Length()

            'Data to send:
            lLengthOfString = aString.Length()
            lCharsSent = 0


            While lCharsSent < lLengthOfString
                'Calculate how much we can still send
                If (lLengthOfString - lCharsSent) > lMaxSendSize Then
                    lCurSendSize = lMaxSendSize
                Else
                    lCurSendSize = (lLengthOfString - lCharsSent)
                End If

                'Get string
                lSubStr = aString.Substring(lCharsSent, lCurSendSize)

                'Create Byte array
                lChars = lSubStr.ToCharArray()

                'Copy to a byte array, UTF-8 as the server reads it
                Dim lByteArray() As Byte = UTF8Encoding.UTF8.GetBytes(lChars)

                aSocket.Send(lByteArray)

                lCharsSent = lCharsSent + lCurSendSize
            End While
            Return True

        Catch ex As Exception
            LogCall("SubmitData Error: " & ex.ToString)
            Return False

        End Try

    End Function

    Private Function ConvertTimeDateToUTC(ByVal aDateTime As String) As String
        Try
            If aDateTime = "" Then
                Return ""
            End If

            'Form data displayed uses CultureInfo as it was recorded posted on the Website and saved in our DB.
            Dim provider = New System.Globalization.CultureInfo("en-US", True)
            provider.DateTimeFormat.ShortDatePattern = "yyyy/MM/dd HH:mm"

            'I now need to convert dates/time to universal so users users time/date can be displayed.
            Dim localDateTime As DateTime = DateTime.Parse(aDateTime, provider, System.Globalization.DateTimeStyles.NoCurrentDateDefault)

            'Different TimeZones for postings
            Dim localZone As TimeZone = TimeZone.CurrentTimeZone

            Dim lLocalDateTime As DateTime = localDateTime
            Dim utcDate As DateTime = localZone.ToUniversalTime(lLocalDateTime)
            Dim tspan As TimeSpan = localZone.GetUtcOffset(utcDate)

            Debug.Print("{0,-20:yyyy-MM-dd HH:mm}{1,-20:yyyy-MM-dd HH:mm}" + "{2,-12}{3}", lLocalDateTime, utcDate, tspan,
                        localZone.IsDaylightSavingTime(utcDate))

            Dim lDateString As String = Format(utcDate, "HH:mm yyyy/dd/MM")
            Return lDateString
        Catch ex As Exception
            LogCall("RDSClient.ConvertTimeDateToUTC(" & aDateTime & ") CatchAll Exception: " & ex.ToString)
        End Try
        Return ""
    End Function

    Public Function RetryMailing(aJobID As String) As Boolean
        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDRetryMailing"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                Return False
            End If

            Return True

        Catch ex As Exception

        End Try

        Return False

    End Function

    Public Function CancelMailing(aJobID As String) As Boolean
        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDCancelMailing"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                Return False
            End If

            Return True

        Catch ex As Exception

        End Try

        Return False

    End Function


    Public Function PauseMailing(aJobID As String) As Boolean
        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDPauseMailing"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                Return False
            End If

            Return True

        Catch ex As Exception

        End Try

        Return False

    End Function


    Public Function ResumeMailing(aJobID As String) As Boolean
        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDResumeMailing"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                Return False
            End If

            Return True

        Catch ex As Exception

        End Try

        Return False

    End Function

    Public Function RetrieveDoNotEmailListForJob(Optional aJobID As String = "") As List(Of DoNotEmailListItem)
        Dim lDoNotEmailList As New List(Of DoNotEmailListItem)
        Try
            Dim lCommand = New RDXMLCommand
            With lCommand
                .Command = "RetDoNotEmail"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "RetDoNotEmailOk" Then
                Dim lResults = lResponse.Report.Split(Chr(10))

                For Each lLine As String In lResults
                    Dim lFields = lLine.Split(";"c)
                    If lFields.Count = 6 Then
                        Dim lItemToAdd As New DoNotEmailListItem
                        lItemToAdd.EmailAddress = lFields(0)
                        lItemToAdd.JobID = lFields(1)
                        lItemToAdd.TimeDate = lFields(3)
                        lItemToAdd.Type = lFields(4)
                        If lItemToAdd.Type <> "InvUser" Then
                            lDoNotEmailList.Add(lItemToAdd)
                        End If
                    End If
                Next

                Return lDoNotEmailList
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sends a mailing to the specified contacts.  IMPORTANT - if a contact cannot
    ''' be found in the system (no email address?), or if the contact has the Do Not
    ''' Email flag set, the mailing will still be sent to the rest of the contacts.
    ''' </summary>
    Public Function SendMailing(aMessageDefinition As MessageDefinition, aContactList As DataTable) As String
        Dim lFieldList As String = "Email;"
        Dim lContact As String
        Dim lCumulativeList As String = ""
        Dim lTotalCounter As Integer = 0
        Dim lContainsEmail As Boolean = False


        Dim lRecipientList As New StringBuilder

        For Each lColumn As DataColumn In aContactList.Columns
            If lColumn.ColumnName.ToLower = "email" Then
                lContainsEmail = True
            Else
                lFieldList = lFieldList & lColumn.ColumnName & ";"
            End If
        Next

        If lContainsEmail = False Then
            mErrorDetails = "no email field supplied"
            mHasError = True
            Return "failed"
        End If

        Dim lCounter As Integer = 0

        For Each lRow As DataRow In aContactList.Rows
            lContact = lRow.Item("email").ToString & ";"
            If lContact.Contains("@") And lContact.Contains(".") Then
                lRecipientList.Append(lContact)
                lTotalCounter += 1

                For Each lColumn As DataColumn In aContactList.Columns
                    If lColumn.ColumnName.ToLower <> "email" Then
                        lRecipientList.Append(lRow.Item(lColumn.ColumnName).ToString & ";")
                    End If
                Next
                lRecipientList.Append(vbCrLf)
            End If

            lCounter += 1
            If lCounter = 50 Then
                Debug.Print("Processing record " & lTotalCounter)
                lCounter = 0
            End If
        Next

        If lTotalCounter = 0 Then
            mErrorDetails = "no contacts supplied"
            mHasError = True
            Return "failed"
        End If

        lCumulativeList = lRecipientList.ToString()
        Return SendMailing(aMessageDefinition, lCumulativeList, lFieldList, lTotalCounter)

    End Function

    ''' <summary>
    ''' Sends a mailing to the specified contacts.  IMPORTANT - if a contact cannot
    ''' be found in the system (no email address?), or if the contact has the Do Not
    ''' Email flag set, the mailing will still be sent to the rest of the contacts.
    ''' </summary>
    Public Function SendMailing(aMessageDefinition As MessageDefinition, ByVal aContactList As String, ByVal aListOfFields As String, aRecipientCount As Int32) As String

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "Send"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = ""
                .Fields = aListOfFields
                .Message = aMessageDefinition.GetMimeCode()
                .RecipientList = aContactList
                .RecipientCount = aRecipientCount
                .UserEmailAddress = aMessageDefinition.FromAddress()
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                Return "failed"
            End If
            If lResponse.ResponseString = "Email delivery failed" Then
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If
                Return "failed"
            End If


            If lResponse.ResponseString = "Email delivery successful" Then
                Return lResponse.JobID()
            End If
            Return ""
        Catch ex As Exception
            mHasError = True
            mErrorDetails = ex.ToString
            Return "failed"
        End Try

    End Function

    ''' <summary>
    ''' Sends a MIME to the specified contacts.  IMPORTANT - if a contact cannot
    ''' be found in the system (no email address?), or if the contact has the Do Not
    ''' Email flag set, the mailing will still be sent to the rest of the contacts.
    ''' </summary>
    Public Function SendMIMEMailing(ByVal aMIME As String, ByVal aFromAddress As String, ByVal aContactList As String, ByVal aListOfFields As String, ByVal aRecipientCount As String) As String

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "Send"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = ""
                .Fields = aListOfFields
                .Message = aMIME
                .RecipientList = aContactList
                .RecipientCount = aRecipientCount
                .UserEmailAddress = aFromAddress
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                Return "failed"
            End If
            If lResponse.ResponseString = "Email delivery failed" Then
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If
                Return "failed"
            End If


            If lResponse.ResponseString = "Email delivery successful" Then
                Return lResponse.JobID()
            End If
            Return ""
        Catch ex As Exception
            mHasError = True
            mErrorDetails = ex.ToString
            Return "failed"
        End Try

    End Function

    ''' <summary>
    ''' Creates a trial account for the specified user.
    ''' </summary>
    Public Function CreateTrial(aName As String, ByVal anEmailAddress As String, ByVal aPassword As String) As String

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "CreateTrial"
                .Name = aName
                .UserEmailAddress = anEmailAddress
                .Password = aPassword
                .MacAddress = GetMACAdr()

            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Trial Account Creation Failed" Then
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If
                Return "failed"
            End If

            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                Return "failed"
            End If

            Return lResponse.UserName()


        Catch ex As Exception
            mHasError = True
            mErrorDetails = ex.ToString
            Return "failed"
        End Try

    End Function

    ''' <summary>
    ''' Create a trial for a customer who is not our cleint, using some other
    ''' user account.
    ''' </summary>
    ''' <remarks>
    ''' Will only work if our aUserName is an administrator for the account
    ''' in question.
    ''' </remarks>
    Public Function CreateTrial(aName As String, ByVal anEmailAddress As String, ByVal aPassword As String,
                                ByVal anIP As String, ByVal anAdminUser As String, ByVal anAdminPwd As String) As String

        Try
            ' The trial command is available to administrators only.  Make sure we are
            ' using an administrator account.
            Dim lAdminCommand = New RDXMLCommand

            'Make sure we can log in        
            With lAdminCommand
                .Command = "RetrieveInfo"
                .UserName = anAdminUser
                .Password = anAdminPwd
            End With
            Dim lAdminResponse = New RDXMLResponse

            'Check the login
            lAdminResponse = SendCommand(lAdminCommand)
            If lAdminResponse.ResponseString = "Login failed" Then
                mLastResponseString = "Invalid Admin Login"
                Return "failed"
            End If

            'Check the account level
            Dim lAccountLevel = lAdminResponse.MessageToUser()
            If lAccountLevel <> "1" Then
                mLastResponseString = "no admin account"
                Return "failed"
            End If

            'Now try to add a trial account
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "CreateTrial"
                .Name = aName
                .UserEmailAddress = anEmailAddress
                .Password = aPassword
                .SenderIP = anIP
                .EUVersion = ApplicationName
                .MacAddress = "1283:3993:3233:334A"
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Trial Account Creation Failed" Then
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If
                Return "failed"
            End If

            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                Return "failed"
            End If

            Return lResponse.UserName()


        Catch ex As Exception
            mHasError = True
            mErrorDetails = ex.ToString
            Return "failed"
        End Try

    End Function

    ''' <summary>
    ''' Get all information relating to a particular job
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function RetrieveJobInformation(aJobID As String) As JobInformation

        Dim lReturnStruct As New JobInformation

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDJobSummary"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                mErrorDetails = lResponse.MessageToUser()
                Return Nothing
            End If

            Dim lResults = lResponse.MessageToUser.Split("|"c)

            If lResults.Count = 7 Then
                lReturnStruct.RecipientCount = lResults(0)
                lReturnStruct.Status = lResults(1)
                lReturnStruct.From = lResults(2)
                lReturnStruct.SubmitDate = lResults(3)
                lReturnStruct.FromIP = lResults(4)
                lReturnStruct.MailingName = lResults(5)
                lReturnStruct.JobID = aJobID
                Return lReturnStruct
            Else
                mHasError = True
                mErrorDetails = "RetrieveJobInformation parse error"
                Return Nothing
            End If
        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in RetrieveJobInformation(" & aJobID & "):" & ex.ToString
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Get statistics for a particular job
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function RetrieveJobStatistics(aJobID As String) As JobStatistics

        Dim lReturnStruct As New JobStatistics

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDJobStatistics"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "Failed" Then
                mHasError = True
                mErrorDetails = lResponse.MessageToUser()
                Return Nothing
            End If

            Dim lResults = lResponse.MessageToUser.Split("|"c)

            If lResults.Count = 9 Then
                lReturnStruct.TotalRecipients = lResults(0)
                lReturnStruct.Success = lResults(1)
                lReturnStruct.UserUnknown = lResults(2)
                lReturnStruct.HostUnknown = lResults(3)
                lReturnStruct.RelayDenied = lResults(4)
                lReturnStruct.OtherError = lResults(5)
                lReturnStruct.DoNotEmail = lResults(6)
                lReturnStruct.Timeout = lResults(7)
                lReturnStruct.JobID = aJobID
                Return lReturnStruct
            Else
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = "RetrieveJobStatistics parse error"
                End If
                Return Nothing
            End If
        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in RetrieveJobStatistics(" & aJobID & "):" & ex.ToString
            Return Nothing
        End Try

    End Function

    Public Function RetrieveTestMessageResult(aJobID As String) As TestMessageResult

        Dim lReturnStruct As New TestMessageResult

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "TestMessageStatus"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .JobID = aJobID
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "TestMessageStatusResult" Then
                lReturnStruct.ResultCode() = lResponse.MaxMails()
                lReturnStruct.ResultExplanation() = lResponse.MessageToUser()
                Return lReturnStruct
            Else
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If

                Return Nothing
            End If
        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in RetrieveTestMessageResult(" & aJobID & "):" & ex.ToString
            Return Nothing
        End Try

    End Function

    Public Function ImportContacts(aFieldList As String, aRecipientList As String, aCategoryName As String) As ContactImportResult
        Dim lReturnStruct As New ContactImportResult

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDImportContacts"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .Fields = aFieldList
                .RecipientList = aRecipientList
                .Message = aCategoryName
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "RDImportContactsOk" Then
                lReturnStruct.RecordCount() = lResponse.MaxMails()
                lReturnStruct.ImportFileCategoryID() = lResponse.MessageToUser()
                Return lReturnStruct
            Else
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If

                Return Nothing
            End If
        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in ImportContacts():" & ex.ToString
            Return Nothing
        End Try
    End Function

    Public Function CreateLoginToken() As String

        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDCreateToken"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
            End With

            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            If lResponse.ResponseString = "RDTokenCreated" Then
                Return lResponse.MessageToUser()
            Else
                mHasError = True
                If Not String.IsNullOrEmpty(lResponse.MessageToUser()) Then
                    mErrorDetails = lResponse.MessageToUser()
                End If

                Return Nothing
            End If
        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in CreateLoginToken():" & ex.ToString
            Return Nothing
        End Try

    End Function

    Private Function GetMACAdr() As String
        Dim NICs() As System.Net.NetworkInformation.NetworkInterface
        NICs = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        GetMACAdr = NICs(0).GetPhysicalAddress().ToString
    End Function

    ''' <summary>
    ''' Create a domain key for the specified domain
    ''' </summary>
    Public Function CreateDomainkey(aDomainName As String) As String
        Try
            Dim lCommand = New RDXMLCommand

            With lCommand
                .Command = "RDCreateDomainKey"
                .UserName = UserName
                .Password = Password
                .EUVersion = ApplicationName
                .Message = aDomainName
            End With
            ' Domain key generation takes up to 30 seconds.
            ' Let's up the timeout for this command.
            Dim lTimeout = Timeout
            Timeout = 120000
            Dim lResponse = New RDXMLResponse

            lResponse = SendCommand(lCommand)
            Timeout = lTimeout
            If lResponse.ResponseString = "RDCreateDomainKeyOk" Then
                Return lResponse.MessageToUser()
            End If
            Return Nothing

        Catch ex As Exception
            mHasError = True
            mErrorDetails = "Exception in CreateDomainkey(" & aDomainName & "):" & ex.ToString
            Return Nothing
        End Try

    End Function

    Private Sub LogCall(ByVal aParameter As String)

    End Sub

    Public Sub EditAccountSettings()
        Dim lDialog As New DlgAccountSetup
        If lDialog.ShowSetupDialog(ApplicationName, ServerIP, ServerPort, PurchaseUrl, TermsUrl) = DialogResult.OK Then
            UserName = My.Settings.RDUsername
            Password = UnprotectPassword(My.Settings.RDPassword)
        End If
    End Sub

End Class
