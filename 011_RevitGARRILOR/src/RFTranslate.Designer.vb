<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RFTranslate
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RFTranslate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PreferredLanguageComboBox = New System.Windows.Forms.ComboBox()
        Me.AddNewButton = New System.Windows.Forms.Button()
        Me.TranslateDataGridView = New System.Windows.Forms.DataGridView()
        Me.Language = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Translation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MyTranslationImprovement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.SaveChangesButton = New System.Windows.Forms.Button()
        Me.DiscardChangesButton = New System.Windows.Forms.Button()
        Me.DownloadTranslationsButton = New System.Windows.Forms.Button()
        Me.ShareMyTranslationsButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TranslationPathLabel = New System.Windows.Forms.Label()
        Me.SearchTimer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.TranslateDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Preferred Language:"
        '
        'PreferredLanguageComboBox
        '
        Me.PreferredLanguageComboBox.FormattingEnabled = True
        Me.PreferredLanguageComboBox.Location = New System.Drawing.Point(150, 12)
        Me.PreferredLanguageComboBox.Name = "PreferredLanguageComboBox"
        Me.PreferredLanguageComboBox.Size = New System.Drawing.Size(176, 21)
        Me.PreferredLanguageComboBox.TabIndex = 1
        '
        'AddNewButton
        '
        Me.AddNewButton.Location = New System.Drawing.Point(332, 10)
        Me.AddNewButton.Name = "AddNewButton"
        Me.AddNewButton.Size = New System.Drawing.Size(99, 23)
        Me.AddNewButton.TabIndex = 2
        Me.AddNewButton.Text = "Add/Manage"
        Me.AddNewButton.UseVisualStyleBackColor = True
        '
        'TranslateDataGridView
        '
        Me.TranslateDataGridView.AllowUserToAddRows = False
        Me.TranslateDataGridView.AllowUserToDeleteRows = False
        Me.TranslateDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.TranslateDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.TranslateDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.TranslateDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TranslateDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TranslateDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Language, Me.TextColumn, Me.Translation, Me.MyTranslationImprovement})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TranslateDataGridView.DefaultCellStyle = DataGridViewCellStyle1
        Me.TranslateDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.TranslateDataGridView.Location = New System.Drawing.Point(13, 53)
        Me.TranslateDataGridView.Name = "TranslateDataGridView"
        Me.TranslateDataGridView.RowHeadersWidth = 25
        Me.TranslateDataGridView.Size = New System.Drawing.Size(1074, 450)
        Me.TranslateDataGridView.TabIndex = 37
        '
        'Language
        '
        Me.Language.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Language.HeaderText = "Language"
        Me.Language.Name = "Language"
        Me.Language.ReadOnly = True
        Me.Language.Width = 120
        '
        'TextColumn
        '
        Me.TextColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.TextColumn.HeaderText = "Text"
        Me.TextColumn.Name = "TextColumn"
        Me.TextColumn.ReadOnly = True
        Me.TextColumn.Width = 380
        '
        'Translation
        '
        Me.Translation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Translation.HeaderText = "Translation"
        Me.Translation.Name = "Translation"
        Me.Translation.ReadOnly = True
        Me.Translation.Width = 380
        '
        'MyTranslationImprovement
        '
        Me.MyTranslationImprovement.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.MyTranslationImprovement.HeaderText = "My Translation Improvement"
        Me.MyTranslationImprovement.Name = "MyTranslationImprovement"
        Me.MyTranslationImprovement.Width = 380
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(862, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Search:"
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchTextBox.Location = New System.Drawing.Point(912, 12)
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.SearchTextBox.Size = New System.Drawing.Size(175, 20)
        Me.SearchTextBox.TabIndex = 39
        '
        'SaveChangesButton
        '
        Me.SaveChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveChangesButton.Location = New System.Drawing.Point(981, 509)
        Me.SaveChangesButton.Name = "SaveChangesButton"
        Me.SaveChangesButton.Size = New System.Drawing.Size(106, 23)
        Me.SaveChangesButton.TabIndex = 40
        Me.SaveChangesButton.Text = "Save Changes"
        Me.SaveChangesButton.UseVisualStyleBackColor = True
        '
        'DiscardChangesButton
        '
        Me.DiscardChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardChangesButton.Location = New System.Drawing.Point(869, 509)
        Me.DiscardChangesButton.Name = "DiscardChangesButton"
        Me.DiscardChangesButton.Size = New System.Drawing.Size(106, 23)
        Me.DiscardChangesButton.TabIndex = 41
        Me.DiscardChangesButton.Text = "Discard Changes"
        Me.DiscardChangesButton.UseVisualStyleBackColor = True
        '
        'DownloadTranslationsButton
        '
        Me.DownloadTranslationsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DownloadTranslationsButton.Location = New System.Drawing.Point(21, 562)
        Me.DownloadTranslationsButton.Name = "DownloadTranslationsButton"
        Me.DownloadTranslationsButton.Size = New System.Drawing.Size(325, 23)
        Me.DownloadTranslationsButton.TabIndex = 42
        Me.DownloadTranslationsButton.Text = "Download Latest Translations"
        Me.DownloadTranslationsButton.UseVisualStyleBackColor = True
        '
        'ShareMyTranslationsButton
        '
        Me.ShareMyTranslationsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShareMyTranslationsButton.Location = New System.Drawing.Point(352, 562)
        Me.ShareMyTranslationsButton.Name = "ShareMyTranslationsButton"
        Me.ShareMyTranslationsButton.Size = New System.Drawing.Size(270, 23)
        Me.ShareMyTranslationsButton.TabIndex = 43
        Me.ShareMyTranslationsButton.Text = "Share My Translations with Others"
        Me.ShareMyTranslationsButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.Location = New System.Drawing.Point(1012, 562)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 44
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'TranslationPathLabel
        '
        Me.TranslationPathLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TranslationPathLabel.AutoSize = True
        Me.TranslationPathLabel.Location = New System.Drawing.Point(12, 588)
        Me.TranslationPathLabel.Name = "TranslationPathLabel"
        Me.TranslationPathLabel.Size = New System.Drawing.Size(129, 13)
        Me.TranslationPathLabel.TabIndex = 45
        Me.TranslationPathLabel.Text = "Translations are saved to:"
        '
        'SearchTimer1
        '
        Me.SearchTimer1.Enabled = True
        Me.SearchTimer1.Interval = 500
        '
        'RFTranslate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1101, 610)
        Me.Controls.Add(Me.TranslationPathLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ShareMyTranslationsButton)
        Me.Controls.Add(Me.DownloadTranslationsButton)
        Me.Controls.Add(Me.DiscardChangesButton)
        Me.Controls.Add(Me.SaveChangesButton)
        Me.Controls.Add(Me.SearchTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TranslateDataGridView)
        Me.Controls.Add(Me.AddNewButton)
        Me.Controls.Add(Me.PreferredLanguageComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RFTranslate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RF Translate (BETA: Please share your translations to make to tool better for al" & _
    "l)"
        CType(Me.TranslateDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PreferredLanguageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AddNewButton As System.Windows.Forms.Button
    Friend WithEvents TranslateDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveChangesButton As System.Windows.Forms.Button
    Friend WithEvents DiscardChangesButton As System.Windows.Forms.Button
    Friend WithEvents DownloadTranslationsButton As System.Windows.Forms.Button
    Friend WithEvents ShareMyTranslationsButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents TranslationPathLabel As System.Windows.Forms.Label
    Friend WithEvents SearchTimer1 As System.Windows.Forms.Timer
    Friend WithEvents Language As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Translation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MyTranslationImprovement As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
