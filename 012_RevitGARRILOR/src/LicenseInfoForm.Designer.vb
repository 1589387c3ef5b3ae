<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LicenseInfoForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfoForm))
        Me.IsRegisteredLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.NotRegisteredLabel = New System.Windows.Forms.Label()
        Me.PurchaseButton = New System.Windows.Forms.Button()
        Me.RequestCodeButton = New System.Windows.Forms.Button()
        Me.ActivateRegistrationButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RegCodeLabel = New System.Windows.Forms.Label()
        Me.RegCodeEntry = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.RequestNetworkKeyButton = New System.Windows.Forms.Button()
        Me.RequestCodeBox = New System.Windows.Forms.TextBox()
        Me.RequestCodeLabel = New System.Windows.Forms.Label()
        Me.RequestLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SiteKeyLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ActivationNoteLabel = New System.Windows.Forms.Label()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'IsRegisteredLabel
        '
        Me.IsRegisteredLabel.AutoSize = True
        Me.IsRegisteredLabel.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsRegisteredLabel.Location = New System.Drawing.Point(256, 38)
        Me.IsRegisteredLabel.Name = "IsRegisteredLabel"
        Me.IsRegisteredLabel.Size = New System.Drawing.Size(217, 23)
        Me.IsRegisteredLabel.TabIndex = 0
        Me.IsRegisteredLabel.Text = "This product is registered."
        Me.IsRegisteredLabel.Visible = False
        '
        'CloseButton
        '
        Me.CloseButton.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CloseButton.Location = New System.Drawing.Point(611, 358)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 26)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'NotRegisteredLabel
        '
        Me.NotRegisteredLabel.AutoSize = True
        Me.NotRegisteredLabel.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotRegisteredLabel.Location = New System.Drawing.Point(204, 18)
        Me.NotRegisteredLabel.Name = "NotRegisteredLabel"
        Me.NotRegisteredLabel.Size = New System.Drawing.Size(333, 23)
        Me.NotRegisteredLabel.TabIndex = 2
        Me.NotRegisteredLabel.Text = "This software is not currently registered."
        '
        'PurchaseButton
        '
        Me.PurchaseButton.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PurchaseButton.Location = New System.Drawing.Point(445, 63)
        Me.PurchaseButton.Name = "PurchaseButton"
        Me.PurchaseButton.Size = New System.Drawing.Size(241, 26)
        Me.PurchaseButton.TabIndex = 3
        Me.PurchaseButton.Text = "Purchase License"
        Me.PurchaseButton.UseVisualStyleBackColor = True
        '
        'RequestCodeButton
        '
        Me.RequestCodeButton.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestCodeButton.Location = New System.Drawing.Point(445, 124)
        Me.RequestCodeButton.Name = "RequestCodeButton"
        Me.RequestCodeButton.Size = New System.Drawing.Size(241, 26)
        Me.RequestCodeButton.TabIndex = 4
        Me.RequestCodeButton.Text = "Request Individual User Registration Key"
        Me.RequestCodeButton.UseVisualStyleBackColor = True
        '
        'ActivateRegistrationButton
        '
        Me.ActivateRegistrationButton.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivateRegistrationButton.Location = New System.Drawing.Point(445, 317)
        Me.ActivateRegistrationButton.Name = "ActivateRegistrationButton"
        Me.ActivateRegistrationButton.Size = New System.Drawing.Size(241, 26)
        Me.ActivateRegistrationButton.TabIndex = 5
        Me.ActivateRegistrationButton.Text = "Activate Registration"
        Me.ActivateRegistrationButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(61, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(287, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Licenses may be purchased on the product website."
        '
        'RegCodeLabel
        '
        Me.RegCodeLabel.AutoSize = True
        Me.RegCodeLabel.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegCodeLabel.Location = New System.Drawing.Point(22, 293)
        Me.RegCodeLabel.Name = "RegCodeLabel"
        Me.RegCodeLabel.Size = New System.Drawing.Size(242, 18)
        Me.RegCodeLabel.TabIndex = 11
        Me.RegCodeLabel.Text = "Enter Received Registration Key Here:"
        '
        'RegCodeEntry
        '
        Me.RegCodeEntry.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegCodeEntry.Location = New System.Drawing.Point(278, 291)
        Me.RegCodeEntry.Name = "RegCodeEntry"
        Me.RegCodeEntry.Size = New System.Drawing.Size(408, 23)
        Me.RegCodeEntry.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(140, 368)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(165, 15)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Documentation and Updates:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(311, 368)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(159, 15)
        Me.LinkLabel1.TabIndex = 14
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.toolvendor.example"
        '
        'RequestNetworkKeyButton
        '
        Me.RequestNetworkKeyButton.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestNetworkKeyButton.Location = New System.Drawing.Point(445, 158)
        Me.RequestNetworkKeyButton.Name = "RequestNetworkKeyButton"
        Me.RequestNetworkKeyButton.Size = New System.Drawing.Size(241, 26)
        Me.RequestNetworkKeyButton.TabIndex = 15
        Me.RequestNetworkKeyButton.Text = "Request Enterprise Site License Key"
        Me.RequestNetworkKeyButton.UseVisualStyleBackColor = True
        '
        'RequestCodeBox
        '
        Me.RequestCodeBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RequestCodeBox.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestCodeBox.Location = New System.Drawing.Point(278, 209)
        Me.RequestCodeBox.Name = "RequestCodeBox"
        Me.RequestCodeBox.Size = New System.Drawing.Size(408, 23)
        Me.RequestCodeBox.TabIndex = 16
        Me.RequestCodeBox.Visible = False
        '
        'RequestCodeLabel
        '
        Me.RequestCodeLabel.AutoSize = True
        Me.RequestCodeLabel.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestCodeLabel.Location = New System.Drawing.Point(22, 210)
        Me.RequestCodeLabel.Name = "RequestCodeLabel"
        Me.RequestCodeLabel.Size = New System.Drawing.Size(229, 18)
        Me.RequestCodeLabel.TabIndex = 17
        Me.RequestCodeLabel.Text = "Send your Activation Request Code:"
        Me.RequestCodeLabel.Visible = False
        '
        'RequestLinkLabel
        '
        Me.RequestLinkLabel.AutoSize = True
        Me.RequestLinkLabel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestLinkLabel.Location = New System.Drawing.Point(275, 234)
        Me.RequestLinkLabel.Name = "RequestLinkLabel"
        Me.RequestLinkLabel.Size = New System.Drawing.Size(367, 15)
        Me.RequestLinkLabel.TabIndex = 18
        Me.RequestLinkLabel.TabStop = True
        Me.RequestLinkLabel.Text = "E-mail activation request code to support@toolvendor.example"
        Me.RequestLinkLabel.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(22, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(181, 18)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Need to purchase a license?"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(22, 116)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(174, 18)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Need to activate a license?"
        '
        'SiteKeyLinkLabel
        '
        Me.SiteKeyLinkLabel.AutoSize = True
        Me.SiteKeyLinkLabel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteKeyLinkLabel.Location = New System.Drawing.Point(245, 323)
        Me.SiteKeyLinkLabel.Name = "SiteKeyLinkLabel"
        Me.SiteKeyLinkLabel.Size = New System.Drawing.Size(147, 15)
        Me.SiteKeyLinkLabel.TabIndex = 21
        Me.SiteKeyLinkLabel.TabStop = True
        Me.SiteKeyLinkLabel.Text = "Set a site key for all users"
        '
        'ActivationNoteLabel
        '
        Me.ActivationNoteLabel.AutoSize = True
        Me.ActivationNoteLabel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivationNoteLabel.Location = New System.Drawing.Point(130, 258)
        Me.ActivationNoteLabel.Name = "ActivationNoteLabel"
        Me.ActivationNoteLabel.Size = New System.Drawing.Size(556, 15)
        Me.ActivationNoteLabel.TabIndex = 22
        Me.ActivationNoteLabel.Text = "Allow 1 to 24 hours to receive a registration key.  Continue work and come back t" &
    "o enter received key."
        Me.ActivationNoteLabel.Visible = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(64, 137)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(359, 66)
        Me.RichTextBox1.TabIndex = 23
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'LicenseInfoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(738, 400)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.ActivationNoteLabel)
        Me.Controls.Add(Me.SiteKeyLinkLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.RequestLinkLabel)
        Me.Controls.Add(Me.RequestCodeBox)
        Me.Controls.Add(Me.RequestNetworkKeyButton)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.RegCodeEntry)
        Me.Controls.Add(Me.RegCodeLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ActivateRegistrationButton)
        Me.Controls.Add(Me.RequestCodeButton)
        Me.Controls.Add(Me.PurchaseButton)
        Me.Controls.Add(Me.NotRegisteredLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.IsRegisteredLabel)
        Me.Controls.Add(Me.RequestCodeLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LicenseInfoForm"
        Me.Text = "License Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents IsRegisteredLabel As Label
    Friend WithEvents CloseButton As Button
    Friend WithEvents NotRegisteredLabel As Label
    Friend WithEvents PurchaseButton As Button
    Friend WithEvents RequestCodeButton As Button
    Friend WithEvents ActivateRegistrationButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents RegCodeLabel As Label
    Friend WithEvents RegCodeEntry As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents RequestNetworkKeyButton As Button
    Friend WithEvents RequestCodeBox As TextBox
    Friend WithEvents RequestCodeLabel As Label
    Friend WithEvents RequestLinkLabel As LinkLabel
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents SiteKeyLinkLabel As LinkLabel
    Friend WithEvents ActivationNoteLabel As Label
    Friend WithEvents RichTextBox1 As RichTextBox
End Class
