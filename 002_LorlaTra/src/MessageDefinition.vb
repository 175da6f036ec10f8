' Builds a raw MIME email as one string from the subject, the sender, the plain, HTML or rich text
' bodies and a set of option flags. GetMimeCode returns a caller-set CustomMime as it is, or else
' calls AssembleMessageCode. AssembleMessageCode encodes the subject and plain text through
' ConvertToBase64RFC and turns images in HTMLImageLocationFolder into cid: references and
' attachment parts via ProcessHTMLImages. It then adds a removal link and tracking via
' PrepareTracking, and nests a multipart/alternative body inside a multipart/related wrapper. Each
' call rebuilds the message from the current properties and public fields, so they must be set
' before GetMimeCode is called.
Imports System.IO
Imports System.Text

Public Class MessageDefinition

    Public Function GetMimeCode() As String
        ' Any non-empty CustomMime wins outright, so no property, encoding or tracking option is
        ' applied to it.
        If mCustomMime = "" Then
            GetMimeCode = AssembleMessageCode()
        Else
            GetMimeCode = mCustomMime
        End If

    End Function

    Private Function AssembleMessageCode() As String
        Dim SubjectLine As String = ""
        Dim FromAddress As String = ""
        Dim HTMLCode As String = ""
        Dim PlainTextBody As String = ""
        Dim MyAttachment As String = ""

        ' The subject gets the RFC 2047 encoded-word form and the plain text gets line-broken
        ' Base64; both come back unchanged when EncodeBase64 is False or the text is all
        ' single-byte in UTF-8.
        SubjectLine = ConvertToBase64RFC(Me.SubjectLine, True)
        FromAddress = Me.FromAddress
        HTMLCode = Me.HtmlText
        PlainTextBody = ConvertToBase64RFC(Me.PlainText, False)

        ' This must run before the removal link and tracking are added, so image paths are already
        ' rewritten to cid: references; MyAttachment stays empty when no image folder is set.
        ProcessHTMLImages(HTMLCode, MyAttachment)

        ' Only a lowercase </body> is matched, and because this runs before PrepareTracking, this
        ' link's quoted href is also rewritten by click tracking.
        If Me.InsertRemovalLink = True Then HTMLCode = HTMLCode.Replace("</body>", "<a href=""http://www.bulkmail.example/removal.aspx"">" & Me.RemovalLinkText & "</a></body>")


        Dim Message As String = ""
        ' Headers are joined with CRLF; To carries ToLine as it is, which by default is the
        ' literal [Email] token.
        Message = Message & "Reply-To: " & FromAddress & vbCrLf
        Message = Message & "From: " & FromAddress & vbCrLf
        Message = Message & "To: " & Me.ToLine & vbCrLf
        Message = Message & "Subject: " & SubjectLine & vbCrLf
        Message = Message & "MIME-Version: 1.0" & vbCrLf
        Message = Message & "X-Mailer: AspQMail 2.0 4.03 (QSM260971F)" & vbCrLf
        If Me.Important = True Then Message = Message & "Importance: High" & vbCrLf Else Message = Message & "Importance: Normal" & vbCrLf

        ' The outer multipart/related part holds the text alternatives plus any image parts, so
        ' cid: references resolve within the same message.
        Message = Message & "Content-Type: multipart/related; boundary=""----=_MSG_PART_1""" & vbCrLf
        Message = Message & vbCrLf

        Message = Message & "------=_MSG_PART_1" & vbCrLf
        Message = Message & "Content-Type: multipart/alternative; boundary=""----=_MSG_PART_2""" & vbCrLf
        Message = Message & "Content-Transfer-Encoding: 8bit" & vbCrLf
        Message = Message & vbCrLf
        Message = Message & vbCrLf

        ' Equal lengths are taken to mean ConvertToBase64RFC returned the text untouched, so it
        ' goes out raw as 8bit; for example, 'Hello' stays 5 characters, while 'café' becomes
        ' 'Y2Fmw6k=' and takes the base64 branch.
        If PlainTextBody.Length = Me.PlainText.Length Then

            Message = Message & "------=_MSG_PART_2" & vbCrLf
            Message = Message & "Content-Type: text/plain" & vbCrLf
            Message = Message & "Content-Transfer-Encoding: 8bit" & vbCrLf
            Message = Message & vbCrLf

            Message = Message & Me.PlainText
            Message = Message & vbCrLf



        Else

            Message = Message & "------=_MSG_PART_2" & vbCrLf
            Message = Message & "Content-Type: text/plain" & vbCrLf
            Message = Message & "Content-Transfer-Encoding: base64" & vbCrLf
            Message = Message & vbCrLf

            Message = Message & PlainTextBody
            Message = Message & vbCrLf


        End If

        ' The test reads the original HtmlText, but the body written is HTMLCode after the image,
        ' removal link and tracking changes; rich text is used only when there is no HTML.
        If Trim(Me.HtmlText).Length > 0 Then
            Message = Message & "------=_MSG_PART_2" & vbCrLf
            Message = Message & "Content-Type: text/html" & vbCrLf
            Message = Message & "Content-Transfer-Encoding: 8bit" & vbCrLf
            Message = Message & vbCrLf

            Message = Message & Trim(PrepareTracking(HTMLCode))
            Message = Message & vbCrLf

        ElseIf Trim(Me.RichText).Length > 0 Then

            Message = Message & "------=_MSG_PART_2" & vbCrLf
            Message = Message & "Content-Type: text/richtext" & vbCrLf
            Message = Message & "Content-Transfer-Encoding: 8bit" & vbCrLf
            Message = Message & vbCrLf

            Message = Message & Trim(Me.RichText)
            Message = Message & vbCrLf


        End If

        ' This closes the inner alternative part; any image parts from ProcessHTMLImages follow
        ' inside the outer part.
        Message = Message & "------=_MSG_PART_2--" & vbCrLf
        Message = Message & vbCrLf

        If MyAttachment <> "" Then Message = Message & MyAttachment

        ' Normalises line endings: existing CRLF pairs are hidden behind a marker, each lone LF
        ' becomes CRLF, then the marker is turned back. So 'a' LF 'b' CRLF 'c' becomes 'a' CRLF
        ' 'b' CRLF 'c' without doubling any CR.
        Message = Replace(Message, vbCrLf, "<jnjnnjnjfefnjhebjgcgegf>")
        Message = Replace(Message, vbLf, vbCrLf)
        Message = Replace(Message, "<jnjnnjnjfefnjhebjgcgegf>", vbCrLf)

        ' The outer closing boundary is added after normalisation and after all attachment parts.
        Message = Message & "------=_MSG_PART_1--" & vbCrLf


        AssembleMessageCode = Message

    End Function


    ''' <summary>
    ''' Returns the input unchanged when EncodeBase64 is off or when the UTF-8 byte count equals the
    ''' character count. Otherwise includeISO picks either a header encoded-word, such as
    ''' '=?UTF-8?B?Y2Fmw6k=?=' for 'café', or plain line-broken Base64 for a body.
    ''' </summary>
    Private Function ConvertToBase64RFC(ByVal aString As String, ByVal includeISO As Boolean) As String

        Dim byteArray() As Byte

        If Me.EncodeBase64 = False Then Return aString
        'convert our string to a byte array, use UTF8 to make sure that international characters
        'are preserved

        byteArray = System.Text.Encoding.UTF8.GetBytes(aString)


        'check to see if our byte array is greater than our string array, if it is greater, we
        'will encode
        If byteArray.Length > aString.Length Then

            'now encode our byte array as a base64 string
            Dim base64String As String = Convert.ToBase64String(byteArray)

            'encapsulate the string data inside a UTF8 base 64 declaration as per RFC 2047

            If includeISO = True Then
                Return "=?UTF-8?B?" & base64String & "?="
            Else
                Return Convert.ToBase64String(byteArray, Base64FormattingOptions.InsertLineBreaks)
            End If

        Else
            'otherwise, we leave the message alone
            Return aString
        End If

    End Function

    Public Property SubjectLine() As String
        Get
            Return mSubjectLine
        End Get

        Set(ByVal value As String)
            mSubjectLine = value
        End Set
    End Property
    Public Property FromAddress() As String
        Get
            Return mFromAddress
        End Get

        Set(ByVal value As String)
            mFromAddress = value
        End Set
    End Property

    Public Property HtmlText() As String
        Get
            Return mHTMLText
        End Get

        Set(ByVal value As String)
            mHTMLText = value
        End Set
    End Property
    Public Property RichText() As String
        Get
            Return mRichText
        End Get

        Set(ByVal value As String)
            mRichText = value
        End Set
    End Property
    Public Property PlainText() As String
        Get
            Return mPlainText
        End Get

        Set(ByVal value As String)
            mPlainText = value
        End Set
    End Property
    Public Property Important() As Boolean
        Get
            Return mImportant
        End Get

        Set(ByVal value As Boolean)
            mImportant = value
        End Set
    End Property

    ''' <summary>
    ''' Backing fields default to empty strings, so the concatenations and length checks in
    ''' AssembleMessageCode only meet Nothing if a caller assigns it.
    ''' </summary>
    Private mFromAddress As String = ""
    Private mPlainText As String = ""
    Private mHTMLText As String = ""
    Private mRichText As String = ""
    Private FileAttachments As String = ""
    Private mSubjectLine As String = ""
    Private mImportant As Boolean = False


    ''' <summary>
    ''' These public option fields are read anew on each build.
    ''' </summary>
    Public EncodeBase64 As Boolean = False
    Public TrackViews As Boolean = True
    Public TrackClicks As Boolean = True
    Public AnonymousTracking As Boolean = False
    Public InsertRemovalLink As Boolean = True
    Public RemovalLinkText As String = "Click here to unsubscribe"
    Private mCustomMime As String = ""
    Public HTMLImageLocationFolder As String = ""

    ''' <summary>
    ''' The default To header value is the literal token [Email], which is kept as it is in the
    ''' output.
    ''' </summary>
    Private mToLine As String = "[Email]"

    Property CustomMime() As String
        Get
            Return Me.mCustomMime
        End Get

        Set(ByVal value As String)
            Me.mCustomMime = value
        End Set

    End Property

    ''' <summary>
    ''' Returns False and leaves both ByRef arguments untouched when no folder is set or Dir finds
    ''' nothing at it. Otherwise it replaces anAttachmentString with one part per file in the
    ''' folder, whatever the file's type.
    ''' </summary>
    Private Function ProcessHTMLImages(ByRef anHTMLText As String, ByRef anAttachmentString As String) As Boolean

        Dim ImageFiles() As String

        '************************************************************************************
        '*** from folder containing html test load all file names for rich text in html
        '*** for each file name, convert to base 64 and build attachment line for message
        '*** all image file names are expected to be prefixed by a path pointing to their
        '*** location ( i.e. http://something.com/someFolder/myFile.bmp) for html defintion
        '*** so all references to this file in the html text portion are replaced by a
        '*** cid: contentID. Within the attachment section, the encoding file names
        '*** are assigned the same contentID as specified in the html portion
        '*** cid tags trim the http:/ or any other folder specifications.
        '************************************************************************************

        If Me.HTMLImageLocationFolder = "" Then
            Return False
        End If

        If Dir(Me.HTMLImageLocationFolder) = "" Then
            Return False
        End If

        anAttachmentString = ""

        ImageFiles = Directory.GetFiles(Me.HTMLImageLocationFolder)

        Dim FolderArray() As String = Split(Me.HTMLImageLocationFolder, "\")
        Dim ImageFile As String
        Dim FileName As String
        ' Takes the second-last backslash segment, so a folder given as 'C:\mail\images\' yields
        ' 'images', and HTML references to 'images/logo.gif' become 'cid:logo.gif'; without the
        ' trailing backslash, the parent folder's name is taken instead.
        Dim FolderName As String = FolderArray(FolderArray.Length - 2)

        For Each ImageFile In ImageFiles

            FileName = Path.GetFileName(ImageFile)
            anHTMLText = anHTMLText.Replace(FolderName & "/" & FileName, "cid:" & FileName)
            ' The Content-ID is the bare file name, matching the cid: reference written just
            ' above; a file with no recognised extension gets no headers, so its part holds only
            ' the boundary and the data.
            Dim ContentInfo As String = GetContentTypeInfo(FileName)
            Dim EncodedFile As String = EncodeBase64File(ImageFile)

            anAttachmentString = anAttachmentString & "------=_MSG_PART_1" & vbCrLf
            anAttachmentString = anAttachmentString & ContentInfo
            anAttachmentString = anAttachmentString & EncodedFile
            anAttachmentString = anAttachmentString & vbCrLf & vbCrLf

        Next

        Return True

    End Function

    ''' <summary>
    ''' A read failure is thrown on, so that no message is built without the image.
    ''' </summary>
    Private Function EncodeBase64File(ByVal aFileName) As String

        Dim bytes As Byte()

        Try

            ' The whole file is read into memory, and InsertLineBreaks wraps the Base64 output at
            ' 76 characters per line.
            bytes = System.IO.File.ReadAllBytes(aFileName)
            Return System.Convert.ToBase64String(bytes, Base64FormattingOptions.InsertLineBreaks)

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Builds the part headers from an extension found anywhere in the lowercased name, checked in
    ''' the order gif, jpg/jpeg, png, bmp. A leading 'cid:' is stripped first, so 'cid:Logo.PNG'
    ''' gives image/png with Content-ID &lt;Logo.PNG&gt;.
    ''' </summary>
    Private Function GetContentTypeInfo(ByVal aFileName As String) As String

        Dim ReturnValue As String = ""
        Dim FinishLine As String = ""

        'trim additional file info into displayable image ( CID tag sees no file separators)

        If InStr(LCase(aFileName), "cid:") = 1 Then aFileName = Right(aFileName, Len(aFileName) - 4)

        If InStr(LCase(aFileName), ".gif") > 0 Then
            aFileName = "<" & aFileName & ">"
            ReturnValue = ReturnValue & "Content-Type: image/gif" & vbCrLf
            ReturnValue = ReturnValue & "Content-Transfer-Encoding: base64" & vbCrLf
            ReturnValue = ReturnValue & "Content-ID: " & aFileName & vbCrLf
            ReturnValue = ReturnValue & vbCrLf

        ElseIf InStr(LCase(aFileName), ".jpg") > 0 Or InStr(LCase(aFileName), ".jpeg") > 0 Then
            aFileName = "<" & aFileName & ">"
            ReturnValue = ReturnValue & "Content-Type: image/jpeg" & vbCrLf
            ReturnValue = ReturnValue & "Content-Transfer-Encoding: base64" & vbCrLf
            ReturnValue = ReturnValue & "Content-ID: " & aFileName & vbCrLf
            ReturnValue = ReturnValue & vbCrLf

        ElseIf InStr(LCase(aFileName), ".png") > 0 Then
            aFileName = "<" & aFileName & ">"
            ReturnValue = ReturnValue & "Content-Type: image/png" & vbCrLf
            ReturnValue = ReturnValue & "Content-Transfer-Encoding: base64" & vbCrLf
            ReturnValue = ReturnValue & "Content-ID: " & aFileName & vbCrLf
            ReturnValue = ReturnValue & vbCrLf

        ElseIf InStr(LCase(aFileName), ".bmp") > 0 Then
            aFileName = "<" & aFileName & ">"
            ReturnValue = ReturnValue & "Content-Type: image/bmp" & vbCrLf
            ReturnValue = ReturnValue & "Content-Transfer-Encoding: base64" & vbCrLf
            ReturnValue = ReturnValue & "Content-ID: " & aFileName & vbCrLf
            ReturnValue = ReturnValue & vbCrLf

        End If

        If InStr(aFileName, "file:\\") = 1 Then
            aFileName = Right(aFileName, Len(aFileName) - 8)
            aFileName = Replace(aFileName, "%20", " ")
        End If


        Return ReturnValue


    End Function

    ''' <summary>
    ''' Click tracking prefixes each href with a redirect URL carrying the job and recipient tokens.
    ''' A quoted href="page.htm" first becomes ...&amp;T="page.htm", and the third Replace drops
    ''' that stray quote, so the original target follows T=.
    ''' </summary>
    Private Function PrepareTracking(ByVal anHTMLText As String) As String

        Dim TrackingServer As String = "www.openstats.example"
        Dim ReturnString As String = anHTMLText
        Dim anEmail As String = "[Email]"
        ' Anonymous mode puts a fixed word in place of the [Email] token inside the tracking URLs.
        If Me.AnonymousTracking = True Then anEmail = "Anonymous"

        If Me.TrackClicks = True Then

            ReturnString = Replace(ReturnString, "href=h", "href=http://" & TrackingServer & "/tu/tr.aspx?ID=[=RDJOBID]&LEA=" & anEmail & "&T=h")
            ReturnString = Replace(ReturnString, "href=""", "href=""http://" & TrackingServer & "/tu/tr.aspx?ID=[=RDJOBID]&LEA=" & anEmail & "&T=""")
            ReturnString = Replace(ReturnString, "&T=""", "&T=")

        End If

        If Me.TrackViews = True Then
            ' The pixel is added only once: if the HTML already contains the view-tracking URL,
            ' nothing is inserted. Otherwise it goes before </body>, </BODY> or </Body>, and any
            ' other casing gets none.
            If ReturnString.Contains("http://" & TrackingServer & "/tu/t.aspx") = False Then
                ReturnString = Replace(ReturnString, "</body>", "<img border=0 src=""http://" & TrackingServer & "/tu/t.aspx?ID=[=RDJOBID]&LEA=" & anEmail & "&T=V"" width=1 height=1></body>")
                ReturnString = Replace(ReturnString, "</BODY>", "<img border=0 src=""http://" & TrackingServer & "/tu/t.aspx?ID=[=RDJOBID]&LEA=" & anEmail & "&T=V"" width=1 height=1></BODY>")
                ReturnString = Replace(ReturnString, "</Body>", "<img border=0 src=""http://" & TrackingServer & "/tu/t.aspx?ID=[=RDJOBID]&LEA=" & anEmail & "&T=V"" width=1 height=1></Body>")
            End If
        End If

        PrepareTracking = ReturnString

    End Function


    Property ToLine() As String
        Get
            Return mToLine
        End Get

        Set(ByVal value As String)
            'leave blank to send email to selected address or enter text
            'containing appropriate tags for substitution
            mToLine = value
        End Set

    End Property

End Class
