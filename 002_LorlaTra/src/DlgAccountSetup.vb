Imports System.Net.Mail

Public Class DlgAccountSetup
    ''' <summary>
    ''' These fields keep their defaults until ShowSetupDialog overwrites them, so the dialog shown
    ''' with a plain ShowDialog uses "ALNEDEX" and port 1023.
    ''' </summary>
    Private mProductName As String = "ALNEDEX"
    Private mAlnedexServer As String = ""
    Private mEmunServerPort As Integer = 1023
    Private mTermsAndConditionsUrl As String = ""
    Private mPurchaseUrl As String = ""

    Public Function ShowSetupDialog(ByVal aProductName As String, ByVal anAlnedexServerIP As String, ByVal anAlnedexServerPort As Int16, ByVal aPurchaseUrl As String, ByVal aTermsURL As String) As DialogResult
        mProductName = aProductName
        mAlnedexServer = anAlnedexServerIP
        ' The Int16 port widens to Integer without loss, so any value from -32768 to 32767 is
        ' accepted unchanged.
        mEmunServerPort = anAlnedexServerPort
        mPurchaseUrl = aPurchaseUrl
        mTermsAndConditionsUrl = aTermsURL
        ' The fields must be set before ShowDialog, because the Load handler runs inside it and
        ' reads mProductName for the placeholder text.
        ShowSetupDialog = ShowDialog()
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Any state other than RBGotAnAccount checked falls through to the trial sign-up branch.
        If RBGotAnAccount.Checked = True Then
            ' Each check exits early, so only the first missing or invalid field is reported.
            If EFromEmailAddress.Text = "" Then
                MsgBox("Please enter your email address.", MsgBoxStyle.Exclamation, mProductName)
                Exit Sub
            End If
            If Not IsValidEmailAddress(EFromEmailAddress.Text) Then
                MsgBox("Please enter a valid email address.", MsgBoxStyle.Exclamation, mProductName)
                Exit Sub
            End If
            If EUserName.Text = "" Then
                MsgBox("Please enter your " & mProductName & " username.", MsgBoxStyle.Exclamation, mProductName)
                Exit Sub
            End If
            If EPassword.Text = "" Then
                MsgBox("Please enter your " & mProductName & " password.", MsgBoxStyle.Exclamation, mProductName)
                Exit Sub
            End If
            'OK pre-checks are done, now query the server for account verification
            ' Here you are connecting to your ALNEDEX server.
            Dim AnAlnedexClient As New AlnedexClient
            With AnAlnedexClient
                .ServerIP = mAlnedexServer
                .ServerPort = mEmunServerPort
                .UserName = EUserName.Text
                .Password = EPassword.Text
                .RetrieveAccountStat()
            End With
            Me.Cursor = Cursors.Default
            ' User settings are written only when the account check reports no error; on error the
            ' dialog stays open for another try.
            If AnAlnedexClient.HasError Then
                MsgBox(AnAlnedexClient.GetErrorDetails, MsgBoxStyle.Exclamation, mProductName)
            Else
                DialogResult = Windows.Forms.DialogResult.OK
                My.Settings.RDEmail = EFromEmailAddress.Text
                My.Settings.RDName = EFromEmailAddress.Text
                ' The password is stored only after passing through AlnedexClient.ProtectPassword,
                ' not as typed.
                My.Settings.RDPassword = AlnedexClient.ProtectPassword(EPassword.Text)
                My.Settings.RDUsername = EUserName.Text
                My.Settings.Save()
                Me.Close()
            End If

        Else
            'Show the trial sign up form!
            Dim DlgTrialSignUp As New DlgTrialSignUp
            ' The same server, port and URLs are passed on; this dialog closes with OK only if the
            ' trial dialog returns OK, and otherwise stays open.
            Dim Result As DialogResult = DlgTrialSignUp.ShowSignUpDialog(mProductName, mAlnedexServer, mEmunServerPort, mPurchaseUrl, mTermsAndConditionsUrl)
            If Result = Windows.Forms.DialogResult.OK Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The check is loose: the text must be non-blank and contain an "@" and a "." anywhere, in any
    ''' order. For example, "a.b@c" passes and "user@host" fails.
    ''' </summary>
    Private Function IsValidEmailAddress(ByVal aText As String) As Boolean
        If Trim(aText) = "" Then
            Return False
        End If

        ' InStr is 1-based and returns 0 when the substring is absent.
        If InStr(aText, "@") = 0 Then
            Return False
        End If

        If InStr(aText, ".") = 0 Then
            Return False
        End If

        Return True
    End Function

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clicking one option clears the other, so the two choices stay mutually exclusive.
    ''' </summary>
    Private Sub RBTrialSignUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTrialSignUp.Click
        RBGotAnAccount.Checked = False
    End Sub

    Private Sub RBGotAnAccount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBGotAnAccount.Click
        RBTrialSignUp.Checked = False
    End Sub

    Private Sub DlgAccountSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The "[ProductName]" token in the caption and labels is replaced once at load, using the
        ' name passed to ShowSetupDialog.
        Me.Text = Me.Text.Replace("[ProductName]", mProductName)
        Label4.Text = Label4.Text.Replace("[ProductName]", mProductName)
        Label2.Text = Label2.Text.Replace("[ProductName]", mProductName)
        RBGotAnAccount.Text = RBGotAnAccount.Text.Replace("[ProductName]", mProductName)
    End Sub

End Class
