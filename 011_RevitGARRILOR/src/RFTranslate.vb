Imports System.ComponentModel
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports System.Text
Imports System.Net
Imports Microsoft.VisualBasic
Imports System.Net.Mail

''' <summary>
''' Windows form for viewing, editing and sharing translation entries. The grid is filled from
''' GlobalTranslationMaps, and a red ForeColor on a cell marks it as edited. The Save button's
''' LightGreen back colour is the form-wide flag for unsaved changes, and CloseButton_Click relies
''' on it. DoneInitializing is set to False around programmatic rebinding so that the grid and
''' combo-box handlers ignore the events those steps raise.
''' </summary>
Public Class RFTranslate
    ''' <summary>
    ''' Guard flag checked by the CellEnter, CellValueChanged and SelectedIndexChanged handlers.
    ''' While it is False, edits are not coloured and changing the language does not rewrite the
    ''' file.
    ''' </summary>
    Private DoneInitializing As Boolean = False
    Private CurrentToolFilterTranslationMaps As New List(Of TranslationMap)

    ''' <summary>
    ''' Rebinds the language list after the dialog closes, because that dialog may add a language.
    ''' DataSource is cleared before it is reassigned so that the combo box rebuilds its items even
    ''' when ListOfLanguages is the same list object.
    ''' </summary>
    Private Sub AddNewButton_Click(sender As System.Object, e As System.EventArgs) Handles AddNewButton.Click
        Dim NewLanguageForm As New RFTranslateNewLanguage
        NewLanguageForm.ShowDialog()

        DoneInitializing = False
        PreferredLanguageComboBox.DataSource = Nothing
        PreferredLanguageComboBox.DataSource = ListOfLanguages
        ' The flag is turned back on before Text is assigned, so the selection handler runs for
        ' the restored language and refills the grid.
        DoneInitializing = True
        PreferredLanguageComboBox.Text = PreferredLanguage

    End Sub

    ''' <summary>
    ''' The CallingForm argument is not used here. DoneInitializing is held False during
    ''' InitializeComponent so that events raised while the designer sets up the controls are
    ''' ignored.
    ''' </summary>
    Sub New(ByVal CallingForm As String)

        ' This call is required by the designer.
        DoneInitializing = False

        InitializeComponent()

        DoneInitializing = True

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub TranslateDataGridView_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TranslateDataGridView.CellEnter
        If DoneInitializing = False Then
            Exit Sub
        End If


        ' When exactly one cell is selected and no whole row is selected, editing starts on entry,
        ' so typing goes straight into the cell.
        If TranslateDataGridView.SelectedRows.Count = 0 And TranslateDataGridView.SelectedCells.Count = 1 Then
            TranslateDataGridView.BeginEdit(True)
        End If

    End Sub

    Private selected As DataGridViewSelectedCellCollection

    Private Sub TranslateDataGridView_CellMouseDown(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.CellMouseDown
        ' Records the selection at mouse down, and again at mouse up, for the multi-cell fill in
        ' CurrentCellDirtyStateChanged. Until the first mouse event the field is Nothing, and the
        ' outer Catch there absorbs the resulting exception.
        selectedSheetcells = TranslateDataGridView.SelectedCells

    End Sub

    Private selectedSheetcells As DataGridViewSelectedCellCollection

    Private Sub TranslateDataGridView_CellMouseUp(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.CellMouseUp
        selectedSheetcells = TranslateDataGridView.SelectedCells
    End Sub

    ''' <summary>
    ''' Marks a changed cell red and lights up the Save and Discard buttons. SaveChangesRoutine
    ''' later finds edited rows only through that red ForeColor.
    ''' </summary>
    Private Sub TranslateDataGridView_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TranslateDataGridView.CellValueChanged
        If DoneInitializing = True Then
            Dim CellBeingEdited As DataGridViewCell = TranslateDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If CellBeingEdited IsNot Nothing Then
                CellBeingEdited.Style.ForeColor = Color.Red
                DiscardChangesButton.BackColor = Color.LightPink
                SaveChangesButton.BackColor = Color.LightGreen
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills every selected cell with the value typed into the current cell. For example, select
    ''' three cells in column 3 and type "x": each of the three that is not ReadOnly receives "x"
    ''' and turns red. This runs only when more than one cell was selected at the last mouse event.
    ''' </summary>
    Private Sub TranslateDataGridView_CurrentCellDirtyStateChanged(sender As System.Object, e As System.EventArgs) Handles TranslateDataGridView.CurrentCellDirtyStateChanged
        Try
            If selectedSheetcells.Count > 1 Then
                Dim SourceGrid As DataGridView = CType(sender, DataGridView)
                Dim dirtyCell As DataGridViewCell = SourceGrid.CurrentCell
                If dirtyCell.RowIndex >= 0 Then
                    Dim myValue As String
                    If SourceGrid.Rows(dirtyCell.RowIndex).Cells(dirtyCell.ColumnIndex).EditedFormattedValue IsNot Nothing And
                        SourceGrid.Rows(dirtyCell.RowIndex).Cells(dirtyCell.ColumnIndex).EditedFormattedValue <> SourceGrid.Rows(dirtyCell.RowIndex).Cells(dirtyCell.ColumnIndex).Value Then
                        myValue = SourceGrid.Rows(dirtyCell.RowIndex).Cells(dirtyCell.ColumnIndex).EditedFormattedValue
                    End If

                    ' myValue is set only when the edited text differs from the stored value, so a
                    ' no-op edit copies nothing.
                    If myValue IsNot Nothing Then
                        For i As Integer = 0 To selectedSheetcells.Count - 1
                            Try
                                If SourceGrid.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).ReadOnly = False Then
                                    SourceGrid.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Value = myValue
                                    SourceGrid.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Style.ForeColor = Color.Red
                                    DiscardChangesButton.BackColor = Color.LightPink
                                    SaveChangesButton.BackColor = Color.LightGreen
                                End If
                            Catch ex As Exception
                                Dim error2 As String = ""
                            End Try
                        Next
                        ' Committing here pushes the current cell's edit into its Value as well,
                        ' so it matches the other filled cells.
                        TranslateDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim error2 As String = ""
        End Try

    End Sub


    Private Sub TranslateDataGridView_DataError(sender As System.Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles TranslateDataGridView.DataError
        ' Suppresses the grid's default exception for data errors, so conversion failures are
        ' ignored rather than thrown.
        e.ThrowException = False
    End Sub


    Private Sub TranslateDataGridView_RowHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TranslateDataGridView.RowHeaderMouseClick
        TranslateDataGridView.EndEdit()
        TranslateDataGridView.Focus()
    End Sub

    ''' <summary>
    ''' Reflection sets the non-public DoubleBuffered property, which reduces flicker while the grid
    ''' is cleared and refilled.
    ''' </summary>
    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
        Dim Type1 As Type = MyDataGridView.GetType()
        Dim propInfo As Reflection.PropertyInfo = Type1.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        propInfo.SetValue(MyDataGridView, True, Nothing)
    End Sub

    ''' <summary>
    ''' FillGridFromMaps calls this before adding rows and the next method afterwards. Turning off
    ''' auto-size stops columns being re-measured on every added row.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()
        TranslateDataGridView.SuspendLayout()
        TranslateDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(TranslateDataGridView)
    End Sub

    Private Sub SetDataGridViewsBackToDynamic()
        TranslateDataGridView.ResumeLayout()
        ' Restoring AllCells sizes the columns once, after all rows are in.
        TranslateDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub RFTranslate_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Environment.UserName.ToLower = "jdoe" Then
            ' Column 2 (Translation) is made editable only for one specific Windows user name. For
            ' everyone else only column 3, the improvement, is normally edited.
            Me.TranslateDataGridView.Columns(2).ReadOnly = False
        End If

        SearchTimer1.Stop()

        ' The silent retrieve, the binding and the grid fill below happen with the guard off.
        ' Binding the combo box therefore neither rewrites the file nor refills the grid a second
        ' time.
        DoneInitializing = False

        RetrieveTranslations(True)

        PreferredLanguageComboBox.DataSource = ListOfLanguages
        PreferredLanguageComboBox.Text = PreferredLanguage
        FillGridFromMaps()

        DoneInitializing = True

        Try
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, , "Language Translation Error")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from GlobalTranslationMaps, which throws away any unsaved cell edits;
    ''' Discard relies on this. A map is shown when its language equals the combo-box text and the
    ''' search text is empty or occurs, ignoring case, in Text, Translation or
    ''' MyTranslationImprovement. For example, "door" matches the Text "Door Tag".
    ''' </summary>
    Private Sub FillGridFromMaps()
        SetDataGridViewstoStaticTemprorarily()
        TranslateDataGridView.Rows.Clear()

        For Each MyTranslationMap As TranslationMap In GlobalTranslationMaps
            If SearchTextBox.Text = "" Or MyTranslationMap.Text.ToLower.Contains(SearchTextBox.Text.ToLower) Or MyTranslationMap.Translation.ToLower.Contains(SearchTextBox.Text.ToLower) Or MyTranslationMap.MyTranslationImprovement.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                If MyTranslationMap.Language = PreferredLanguageComboBox.Text Then
                    ' The column order is Language, Text, Translation, Improvement.
                    ' SaveChangesRoutine reads the cells back by these same indexes.
                    TranslateDataGridView.Rows.Add(MyTranslationMap.Language, MyTranslationMap.Text, MyTranslationMap.Translation, MyTranslationMap.MyTranslationImprovement)
                End If
            End If
        Next
        ' Rows are ordered by the source text column.
        TranslateDataGridView.Sort(TranslateDataGridView.Columns(1), ListSortDirection.Ascending)
        SetDataGridViewsBackToDynamic()
    End Sub

    Private Sub SearchTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles SearchTextBox.TextChanged
        ' Restarting the timer on every keystroke means the grid is refilled only once typing
        ' pauses for the timer's interval.
        SearchTimer1.Stop()
        SearchTimer1.Start()

    End Sub

    Private Sub SearchTimer1_Tick(sender As System.Object, e As System.EventArgs) Handles SearchTimer1.Tick
        ' Stopping first makes each pause trigger a single refill.
        SearchTimer1.Stop()
        FillGridFromMaps()

        SearchTextBox.Focus()
        Try
            ' Puts the caret at the end of the text after the refill takes focus.
            SearchTextBox.Select(SearchTextBox.Text.Length, 0)
        Catch ex As Exception
            Dim error2 As String = ""
        End Try

        If SearchTextBox.Text <> "" Then
            SearchTextBox.BackColor = Color.LightGoldenrodYellow
        Else
            SearchTextBox.BackColor = Nothing
        End If

    End Sub

    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        ' A LightGreen Save button means there are unsaved edits. Yes saves and closes, No closes
        ' without saving, and Cancel leaves the form open.
        If SaveChangesButton.BackColor = Color.LightGreen Then
            Dim Result As DialogResult = MessageBox.Show(TranslateThisText("Do you want to save your changes before exiting?"), TranslateThisText("Save Changes?"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Result = DialogResult.Yes Then
                SaveChangesRoutine()
                Me.Close()
            ElseIf Result = DialogResult.Cancel Then
                'Do nothing
            Else
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub DiscardChangesButton_Click(sender As System.Object, e As System.EventArgs) Handles DiscardChangesButton.Click
        FillGridFromMaps()
        DiscardChangesButton.BackColor = Nothing
        SaveChangesButton.BackColor = Nothing
    End Sub

    Private Sub SaveChangesButton_Click(sender As System.Object, e As System.EventArgs) Handles SaveChangesButton.Click
        SaveChangesRoutine()
        MsgBox(TranslateThisText("Changes have been saved."), , TranslateThisText("Finished Saving"))
    End Sub

    ''' <summary>
    ''' Writes back every row with a red Translation or Improvement cell, then clears the marks and
    ''' both button colours. The file is rewritten only if at least one row was marked.
    ''' </summary>
    Private Sub SaveChangesRoutine()
        Dim isUpdate As Boolean = False
        For Each MyRow As DataGridViewRow In TranslateDataGridView.Rows
            If MyRow.Cells(3).Style.ForeColor = Color.Red Or MyRow.Cells(2).Style.ForeColor = Color.Red Then
                isUpdate = True
                Dim MyTranslationMap As New TranslationMap
                ' EditedFormattedValue is used so that a cell still in edit mode contributes its
                ' pending text.
                MyTranslationMap.Language = MyRow.Cells(0).EditedFormattedValue
                MyTranslationMap.Text = MyRow.Cells(1).EditedFormattedValue
                MyTranslationMap.Translation = MyRow.Cells(2).EditedFormattedValue
                MyTranslationMap.MyTranslationImprovement = MyRow.Cells(3).EditedFormattedValue

                ' Remove with a freshly built map finds an existing entry only through
                ' TranslationMap's equality. Add then appends the new values to the end of the
                ' list.
                GlobalTranslationMaps.Remove(MyTranslationMap)
                GlobalTranslationMaps.Add(MyTranslationMap)

                MyRow.Cells(2).Style.ForeColor = Nothing
                MyRow.Cells(3).Style.ForeColor = Nothing


            End If
        Next
        If isUpdate = True Then
            WriteTextFileFromMaps()
        End If

        DiscardChangesButton.BackColor = Nothing
        SaveChangesButton.BackColor = Nothing
    End Sub

    ''' <summary>
    ''' Runs only after initialization and for a non-empty selection. A different language becomes
    ''' PreferredLanguage and the translations file is rewritten at once; the grid is refilled for
    ''' the selected language in either case.
    ''' </summary>
    Private Sub PreferredLanguageComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PreferredLanguageComboBox.SelectedIndexChanged
        If DoneInitializing = True Then
            If PreferredLanguageComboBox.Text <> "" Then
                If PreferredLanguage <> PreferredLanguageComboBox.Text And PreferredLanguageComboBox.Text <> "" Then
                    PreferredLanguage = PreferredLanguageComboBox.Text
                    WriteTextFileFromMaps()
                End If
                FillGridFromMaps()
            End If
        End If
    End Sub


    Private Sub DownloadTranslationsButton_Click(sender As System.Object, e As System.EventArgs) Handles DownloadTranslationsButton.Click
        RetrieveTranslations(False)

    End Sub

    Private WithEvents MyFileDownload As WebFileDownloader
    Public WithEvents BackgroundWorker As BackgroundWorker

    ''' <summary>
    ''' Downloads the shared file and merges it with the local one. The local file is read first and
    ''' snapshotted, then the downloaded file is read and the snapshot is merged in. The result is
    ''' written back to the local file. If the download fails, only the local file is read. When
    ''' IsSilent is True, the message boxes are skipped.
    ''' </summary>
    Private Sub RetrieveTranslations(ByVal IsSilent As Boolean)
        Dim UsersPersonalFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The list is reset, and the read calls below are relied on to fill it.
        GlobalTranslationMaps = New List(Of TranslationMap)

        Dim toolsdir As String = UsersPersonalFolder & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(toolsdir)
        Dim translationsfile As String = toolsdir & "RFTranslations.txt"
        ' TranslationsFilePath is set here, and UploadFile and ShareMyTranslationsButton_Click
        ' build their paths from it. This method must therefore run before them, which
        ' RFTranslate_Load ensures.
        TranslationsFilePath = translationsfile
        TranslationPathLabel.Text = TranslateThisText("Translations are saved to: ") & TranslationsFilePath

        MyFileDownload = New WebFileDownloader()

        Dim Success As Boolean = False
        Dim TargetDirURL As String = UsersPersonalFolder & "\BradeRia Files\Updates\"
        My.Computer.FileSystem.CreateDirectory(TargetDirURL)
        Dim TargetFileURL As String = TargetDirURL & "RetrievedRFTranslations.txt"

        ' The shared translations' address is [WebTranslationsAddress] in RFSettings.ini, by default the vendor's.
        Dim TranslationsAddress As String = FileRoutines.GetValueFromUpdateIni("WebTranslationsAddress", toolsdir & "RFSettings.ini")
        If TranslationsAddress = "" Then TranslationsAddress = "http://www.tools.example/files/RFTranslations.txt"
        Try
            Success = MyFileDownload.DownloadFile(TranslationsAddress, TargetFileURL)
        Catch ex As Exception
            If IsSilent = False Then
                MsgBox(TranslateThisText("Error loading translations: ") & ex.Message, , TranslateThisText("Unable To Load Translations"))
            End If
        End Try

        ' Success is True only when DownloadFile returned True without throwing.
        If Success Then
            'Read My File
            ReadTranslationMapsFromTextFile(TranslationsFilePath)

            'Save to temporary list
            Dim MySavedTranslationMaps As IList = New List(Of TranslationMap)
            ' Copies the maps read from the local file, because reading the downloaded file next
            ' replaces what this loop sees in GlobalTranslationMaps.
            For Each MyTranslationMap As TranslationMap In GlobalTranslationMaps
                MySavedTranslationMaps.Add(MyTranslationMap)
            Next

            'Save language for comparison
            Dim MyLanguage As String = PreferredLanguage

            'Read New retrieved translation maps
            ReadTranslationMapsFromTextFile(TargetFileURL)
            Dim NewRetrievedLanguageRead As Boolean = False

            'Set language to saved language
            If PreferredLanguage <> MyLanguage Then
                ' Reading the downloaded file may change PreferredLanguage, so the user's language
                ' as it stood before that read is restored.
                PreferredLanguage = MyLanguage
                NewRetrievedLanguageRead = True
            End If

            'Compare translations and copy over my improvements
            For Each MyTranslationMap As TranslationMap In MySavedTranslationMaps
                Dim isNewTranslation As Boolean = False
                Dim isSameTranslation As TranslationMap = Nothing
                ' Lookup uses TranslationMap equality, the same rule Remove relies on in
                ' SaveChangesRoutine.
                Dim IndexInList As Integer = GlobalTranslationMaps.IndexOf(MyTranslationMap)
                If IndexInList >= 0 Then
                    isSameTranslation = GlobalTranslationMaps(IndexInList)
                Else
                    isNewTranslation = True
                End If

                If isNewTranslation Then
                    ' Entries present only locally are kept, so local additions survive a
                    ' download.
                    GlobalTranslationMaps.Add(MyTranslationMap)
                    NewRetrievedLanguageRead = True
                Else

                    If MyTranslationMap.MyTranslationImprovement <> "" Then
                        If Not isSameTranslation Is Nothing Then
                            ' An improvement is copied only when it is non-empty and differs from
                            ' the downloaded translation. For example, a local improvement
                            ' "Puerta" is not copied onto a downloaded entry whose Translation is
                            ' already "Puerta".
                            If MyTranslationMap.MyTranslationImprovement <> isSameTranslation.Translation Then
                                isSameTranslation.MyTranslationImprovement = MyTranslationMap.MyTranslationImprovement
                                NewRetrievedLanguageRead = True
                            End If
                        End If

                    End If
                End If

            Next

            WriteTextFileFromMaps()
            ReadTranslationMapsFromTextFile(TranslationsFilePath) ' lists the kept local languages too

            ' Same rebinding sequence as in AddNewButton_Click: the guard is off while DataSource
            ' changes, and back on before Text is assigned.
            DoneInitializing = False
            PreferredLanguageComboBox.DataSource = Nothing
            PreferredLanguageComboBox.DataSource = ListOfLanguages
            DoneInitializing = True
            PreferredLanguageComboBox.Text = PreferredLanguage

            If IsSilent = False Then
                MsgBox(TranslateThisText("Finished downloading translations."), , TranslateThisText("Download Complete"))
            End If
        Else
            ReadTranslationMapsFromTextFile(TranslationsFilePath)

            If IsSilent = False Then
                MsgBox(TranslateThisText("Unable to download translations."), , TranslateThisText("Download Failed"))
            End If
        End If

    End Sub

    Private Sub ShareMyTranslationsButton_Click(sender As System.Object, e As System.EventArgs) Handles ShareMyTranslationsButton.Click
        ' The remote file name joins the user name, the language and a timestamp. The format
        ' string starts with "_", so an underscore-joined name is followed by a double underscore
        ' before the date. The Boolean result of UploadFile is not checked here.
        UploadFile("TranslationImprovements_" & System.Environment.UserName & "_" & PreferredLanguage & "_" & DateTime.Now.ToString("_MMddyyyy_HHmmss") & ".txtUnicode", TranslationsFilePath)

        Try
            Dim TempFolderString As String = FolderFromFileName(TranslationsFilePath)
            ' Opens Explorer at the file's folder so the user can find the file to attach.
            Shell("C:\WINDOWS\explorer.exe " & Chr(34) & TempFolderString & Chr(34), AppWinStyle.NormalFocus, False)
            ' The mail recipient depends on the Windows domain name. Outside the listed domains, a
            ' message box also repeats the instructions.
            If Environment.UserDomainName.ToUpper.Contains("EXAMPLECORP") Or Environment.UserDomainName.ToUpper = "EXAMPLEGROUP" Then
                System.Diagnostics.Process.Start("mailto:translations@corp.example?subject=Tools for Revit Translation Improvements: " & PreferredLanguage & "&body=Please attach the file: '" & TranslationsFilePath & "' before sending.")
            Else
                System.Diagnostics.Process.Start("mailto:support@tools.example?subject=Example Tools for Revit Translation Improvements: " & PreferredLanguage & "&body=Please attach the file: '" & TranslationsFilePath & "' before sending.")
                MsgBox(TranslateThisText("Please send translation text file: '") & TranslationsFilePath & "' to support@tools.example", , TranslateThisText("Email Translations"))
            End If
        Catch ex As Exception
            ' Explorer and the mail draft share one Try. A failure in either shows this fallback
            ' message.
            MsgBox(TranslateThisText("Unable to start email.  Please send translation text file: '") & TranslationsFilePath & "' to support@tools.example", , TranslateThisText("Email error"))
        End Try

    End Sub

    ''' <summary>
    ''' URL is the remote file name, which is appended to the upload folder address, and Location is
    ''' the local file to send. The settings file is looked up next to TranslationsFilePath. Returns
    ''' True on success and False on any exception, and the client is disposed in either case.
    ''' </summary>
    Public Function UploadFile(ByVal URL As String, ByVal Location As String) As Boolean
        Dim Client As New WebClient

        Try
            Client.Proxy = WebRequest.DefaultWebProxy
            ' The proxy is given the process's default credentials, while the upload login comes
            ' from the settings file.
            Client.Proxy.Credentials = CredentialCache.DefaultCredentials

            ' The upload account is [TranslationsUploadUser] and [TranslationsUploadPassword] in RFSettings.ini.
            Dim SettingsFile As String = FolderFromFileName(TranslationsFilePath) & "RFSettings.ini"
            Client.Credentials = New NetworkCredential(FileRoutines.GetValueFromUpdateIni("TranslationsUploadUser", SettingsFile),
                                                       FileRoutines.GetValueFromUpdateIni("TranslationsUploadPassword", SettingsFile))
            Client.Encoding = Encoding.Unicode

            ' The upload folder's address is [TranslationsUploadAddress] in RFSettings.ini, by default the vendor's.
            Dim UploadAddress As String = FileRoutines.GetValueFromUpdateIni("TranslationsUploadAddress", SettingsFile)
            If UploadAddress = "" Then UploadAddress = "ftp://uploads.example/"
            ' "STOR" is the FTP upload command, so the address is expected to be an FTP folder.
            Client.UploadFile(UploadAddress & URL, "STOR", Location)

            Return True

        Catch ex As Exception

            Return False

        Finally
            Client.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the path up to and including its last backslash. For example, "C:\A\B\file.txt" has
    ''' its last "\" at index 6, so pos becomes 7 and the result is "C:\A\B\". A path with no
    ''' backslash gives pos -1 + 1 = 0 and an empty string.
    ''' </summary>
    Private Function FolderFromFileName(ByVal FileFullPath As String) As String
        Dim pos As Integer
        ' The one-character string is converted to a Char array, so only "\" is searched for.
        pos = FileFullPath.LastIndexOfAny("\")
        pos += 1

        Return FileFullPath.Substring(0, pos)
    End Function
End Class
