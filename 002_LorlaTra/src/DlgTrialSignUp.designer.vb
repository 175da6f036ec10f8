<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgTrialSignUp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EConfirmPassword = New System.Windows.Forms.TextBox()
        Me.EEmail = New System.Windows.Forms.TextBox()
        Me.EName = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.EConfirmEmail = New System.Windows.Forms.TextBox()
        Me.EPassword = New System.Windows.Forms.TextBox()
        Me.CBAgreeToTerms = New System.Windows.Forms.CheckBox()
        Me.LLViewAgreement = New System.Windows.Forms.LinkLabel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LRecipientCount = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LLPurchase = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EConfirmPassword
        '
        Me.EConfirmPassword.Location = New System.Drawing.Point(171, 205)
        Me.EConfirmPassword.MaxLength = 11
        Me.EConfirmPassword.Name = "EConfirmPassword"
        Me.EConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.EConfirmPassword.Size = New System.Drawing.Size(194, 20)
        Me.EConfirmPassword.TabIndex = 4
        '
        'EEmail
        '
        Me.EEmail.Location = New System.Drawing.Point(171, 86)
        Me.EEmail.MaxLength = 250
        Me.EEmail.Name = "EEmail"
        Me.EEmail.Size = New System.Drawing.Size(194, 20)
        Me.EEmail.TabIndex = 1
        '
        'EName
        '
        Me.EName.Location = New System.Drawing.Point(171, 57)
        Me.EName.MaxLength = 120
        Me.EName.Name = "EName"
        Me.EName.Size = New System.Drawing.Size(194, 20)
        Me.EName.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.EConfirmPassword)
        Me.Panel1.Controls.Add(Me.EEmail)
        Me.Panel1.Controls.Add(Me.EConfirmEmail)
        Me.Panel1.Controls.Add(Me.EName)
        Me.Panel1.Controls.Add(Me.EPassword)
        Me.Panel1.Controls.Add(Me.CBAgreeToTerms)
        Me.Panel1.Controls.Add(Me.LLViewAgreement)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.LRecipientCount)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(8, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(389, 379)
        Me.Panel1.TabIndex = 32
        '
        'EConfirmEmail
        '
        Me.EConfirmEmail.Location = New System.Drawing.Point(171, 112)
        Me.EConfirmEmail.MaxLength = 250
        Me.EConfirmEmail.Name = "EConfirmEmail"
        Me.EConfirmEmail.Size = New System.Drawing.Size(194, 20)
        Me.EConfirmEmail.TabIndex = 2
        '
        'EPassword
        '
        Me.EPassword.Location = New System.Drawing.Point(172, 179)
        Me.EPassword.MaxLength = 11
        Me.EPassword.Name = "EPassword"
        Me.EPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.EPassword.Size = New System.Drawing.Size(194, 20)
        Me.EPassword.TabIndex = 3
        '
        'CBAgreeToTerms
        '
        Me.CBAgreeToTerms.AutoSize = True
        Me.CBAgreeToTerms.Location = New System.Drawing.Point(34, 235)
        Me.CBAgreeToTerms.Name = "CBAgreeToTerms"
        Me.CBAgreeToTerms.Size = New System.Drawing.Size(285, 17)
        Me.CBAgreeToTerms.TabIndex = 5
        Me.CBAgreeToTerms.Text = "Yes, I have read and agree to the terms and conditions"
        Me.CBAgreeToTerms.UseVisualStyleBackColor = True
        '
        'LLViewAgreement
        '
        Me.LLViewAgreement.AutoSize = True
        Me.LLViewAgreement.Location = New System.Drawing.Point(175, 262)
        Me.LLViewAgreement.Name = "LLViewAgreement"
        Me.LLViewAgreement.Size = New System.Drawing.Size(196, 13)
        Me.LLViewAgreement.TabIndex = 6
        Me.LLViewAgreement.TabStop = True
        Me.LLViewAgreement.Text = "Click here to view Terms and Conditions"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(15, 353)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(341, 13)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "3. You may only register one free trial account per computer"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(32, 210)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(111, 13)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Confirm Password:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(31, 184)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 13)
        Me.Label15.TabIndex = 34
        Me.Label15.Text = "Choose Password:"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(15, 329)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(323, 15)
        Me.Label12.TabIndex = 34
        Me.Label12.Text = "2. Free email addresses may not be accepted."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(15, 305)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(371, 22)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "1. You may only use [ProductName] to send email to opt-in addresses"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(9, 283)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Please note:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(31, 137)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(334, 33)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Please make sure that your email address is correct, as your login information wi" & _
            "ll be sent to that address."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(32, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Confirm Email Address:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(31, 86)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Email Address:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(31, 59)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Name:"
        '
        'LRecipientCount
        '
        Me.LRecipientCount.AutoSize = True
        Me.LRecipientCount.Location = New System.Drawing.Point(101, 84)
        Me.LRecipientCount.Name = "LRecipientCount"
        Me.LRecipientCount.Size = New System.Drawing.Size(0, 13)
        Me.LRecipientCount.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 255)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(348, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Please enter your name and email address below:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(9, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(248, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Sign-up for a [ProductName] Trial Account"
        '
        'LLPurchase
        '
        Me.LLPurchase.AutoSize = True
        Me.LLPurchase.Location = New System.Drawing.Point(5, 407)
        Me.LLPurchase.Name = "LLPurchase"
        Me.LLPurchase.Size = New System.Drawing.Size(95, 13)
        Me.LLPurchase.TabIndex = 33
        Me.LLPurchase.TabStop = True
        Me.LLPurchase.Text = "Purchase Account"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(181, 215)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 13)
        Me.Label5.TabIndex = 37
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(179, 188)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Username"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Sign-up"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(251, 391)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 34
        '
        'DlgTrialSignUp
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(402, 425)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LLPurchase)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgTrialSignUp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sign-up for your [ProductName]Trial"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents EEmail As System.Windows.Forms.TextBox
    Friend WithEvents EName As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents EConfirmEmail As System.Windows.Forms.TextBox
    Friend WithEvents EPassword As System.Windows.Forms.TextBox
    Friend WithEvents CBAgreeToTerms As System.Windows.Forms.CheckBox
    Friend WithEvents LLViewAgreement As System.Windows.Forms.LinkLabel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LRecipientCount As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LLPurchase As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

End Class
