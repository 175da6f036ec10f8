''' <summary>
''' Checks the MIME text that GetMimeCode builds from a MessageDefinition, with no server involved.
''' Headers come first, then nested multipart sections. The plain part and either an HTML or a rich
''' text part use CRLF lines and 8bit unless EncodeBase64 is set. By default the HTML gets tracked
''' links, a removal link and a view image with the recipient marker or Anonymous, and folder images
''' become cid parts. Each test starts from NewMessage and changes only what it checks, and a set
''' CustomMime is returned untouched.
''' </summary>
Public Class MessageDefinitionTests

    ''' <summary>
    ''' The HTML holds one link so there is something for link tracking to rewrite. The plain text
    ''' uses LF so the CRLF conversion shows.
    ''' </summary>
    Private Function NewMessage() As MessageDefinition
        Dim lMessage As New MessageDefinition
        lMessage.FromAddress = "news@shop.example"
        lMessage.SubjectLine = "Spring offers"
        lMessage.PlainText = "Hello" & vbLf & "friend"
        lMessage.HtmlText = "<html><body><a href=""http://shop.example/"">Shop</a></body></html>"
        Return lMessage
    End Function

    ''' <summary>
    ''' With the removal link and both kinds of tracking off, the HTML stays as given. The closing
    ''' boundaries show part 2 nested inside part 1.
    ''' </summary>
    <Fact>
    Public Sub BuildsPlainAndHtmlPartsWithCrLfLines()
        Dim lMessage = NewMessage()
        lMessage.InsertRemovalLink = False
        lMessage.TrackClicks = False
        lMessage.TrackViews = False
        Dim lMime = lMessage.GetMimeCode()
        Assert.StartsWith("Reply-To: news@shop.example" & vbCrLf & "From: news@shop.example" & vbCrLf & "To: [Email]" & vbCrLf & "Subject: Spring offers" & vbCrLf, lMime)
        Assert.Contains("Content-Type: text/plain" & vbCrLf & "Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf & "Hello" & vbCrLf & "friend" & vbCrLf, lMime)
        Assert.Contains("Content-Type: text/html" & vbCrLf & "Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf & "<html><body><a href=""http://shop.example/"">Shop</a></body></html>" & vbCrLf, lMime)
        Assert.DoesNotContain("text/richtext", lMime)
        Assert.EndsWith("------=_MSG_PART_2--" & vbCrLf & vbCrLf & "------=_MSG_PART_1--" & vbCrLf, lMime)
    End Sub

    ''' <summary>
    ''' The subject appears as a UTF-8 "B" encoded word, and the plain part is base64 with its own
    ''' transfer-encoding header.
    ''' </summary>
    <Fact>
    Public Sub EncodesSubjectAndPlainTextWhenAsked()
        Dim lMessage = NewMessage()
        lMessage.SubjectLine = "Café"
        lMessage.PlainText = "Grüße"
        lMessage.EncodeBase64 = True
        Dim lMime = lMessage.GetMimeCode()
        Assert.Contains("Subject: =?UTF-8?B?Q2Fmw6k=?=" & vbCrLf, lMime)
        Assert.Contains("Content-Type: text/plain" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "R3LDvMOfZQ==" & vbCrLf, lMime)
    End Sub

    ''' <summary>
    ''' An HtmlText of only spaces counts as no HTML, so the rich text part is used. With real HTML
    ''' no rich text part appears, as the first test shows.
    ''' </summary>
    <Fact>
    Public Sub UsesRichTextOnlyWithoutHtml()
        Dim lMessage = NewMessage()
        lMessage.HtmlText = "  "
        lMessage.RichText = "{\rtf1 Hello}"
        Dim lMime = lMessage.GetMimeCode()
        Assert.Contains("Content-Type: text/richtext" & vbCrLf & "Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf & "{\rtf1 Hello}" & vbCrLf, lMime)
        Assert.DoesNotContain("text/html", lMime)
    End Sub

    ''' <summary>
    ''' With the defaults on, each link target moves into the T value of a tracking URL that carries
    ''' the job and recipient markers. The removal link and a 1x1 view image come just before
    ''' &lt;/body&gt;.
    ''' </summary>
    <Fact>
    Public Sub AddsRemovalLinkAndTracksClicksAndViews()
        Dim lMime = NewMessage().GetMimeCode()
        Assert.Contains("<a href=""http://www.openstats.example/tu/tr.aspx?ID=[=RDJOBID]&LEA=[Email]&T=http://shop.example/"">Shop</a>", lMime)
        Assert.Contains("<a href=""http://www.openstats.example/tu/tr.aspx?ID=[=RDJOBID]&LEA=[Email]&T=http://www.bulkmail.example/removal.aspx"">Click here to unsubscribe</a>" &
                        "<img border=0 src=""http://www.openstats.example/tu/t.aspx?ID=[=RDJOBID]&LEA=[Email]&T=V"" width=1 height=1></body>", lMime)
    End Sub

    ''' <summary>
    ''' AnonymousTracking puts Anonymous in place of the [Email] marker in every tracked URL.
    ''' </summary>
    <Fact>
    Public Sub TracksAnonymouslyWhenAsked()
        Dim lMessage = NewMessage()
        lMessage.AnonymousTracking = True
        Dim lMime = lMessage.GetMimeCode()
        Assert.Contains("LEA=Anonymous&T=http://shop.example/", lMime)
        Assert.DoesNotContain("LEA=[Email]", lMime)
    End Sub

    ''' <summary>
    ''' The src uses the folder name as a relative path, while HTMLImageLocationFolder is the full
    ''' path with backslashes and a trailing one. The image is matched by file name and becomes a
    ''' cid reference. 60 bytes give 80 base64 characters, so the expected text breaks once, after
    ''' 76.
    ''' </summary>
    <Fact>
    Public Sub EmbedsTheImagesOfTheFolder()
        Dim lFolder = Path.Combine(Path.GetTempPath(), "mdimg" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(lFolder)
        Dim lGif = Enumerable.Repeat(CByte(71), 60).ToArray()
        File.WriteAllBytes(Path.Combine(lFolder, "logo.gif"), lGif)
        Dim lFolderName = Path.GetFileName(lFolder)
        Dim lMessage = NewMessage()
        lMessage.HtmlText = "<html><body><img src=""" & lFolderName & "/logo.gif""></body></html>"
        lMessage.HTMLImageLocationFolder = lFolder.Replace("/", "\") & "\"
        Dim lMime = lMessage.GetMimeCode()
        Assert.Contains("<img src=""cid:logo.gif"">", lMime)
        Assert.Contains("------=_MSG_PART_1" & vbCrLf & "Content-Type: image/gif" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf &
                        "Content-ID: <logo.gif>" & vbCrLf & vbCrLf & Convert.ToBase64String(lGif).Insert(76, vbCrLf) & vbCrLf & vbCrLf & "------=_MSG_PART_1--" & vbCrLf, lMime)
        Directory.Delete(lFolder, True)
    End Sub

    ''' <summary>
    ''' The LF line breaks stay as they are, so CustomMime gets no CRLF conversion.
    ''' </summary>
    <Fact>
    Public Sub ReturnsCustomMimeAsItIs()
        Dim lMessage = NewMessage()
        lMessage.CustomMime = "Subject: own" & vbLf & vbLf & "body"
        Assert.Equal("Subject: own" & vbLf & vbLf & "body", lMessage.GetMimeCode())
    End Sub

End Class
