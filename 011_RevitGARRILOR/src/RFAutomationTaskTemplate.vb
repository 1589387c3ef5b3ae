Imports System.IO
Imports System.Text

Public Class RFAutomationTaskTemplate

    Dim ReceivedTaskPresetString As String
    Dim MyDocsPath As String
    Dim BradeRiaFilesPath As String
    Dim RFAutomationPresetsPath As String

    Public Sub New(ByVal messageString As String)

        InitializeComponent()
        ReceivedTaskPresetString = messageString

        'Add directories if needed and assign local variables.
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        BradeRiaFilesPath = MyDocsPath & "\BradeRia Files\"
        ' CreateDirectory does not fail when the folder already exists, so this runs safely on
        ' every open.
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath & "RFAutomation\")
        RFAutomationPresetsPath = BradeRiaFilesPath & "RFAutomation\" & "RFAutomationPresets.txt"

        FileLabel.Text = RFAutomationPresetsPath

    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click

        'Save the ReceivedTaskPresetString to file

        Dim PresetNameString As String

        PresetNameString = Me.TemplateNameTextBox.Text

        If PresetNameString = "" Then
            MsgBox("Please enter a Preset name.", , "Preset Name Missing")
            Exit Sub
        End If

        Dim ReadArray As Array
        Dim TaskStringList As New List(Of String)

        If File.Exists(RFAutomationPresetsPath) Then

            'Read this preset text file preset items into my array

            ReadArray = File.ReadAllLines(RFAutomationPresetsPath)

            'Add read file lines to TaskStringList
            TaskStringList.AddRange(ReadArray)

            'Clear ReadArray
            Array.Clear(ReadArray, 0, ReadArray.Length)

            'See if newly added item would replace an existing preset.  If so confirm from user, if no then abort save.

            Dim i As Integer
            Dim PresetNameMatchPlace As Integer = -1
            Dim WriteArray As IEnumerable(Of String)

            For i = 0 To TaskStringList.Count - 1
                'First extract first portion of task string (portion before first tab)
                Dim ThisTaskStringArray As String() = TaskStringList(i).Split(vbTab)

                ' Only the text before the first tab is compared, so a preset is identified by its
                ' name alone and its stored task string plays no part in the match.
                If ThisTaskStringArray(0) = PresetNameString Then
                    'Names match, see if user wants to overwite it.
                    Dim UserAnswer As DialogResult = MessageBox.Show("The Preset Name already exists.  Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If UserAnswer = DialogResult.No Then
                        MsgBox("Save has been cancelled.  Specify a Preset name and save again.", , "Save Cancelled.")
                        'User did not want to overwrite.  Abort save.
                        Exit Sub
                    Else
                        'User wants to overwrite.  Save this task to preset name.
                        PresetNameMatchPlace = i
                        ' Stopping here means only the first line with this name is replaced if
                        ' the file already holds duplicates.
                        Exit For
                    End If
                End If
            Next

            ' Still -1 means no line had this name, so the preset goes at the end. For example,
            ' name "Nightly" and task "X" give the line "Nightly" & vbTab & "X".
            If PresetNameMatchPlace = -1 Then
                'Add as a new preset.
                TaskStringList.Insert(TaskStringList.Count, PresetNameString & vbTab & ReceivedTaskPresetString)
            Else
                'Replace existing preset at the match place with new info
                TaskStringList(PresetNameMatchPlace) = PresetNameString & vbTab & ReceivedTaskPresetString
            End If

            'Encode/write out array of file line items to text file
            ReadArray = TaskStringList.ToArray
            WriteArray = TryCast(ReadArray, IEnumerable(Of String))
            ' The whole file is rewritten from the list, so every preset read in above must still
            ' be in TaskStringList.
            File.WriteAllLines(RFAutomationPresetsPath, WriteArray, Encoding.Unicode)

        Else
            'Create a new presets text file and add this item.
            TaskStringList.Add(PresetNameString & vbTab & ReceivedTaskPresetString)
            ReadArray = TaskStringList.ToArray
            Dim WriteArray As IEnumerable(Of String) = TryCast(ReadArray, IEnumerable(Of String))
            File.WriteAllLines(RFAutomationPresetsPath, WriteArray, Encoding.Unicode)
        End If

        ' This is reached only after one of the two writes above has finished.
        MsgBox("Saved Preset to " & RFAutomationPresetsPath)

        Me.Close()

    End Sub

    Private Sub CancelLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CancelLinkLabel.LinkClicked

        Me.Close()

    End Sub

    Private Sub AddTaskNowLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AddTaskNowLinkLabel.LinkClicked

        'Add the task to a new Task List created from next Revit startup.

        'Get filename and locations of task settings text file
        Dim TaskFilePath As String = BradeRiaFilesPath & "RFAutomation\" & "RFAutomationTaskList.txt"

        Dim ReadArray As Array

        'Create empty List for task item line strings
        Dim TaskStringList As New List(Of String)

        'Determine whether task list text file already exists or needs to be created.
        If File.Exists(TaskFilePath) Then

            'Read this task list text file items into my array

            ReadArray = File.ReadAllLines(TaskFilePath)

            'Add read file lines to TaskStringList
            TaskStringList.AddRange(ReadArray)

            'Clear ReadArray
            Array.Clear(ReadArray, 0, ReadArray.Length)

            'See if newly added item is already in task list

            Dim i As Integer
            Dim AlreadyExists As Boolean = False

            For i = 0 To TaskStringList.Count - 1
                ' The startup list holds bare task strings without a preset name, so the whole
                ' line must equal the received string to count as a duplicate.
                If TaskStringList(i) = Me.ReceivedTaskPresetString Then
                    MsgBox("This task is already included in the next Revit startup task list.", , "Task Already Exists")
                    AlreadyExists = True
                    Exit For
                End If
            Next

            ' Appending keeps every existing line untouched. The Unicode encoding must match the
            ' one used when the file was first written, so the file stays in one encoding.
            If AlreadyExists = False Then
                'Add to end of existing file as a new line
                File.AppendAllText(TaskFilePath, Me.ReceivedTaskPresetString & vbCrLf, Encoding.Unicode)
            End If

        Else
            'Create a new task list text file and add this item.
            TaskStringList.Add(Me.ReceivedTaskPresetString)
            ReadArray = TaskStringList.ToArray
            Dim WriteArray As IEnumerable(Of String) = TryCast(ReadArray, IEnumerable(Of String))
            File.WriteAllLines(TaskFilePath, WriteArray, Encoding.Unicode)
        End If

        ' This opens the list with the program associated with .txt files, even when the task was
        ' already present.
        System.Diagnostics.Process.Start(TaskFilePath)

    End Sub
End Class
