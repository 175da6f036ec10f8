''' <summary>
''' Modal dialog that gathers a name, email and password, checks them, and asks an AlnedexClient to
''' create a trial account on a given server. Callers should open it through ShowSignUpDialog, which
''' fills the product name, server address, port and two URLs before the form shows, because the
''' Load handler and the link and OK handlers read those fields. On success the new user ID,
''' protected password, email and name go to My.Settings and the result is OK, while a failed
''' request shows the error and the dialog still closes.
''' </summary>
Public Class DlgTrialSignUp

    Private mTermsAndConditionsUrl As String = ""
    Private mPurchaseUrl As String = ""
    Private mProductName As String = ""
    Private mAlnedexServer As String = ""
    Private mEmunServerPort As Integer = 1023

    Public Function ShowSignUpDialog(ByVal aProductName As String, ByVal anAlnedexServerIP As String, ByVal anAlnedexServerPort As Short, ByVal aPurchaseUrl As String, ByVal aTermsURL As String) As DialogResult
        mProductName = aProductName
        mAlnedexServer = anAlnedexServerIP
        ' The Short parameter widens into the Integer field, so callers cannot pass ports above
        ' 32767, and the default of 1023 is always replaced.
        mEmunServerPort = anAlnedexServerPort
        mPurchaseUrl = aPurchaseUrl
        mTermsAndConditionsUrl = aTermsURL
        Return Me.ShowDialog()
    End Function

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A loose test that requires only non-blank text containing an "@" and a "." anywhere, so
    ''' "a.b@" passes.
    ''' </summary>
    Private Function IsValidEmailAddress(ByVal aText As String) As Boolean
        If Trim(aText) = "" Then Return False
        If InStr(aText, "@") = 0 Then Return False
        If InStr(aText, ".") = 0 Then Return False
        Return True
    End Function

    Private Sub LLViewAgreement_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLViewAgreement.LinkClicked
        If mTermsAndConditionsUrl.Trim = "" Then
            MsgBox("No page containing the terms and conditions has been specified")
            Exit Sub
        End If
        Try
            ' Opens the URL with the system's default handler, and any failure is shown with the
            ' full exception text.
            Process.Start(mTermsAndConditionsUrl)
        Catch ex As Exception
            MsgBox("Error: " & ex.ToString)
        End Try
    End Sub

    Private Sub LLPurchase_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLPurchase.LinkClicked
        If mPurchaseUrl.Trim = "" Then
            MsgBox("No purchase page has been specified")
            Exit Sub
        End If
        Try
            Process.Start(mPurchaseUrl)
        Catch ex As Exception
            MsgBox("Error: " & ex.ToString)
        End Try
    End Sub

    Private Sub DlgTrialSignUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Works only because ShowSignUpDialog set mProductName before ShowDialog raised Load, and
        ' otherwise the "[ProductName]" placeholder becomes empty text.
        Me.Text = Me.Text.Replace("[ProductName]", mProductName)
        Me.Label3.Text = Me.Label3.Text.Replace("[ProductName]", mProductName)
        Me.Label11.Text = Me.Label11.Text.Replace("[ProductName]", mProductName)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The two entries must match exactly, including case, and this is checked before the
        ' address format.
        If EEmail.Text <> EConfirmEmail.Text Then
            MsgBox("Please confirm your email address", MsgBoxStyle.Information, Me.mProductName)
            Exit Sub
        End If
        If Not IsValidEmailAddress(EEmail.Text) Then
            MsgBox("Please enter a valid email address")
            Exit Sub
        End If
        ' Matching blank passwords pass, since nothing checks for an empty password.
        If EPassword.Text <> EConfirmPassword.Text Then
            MsgBox("Please confirm your password", MsgBoxStyle.Information, Me.mProductName)
            Exit Sub
        End If
        If Not CBAgreeToTerms.Checked Then
            MsgBox("You need to read and agree to our terms and conditions before you sign-up", MsgBoxStyle.Information, Me.mProductName)
            Exit Sub
        End If
        CreateTrial()
        ' Runs whether or not CreateTrial succeeded, so a failed sign-up also closes the dialog
        ' after its error message.
        Me.Close()
    End Sub

    Protected Sub CreateTrial()
        ' The server call blocks the UI thread, so the wait cursor shows for its length and is
        ' reset before either outcome is handled.
        Me.Cursor = Cursors.WaitCursor
        Dim alnedex As AlnedexClient
        alnedex = New AlnedexClient
        Dim anAlnedexUser As String = ""
        With alnedex
            .ServerIP = mAlnedexServer
            .ServerPort = mEmunServerPort
            anAlnedexUser = .CreateTrial(Me.EName.Text, Me.EEmail.Text, Me.EPassword.Text)
        End With
        Me.Cursor = Cursors.Default

        'check if successful - if not show error
        If alnedex.HasError Then
            MsgBox(alnedex.GetErrorDetails, MsgBoxStyle.Exclamation, Me.mProductName)
            Exit Sub
        End If

        'successful
        MsgBox("Account created. Your user ID is: " & anAlnedexUser, MsgBoxStyle.Information, Me.mProductName)
        My.Settings.RDUsername = anAlnedexUser
        ' Only the value from ProtectPassword is saved, never the password as typed.
        My.Settings.RDPassword = AlnedexClient.ProtectPassword(EPassword.Text)
        My.Settings.RDEmail = Me.EEmail.Text
        My.Settings.RDName = Me.EName.Text
        ' Without Save the stored account would not persist beyond this session.
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


End Class
