Imports System.Windows.Forms

''' <summary>
''' The real setup dialog is filled in while EditAccountSettings is still running. A timer on the
''' same thread polls every 100 ms until the dialog is open, then stops itself, picks an existing
''' login and clicks OK.
''' </summary>
Public Class AccountSetupTests

    <Fact>
    Public Sub EditAccountSettingsChecksTheLoginSavesItAndTheNextClientUsesIt()
        Dim lClient = NewClient("", "")
        Dim lTimer As New Timer With {.Interval = 100}
        AddHandler lTimer.Tick, Sub()
                                    Dim lDialog = Application.OpenForms.OfType(Of DlgAccountSetup)().FirstOrDefault()
                                    If lDialog Is Nothing Then Return
                                    lTimer.Stop()
                                    lDialog.RBGotAnAccount.Checked = True
                                    lDialog.EFromEmailAddress.Text = "demo@shop.example"
                                    lDialog.EUserName.Text = "demo"
                                    lDialog.EPassword.Text = "demo123"
                                    lDialog.OK_Button.PerformClick()
                                End Sub
        lTimer.Start()
        lClient.EditAccountSettings()
        lTimer.Dispose()
        Assert.Equal("demo", lClient.UserName)
        ' A fresh client reads the saved password back, yet the stored setting must not contain it
        ' as plain text.
        Assert.Equal("demo123", New AlnedexClient().Password)
        Assert.DoesNotContain("demo123", Global.LorlaTra.My.MySettings.Default.RDPassword)
        ' Reading the stats shows that the server accepts the saved login.
        Assert.Equal("1000", lClient.RetrieveAccountStat().TotalEmailCredits)
    End Sub

End Class
