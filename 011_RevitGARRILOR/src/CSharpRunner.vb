' A Revit dialog for choosing C# code from a file or a bundled example, editing it in a rich text
' box, and saving it. From there the user either marks the code ready to run and closes the form,
' or packages the open model and script path as an automation task. HasUnsavedChanges is shared
' state: every edit sets it through TextChanged, and each programmatic load or successful save
' clears it afterwards. DoneInitializing keeps the radio-button handlers idle until a constructor
' has finished.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class CSharpRunner
    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Private MyUIApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document

    ''' <summary>
    ''' Set by any change to the editor text, including text that the loaders append. It must
    ''' therefore be cleared after a load finishes, not before it starts.
    ''' </summary>
    Private HasUnsavedChanges As Boolean = False

    ''' <summary>
    ''' Set to True only in RunCodeButton_Click, just before closing. A form closed by the cancel
    ''' link, by a cancelled save prompt or by the domain check keeps it False.
    ''' </summary>
    Public Property ReadyToRunCode As Boolean = False
    ''' <summary>
    ''' Set only by the UIApplication constructor; the ExternalCommandData constructor leaves it
    ''' False.
    ''' </summary>
    Public Property RunningAutomation As Boolean = False

    ''' <summary>
    ''' Checked by both radio-button handlers, so CheckedChanged events raised while the designer
    ''' sets up controls do nothing.
    ''' </summary>
    Private DoneInitializing As Boolean = False
    Public Sub New(ByVal uiapp As Autodesk.Revit.UI.UIApplication, ByVal messageString As String)
        ' This constructor adds no example entries, so in this mode the examples combo box stays
        ' empty.
        RunningAutomation = True
        MyUIApp = uiapp
        MyUIDoc = MyUIApp.ActiveUIDocument
        MyDoc = MyUIApp.ActiveUIDocument.Document
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If Environment.UserDomainName.ToUpper() <> "TT" Then
            ' When the domain check fails and the message lacks the marker text, the constructor
            ' warns and exits early. DoneInitializing then stays False, so the mode radio buttons
            ' no longer react.
            If Not messageString.Contains("RFProjects") Then
                MsgBox("Unable to initialize form.", vbOKOnly, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        DoneInitializing = True

    End Sub
    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal messageString As String)
        revit = RevitData
        MyUIApp = revit.Application
        MyUIDoc = MyUIApp.ActiveUIDocument
        MyDoc = MyUIApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If Environment.UserDomainName.ToUpper() <> "TT" Then
            ' Same gate as the other constructor; an early exit here also skips filling the
            ' examples list.
            If Not messageString.Contains("RFProjects") Then
                MsgBox("Unable to initialize form.", vbOKOnly, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        ' The blank first entry lets the combo show no selection; LoadSelectedExample treats blank
        ' text as "clear the editor".
        ExamplesComboBox.Items.Add("")
        ' These display texts must match the strings compared in LoadSelectedExample exactly, or
        ' the chosen example loads nothing.
        ExamplesComboBox.Items.Add("Export Revit Info and Element Parameter Value")
        ExamplesComboBox.Items.Add("Delete In-Place Families")
        ExamplesComboBox.Items.Add("Export List of Imported CAD (Not Linked)")
        ExamplesComboBox.Items.Add("Select Elements in View Located Below 1 Foot")
        ExamplesComboBox.Items.Add("Override CAD Layer Styles")
        DoneInitializing = True
    End Sub

    Private Sub SelectCSFileRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SelectCSFileRadioButton.CheckedChanged
        If DoneInitializing Then
            ' The path box, browse button and label are shown only while file mode is checked.
            CSFilePathTextBox.Visible = SelectCSFileRadioButton.Checked
            OpenCSPathButton.Visible = SelectCSFileRadioButton.Checked
            ClassNameLabel.Visible = SelectCSFileRadioButton.Checked

            If SelectCSFileRadioButton.Checked = True Then
                ' Switching back to file mode reloads the file from disk, replacing whatever is in
                ' the editor, and the dirty flag is reset after that reload.
                If CSFilePathTextBox.Text <> "" Then
                    FillTextBoxFromCSFile()
                    HasUnsavedChanges = False
                End If

            End If

        End If

    End Sub

    Private Sub LoadExampleCodeRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LoadExampleCodeRadioButton.CheckedChanged
        If DoneInitializing Then
            ExamplesComboBox.Visible = LoadExampleCodeRadioButton.Checked
            If LoadExampleCodeRadioButton.Checked = True Then
                ' Reloads the current example on re-entry; with nothing chosen, the dropdown opens
                ' instead to prompt a choice.
                If ExamplesComboBox.Text <> "" Then
                    LoadSelectedExample()
                Else
                    ExamplesComboBox.DroppedDown = True
                End If
            End If
        End If
    End Sub

    Private Sub CancelLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CancelLinkLabel.LinkClicked
        Close()
    End Sub

    Private Sub RunCodeButton_Click(sender As Object, e As EventArgs) Handles RunCodeButton.Click
        ' The "File not found: <path>" placeholder that FillTextBoxFromCSFile writes counts as no
        ' code, the same as an empty editor.
        If CodeRichTextBox.Text = "File not found: " + CSFilePathTextBox.Text Or CodeRichTextBox.Text = "" Then
            MsgBox("Please select or write code to run.", vbOKOnly, "No Code Selected")
            Exit Sub
        End If

        If HasUnsavedChanges Then
            ' Yes saves first and then runs, No runs without saving, and Cancel returns to the
            ' form.
            Dim myResponse As DialogResult = MessageBox.Show("This form will close and changes will not be saved to the original file.  Would you like to save your changes to a new/existing file?", "Save Changes to File?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If myResponse = DialogResult.Cancel Then
                Exit Sub
            ElseIf myResponse = DialogResult.Yes Then
                Dim mySaveFileDialog1 As New SaveFileDialog()
                If SelectCSFileRadioButton.Checked Then
                    mySaveFileDialog1.FileName = CSFilePathTextBox.Text
                Else
                    mySaveFileDialog1.FileName = "MyCSFile.cs"
                End If

                mySaveFileDialog1.Filter = "C# Files|*.cs|Text Files|*.txt"
                Dim myFileDialogResult As DialogResult = mySaveFileDialog1.ShowDialog()
                If myFileDialogResult = DialogResult.OK Then
                    Try
                        ' A failed save or a dismissed save dialog returns without setting
                        ' ReadyToRunCode, so the form stays open.
                        SaveAllTextBoxtoCSFile(mySaveFileDialog1.FileName)
                    Catch ex As Exception
                        MsgBox("Cannot Save File: " + mySaveFileDialog1.FileName + vbCrLf + "Error: " + ex.ToString)
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            End If

        End If

        ReadyToRunCode = True
        Close()

    End Sub

    Private Sub SaveAllTextBoxtoCSFile(MyFileName As String)
        ' Lines are joined with newlines, so the editor's trailing newline becomes the file's last one.
        IO.File.WriteAllText(MyFileName, String.Join(Environment.NewLine, CodeRichTextBox.Lines))
    End Sub

    Private Sub OpenCSPathButton_Click(sender As Object, e As EventArgs) Handles OpenCSPathButton.Click
        Dim myOpenFileDialog1 As New OpenFileDialog()
        myOpenFileDialog1.Filter = "C# Files|*.cs|Text Files|*.txt"
        Dim myFileDialogResult As DialogResult = myOpenFileDialog1.ShowDialog()
        If myFileDialogResult = DialogResult.OK Then
            Try
                DoneInitializing = False
                ' Only the radio handlers read DoneInitializing; the new file is then loaded
                ' explicitly on the next line.
                CSFilePathTextBox.Text = myOpenFileDialog1.FileName
                DoneInitializing = True
                FillTextBoxFromCSFile()
                ' Cleared after the load, because appending lines in FillTextBoxFromCSFile fires
                ' TextChanged and sets the flag.
                HasUnsavedChanges = False
            Catch ex As Exception
                MsgBox("Cannot load File: " + myOpenFileDialog1.FileName + vbCrLf + "Error: " + ex.ToString)
            End Try
        End If

    End Sub

    Private Sub FillTextBoxFromCSFile()

        ' A blank path leaves the editor untouched, while any other path clears it first.
        If CSFilePathTextBox.Text <> "" Then
            CodeRichTextBox.Clear()
            If IO.File.Exists(CSFilePathTextBox.Text) Then
                Dim MyFileText() As String = IO.File.ReadAllLines(CSFilePathTextBox.Text)
                ' Iterate through the array and append each line to the RichTextBox  
                For Each line As String In MyFileText
                    ' Each line is re-terminated, so a three-line file produces three line breaks,
                    ' including one after the last line.
                    CodeRichTextBox.AppendText(line & Environment.NewLine)
                Next

            Else
                ' Writes the placeholder message that the run and save buttons later recognise and
                ' reject.
                CodeRichTextBox.AppendText("File not found: " + CSFilePathTextBox.Text)
            End If

        End If
    End Sub

    Private Sub ExamplesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ExamplesComboBox.SelectedIndexChanged
        LoadSelectedExample()
    End Sub

    Private Sub LoadSelectedExample()
        ' The editor is cleared even when the combo text is blank, so choosing the empty first
        ' entry empties the editor.
        CodeRichTextBox.Clear()
        Dim MyExampleCode As String
        If ExamplesComboBox.Text <> "" Then
            If ExamplesComboBox.Text = "Export Revit Info and Element Parameter Value" Then
                MyExampleCode = My.Resources.Export_Revit_Info_and_Element_Parameter_Value
            ElseIf ExamplesComboBox.Text = "Delete In-Place Families" Then
                MyExampleCode = My.Resources.Delete_In_Place_Families
            ElseIf ExamplesComboBox.Text = "Export List of Imported CAD (Not Linked)" Then
                MyExampleCode = My.Resources.Export_List_of_Imported_CAD_Not_Linked
            ElseIf ExamplesComboBox.Text = "Select Elements in View Located Below 1 Foot" Then
                MyExampleCode = My.Resources.Select_Elements_in_View_Located_Below_1_Foot
            ElseIf ExamplesComboBox.Text = "Override CAD Layer Styles" Then
                MyExampleCode = My.Resources.OverrideCADLayerStyles
            End If

            ' Splits on both CR and LF with empty entries removed, so a CRLF pair yields a single
            ' break. Blank lines in an example are dropped: "a\r\n\r\nb" becomes the two lines "a"
            ' and "b".
            Dim MyExampleCodeLines() As String = MyExampleCode.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            For Each myLine As String In MyExampleCodeLines
                CodeRichTextBox.AppendText(myLine & Environment.NewLine)
            Next
        End If

        ' Reset after appending, since each AppendText above raised TextChanged.
        HasUnsavedChanges = False
    End Sub

    Private Sub CodeRichTextBox_TextChanged(sender As Object, e As EventArgs) Handles CodeRichTextBox.TextChanged
        HasUnsavedChanges = True
    End Sub

    Private Sub SaveAsButton_Click(sender As Object, e As EventArgs) Handles SaveAsButton.Click
        ' Uses the same emptiness and placeholder test as RunCodeButton_Click.
        If CodeRichTextBox.Text = "File not found: " + CSFilePathTextBox.Text Or CodeRichTextBox.Text = "" Then
            MsgBox("Please select or write code to save.", vbOKOnly, "No Code to Save")
            Exit Sub
        End If

        Dim mySaveFileDialog1 As New SaveFileDialog()
        ' In file mode the dialog starts at the current path, so saving over the opened file is
        ' the default. Otherwise the suggested name is MyCSFile.cs.
        If SelectCSFileRadioButton.Checked Then
            mySaveFileDialog1.FileName = CSFilePathTextBox.Text
        Else
            mySaveFileDialog1.FileName = "MyCSFile.cs"
        End If

        mySaveFileDialog1.Filter = "C# Files|*.cs|Text Files|*.txt"
        Dim myFileDialogResult As DialogResult = mySaveFileDialog1.ShowDialog()
        If myFileDialogResult = DialogResult.OK Then
            Try
                SaveAllTextBoxtoCSFile(mySaveFileDialog1.FileName)
                ' Only a completed write clears the dirty flag; on failure it stays set, so Run
                ' will still prompt.
                HasUnsavedChanges = False
            Catch ex As Exception
                MsgBox("Cannot Save File: " + mySaveFileDialog1.FileName + vbCrLf + "Error: " + ex.ToString)
            End Try
        Else

        End If
    End Sub

    Private Sub AutomateThisLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AutomateThisLinkLabel.LinkClicked
        ' Automation needs an existing file on disk, so example or typed code is rejected in the
        ' three checks below.
        If SelectCSFileRadioButton.Checked = False Then
            MsgBox("Please select a .cs file in order to automate this task.", vbOKOnly, "Need to Select a File")
            Exit Sub
        End If

        If CSFilePathTextBox.Text = "" Then
            MsgBox("Please select a .cs file in order to automate this task.", vbOKOnly, "Need to Select a File")
            Exit Sub
        End If

        If IO.File.Exists(CSFilePathTextBox.Text) = False Then
            MsgBox("Please select a valid .cs file in order to automate this task.", vbOKOnly, "File Does Not Exist")
            Exit Sub
        End If

        Dim myRvtApp As Autodesk.Revit.ApplicationServices.Application = MyUIApp.Application

        Try
            Dim myCSPath As String
            Dim myCentralModelPath As Autodesk.Revit.DB.ModelPath = Nothing
            Dim myCloudModelPath As Autodesk.Revit.DB.ModelPath = Nothing

            ' Both central and cloud paths are looked up only for workshared documents; otherwise
            ' both remain Nothing.
            If MyDoc.IsWorkshared = True Then
                myCentralModelPath = MyDoc.GetWorksharingCentralModelPath()
                If MyDoc.IsModelInCloud = True Then
                    myCloudModelPath = MyDoc.GetCloudModelPath()
                End If
            End If
            Dim myProjectGUID As String = ""
            Dim myModelGUID As String = ""
            Dim myRegion As String = ""
            Dim myUsername As String = MyUIApp.Application.LoginUserId.ToString
            Dim myCollabCacheFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            ' Gives LocalAppData\Autodesk\Revit\Autodesk Revit <version>\CollaborationCache\<login
            ' user id>\, with a trailing separator so the GUID folder can be appended.
            myCollabCacheFolder = myCollabCacheFolder + "\Autodesk\Revit\Autodesk Revit " + MyUIApp.Application.VersionNumber + "\CollaborationCache\" + myUsername + "\"
            Dim IsModelCloud As Boolean = False
            If Not myCentralModelPath Is Nothing Then
                ' A server-path central model takes its project GUID, model GUID and region from
                ' the model path, and myCSPath becomes <cache>\<projectGUID>\<modelGUID>.rvt.
                ' Non-server central models and non-workshared documents use PathName, and the
                ' GUIDs and region stay blank.
                If myCentralModelPath.ServerPath = True Then
                    'Model is Cloud Model or RSN File
                    IsModelCloud = True
                    myProjectGUID = myCentralModelPath.GetProjectGUID.ToString
                    myModelGUID = myCentralModelPath.GetModelGUID.ToString
                    myRegion = myCentralModelPath.Region
                    myCSPath = myCollabCacheFolder + myProjectGUID + "\" + myModelGUID + ".rvt"
                Else
                    myCSPath = MyDoc.PathName
                End If
            Else
                myCSPath = MyDoc.PathName
            End If
            Dim MyRevitPath As String = Nothing
            If MyDoc.IsWorkshared Then
                If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
                    MyRevitPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
                End If
            End If
            ' In VB, comparing a string to Nothing is also True for "". An empty user-visible path
            ' therefore falls back to PathName as well.
            If MyRevitPath = Nothing Then
                MyRevitPath = MyDoc.PathName
            End If
            Dim MyRevitFileName As String = ""
            ' A document never saved has an empty PathName, so the file name stays "" and the
            ' record begins with an empty field.
            If MyRevitPath <> Nothing Then
                MyRevitFileName = System.IO.Path.GetFileName(MyRevitPath)
            End If

            'Revit Automation will be in the Documents Folder\BradeRia Files\RFAutomation
            Dim MyDocFolder As String = Nothing
            Dim MyPersonalDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            MyDocFolder = MyPersonalDocFolder + "\BradeRia Files\"
            ' Directory creation succeeds when the folder already exists, so repeated runs do not
            ' fail here.
            My.Computer.FileSystem.CreateDirectory(MyDocFolder)
            MyDocFolder = MyPersonalDocFolder + "\BradeRia Files\" + "RFAutomation\"
            System.IO.Directory.CreateDirectory(MyDocFolder)
            Dim myDateTime As String = DateTime.Now.ToString
            Dim myWindowsUserName As String = Environment.UserName
            Dim myRevitVersion As String = myRvtApp.VersionNumber
            Dim myRevitBuild As String = myRvtApp.VersionBuild
            Dim myComputerName As String = Environment.MachineName
            Dim MyRevitUserName As String = myRvtApp.Username
            Dim myNotes As String = "Run C# Code"
            Dim myTaskDesc As String = ""
            Dim myQueueNotes As String = ""
            Dim myScriptPath As String = CSFilePathTextBox.Text
            ' Run count, unload flag and notify flag are stored as text because they are
            ' concatenated straight into the record.
            Dim nRunCount As String = "0"


            Dim UnloadAfterTask As String = "0"
            Dim myNotify As String = "1"
            ' Builds one tab-separated record of fourteen fields: file name, path, version, both
            ' GUIDs, notes, description, queue notes, script path, Windows user, run count,
            ' region, unload flag and notify flag. Two trailing tabs then add two empty fields.
            ' For a local file C:\A\B.rvt it starts
            ' "B.rvt<TAB>C:\A\B.rvt<TAB><version><TAB><TAB><TAB>Run C# Code".
            Dim myExportedLineContent As String = MyRevitFileName + vbTab + MyRevitPath + vbTab + myRevitVersion + vbTab + myProjectGUID +
                                                  vbTab + myModelGUID + vbTab + myNotes + vbTab + myTaskDesc + vbTab + myQueueNotes +
                                                  vbTab + myScriptPath + vbTab + myWindowsUserName + vbTab + nRunCount + vbTab + myRegion +
                                                  vbTab + UnloadAfterTask + vbTab + myNotify + vbTab + vbTab

            Dim myAutomationTaskTemplate As New RFAutomationTaskTemplate(myExportedLineContent)
            ' Shown modally, so the automator is copied and opened only after this dialog closes.
            myAutomationTaskTemplate.ShowDialog()

            'Copy and Open RFAutomator
            FileRoutines.CopyAndOpenRFAutomator()

        Catch ex As Exception
            ' Any exception from path lookup, folder creation, the dialog or the copy step ends up
            ' here, and only its message is shown.
            MsgBox("Failed to export automation task with error: " & vbCrLf & ex.Message)
        End Try

    End Sub

End Class
