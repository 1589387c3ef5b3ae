Imports Autodesk.Revit.DB

''' <summary>
''' The RVT/NWC export dialog (RVT/NWC Export, and RF Automation's export task, which sets the controls and
''' calls RunExportTask). Each model chosen (the current one, checked links) is opened again from its file,
''' detached, so the open model is not changed: its RVT is saved to the chosen folder (without CAD when
''' asked) and its NWC is exported there (the whole model or each chosen 3D view).
''' </summary>
Public Class ExportForm
    ''' <summary>
    ''' MyApp is kept so RunExportTask can open each model again from its file. MyDoc is the open
    ''' model, read for its link types, its 3D views and its own path.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyDoc As Document

    ''' <summary>
    ''' Passes to the UIApplication constructor, so both ways of creating the dialog fill the lists
    ''' the same way.
    ''' </summary>
    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal messageString As String)
        Me.New(RevitData.Application, messageString)
    End Sub

    Public Sub New(ByVal uiapp As Autodesk.Revit.UI.UIApplication, ByVal messageString As String)
        InitializeComponent()
        MyApp = uiapp
        MyDoc = uiapp.ActiveUIDocument.Document
        ' The list holds link names only. RunExportTask matches the checked names back to
        ' RevitLinkType elements by Name, so if two link types share a checked name, both are
        ' exported.
        For Each LinkType As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(RevitLinkType))
            LinksCheckedListBox.Items.Add(LinkType.Name)
        Next
        ' View templates are left out. The names are later matched as text against the 3D views of
        ' each reopened model, so a checked name exports only where that model has a view with
        ' that name.
        For Each View3D As View3D In New FilteredElementCollector(MyDoc).OfClass(GetType(View3D))
            If Not View3D.IsTemplate Then ViewNamesCheckedListBox.Items.Add(View3D.Name)
        Next
        ' An unsaved model has PathName "", so no folder is offered and the user must browse or
        ' type one.
        If MyDoc.PathName <> "" Then SaveLocationComboBox.Items.Add(IO.Path.GetDirectoryName(MyDoc.PathName))
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        ' The browser starts at whatever folder text is current, so an empty box gives no starting
        ' folder.
        Dim FolderDialog As New FolderBrowserDialog With {.SelectedPath = SaveLocationComboBox.Text}
        If FolderDialog.ShowDialog() = DialogResult.OK Then SaveLocationComboBox.Text = FolderDialog.SelectedPath
    End Sub

    ''' <summary>
    ''' The dialog closes only on success. On failure it stays open with its settings, so the user
    ''' can change them and run again.
    ''' </summary>
    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        Dim ExportError As String = RunExportTask()
        If ExportError <> "" Then
            MsgBox(ExportError, , "Export Failed")
        Else
            MsgBox("Export finished: " & SaveLocationComboBox.Text, , "Export Complete")
            Close()
        End If
    End Sub

    ''' <summary>Exports what the controls say; gives back "" or the error.</summary>
    Public Function RunExportTask() As String
        ' Each setting becomes the text "1" or "0", or plain text, so the export can also be
        ' driven without this dialog.
        Dim Options As New RVTNWCExportOptions With {
            .ExportCurrentModel = If(CurrentModelCheckBox.Checked, "1", "0"),
            .ListOfLinksToExport = String.Join(",", LinksCheckedListBox.CheckedItems.Cast(Of String)()),
            .RVTDetached = If(ExportRVTCheckBox.Checked, "1", "0"),
            .RemoveAllCAD = If(RemoveCADLinksCheckBox.Checked, "1", "0"),
            .PutLinksInSubfolder = If(CreateLinksSubfolderCheckBox.Checked, "1", "0"),
            .SubfolderName = LinkSubfolderTextBox.Text,
            .NWCExport = If(ExportNWCCheckBox.Checked, "1", "0"),
            .SharedCoordinates = If(RadioButtonSharedCoordinates.Checked, "1", "0"),
            .WholeProject = If(WholeProjectRadioButton.Checked, "1", "0"),
            .DivideIntoLevels = If(AutoSplitLevelsCheckBox.Checked, "1", "0"),
            .SelectedViewNames = String.Join(",", ViewNamesCheckedListBox.CheckedItems.Cast(Of String)()),
            .NWCConvertLinkedRevitFiles = If(IncludeNWCLinksCheckBox.Checked, "1", "0"),
            .SaveLocation = SaveLocationComboBox.Text}
        ' Checked before any model is opened, so a missing folder fails at once.
        If Options.SaveLocation = "" Then Return "Please choose a folder to save to."

        ' The files to export: the current model's, then each checked link's.
        Dim ModelPaths As New List(Of String)
        ' The current model is added first, so index 0 is the current model whenever it is
        ' exported. The subfolder test below depends on this.
        If Options.ExportCurrentModel = "1" Then ModelPaths.Add(MyDoc.PathName)
        For Each LinkType As RevitLinkType In New FilteredElementCollector(MyDoc).OfClass(GetType(RevitLinkType))
            If LinksCheckedListBox.CheckedItems.Contains(LinkType.Name) Then
                ' The link's absolute path is turned into a normal file path, and that file is
                ' what gets reopened.
                ModelPaths.Add(ModelPathUtils.ConvertModelPathToUserVisiblePath(LinkType.GetExternalFileReference().GetAbsolutePath()))
            End If
        Next

        ' An exception from any model ends the whole run and returns its message. Files already
        ' written for earlier models stay.
        Try
            For i As Integer = 0 To ModelPaths.Count - 1
                Dim Folder As String = Options.SaveLocation
                ' Example: with the current model checked, two links and subfolder "Links", i=0
                ' goes to SaveLocation and i=1 and i=2 go to SaveLocation\Links. With the current
                ' model unchecked, every entry is a link and goes to the subfolder.
                If (i > 0 Or Options.ExportCurrentModel = "0") And Options.PutLinksInSubfolder = "1" Then Folder = IO.Path.Combine(Folder, Options.SubfolderName)
                ' Creates any missing parent folders and does nothing if the folder already
                ' exists.
                IO.Directory.CreateDirectory(Folder)
                ' The model is reopened detached with its worksets kept, so the session's open
                ' model is not the one being changed.
                Dim OpenOptions As New OpenOptions With {.DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets}
                Dim ExportDoc As Document = MyApp.Application.OpenDocumentFile(ModelPathUtils.ConvertUserVisiblePathToModelPath(ModelPaths(i)), OpenOptions)
                Dim ModelName As String = IO.Path.GetFileNameWithoutExtension(ModelPaths(i))
                Try
                    ' The NWC is exported before the RVT is saved, so CAD removal below never
                    ' reaches the NWC output.
                    If Options.NWCExport = "1" Then
                        Dim NWCOptions As New NavisworksExportOptions With {
                            .Coordinates = If(Options.SharedCoordinates = "1", NavisworksCoordinates.Shared, NavisworksCoordinates.Internal),
                            .DivideFileIntoLevels = Options.DivideIntoLevels = "1",
                            .ExportLinks = Options.NWCConvertLinkedRevitFiles = "1"}
                        If Options.WholeProject = "1" Then
                            NWCOptions.ExportScope = NavisworksExportScope.Model
                            ExportDoc.Export(Folder, ModelName & ".nwc", NWCOptions)
                        Else
                            NWCOptions.ExportScope = NavisworksExportScope.View
                            ' Each 3D view whose name is checked gives its own file, named "Model
                            ' - View.nwc".
                            For Each View3D As View3D In New FilteredElementCollector(ExportDoc).OfClass(GetType(View3D))
                                If ViewNamesCheckedListBox.CheckedItems.Contains(View3D.Name) Then
                                    NWCOptions.ViewId = View3D.Id
                                    ExportDoc.Export(Folder, ModelName & " - " & View3D.Name & ".nwc", NWCOptions)
                                End If
                            Next
                        End If
                    End If
                    If Options.RVTDetached = "1" Then
                        If Options.RemoveAllCAD = "1" Then
                            Using RemoveCAD As New Transaction(ExportDoc, "Remove CAD")
                                RemoveCAD.Start()
                                ' Imported and linked CAD instances are found as ImportInstance.
                                ' Delete is skipped when there are none.
                                Dim CADIds As ICollection(Of ElementId) = New FilteredElementCollector(ExportDoc).OfClass(GetType(ImportInstance)).ToElementIds()
                                If CADIds.Count > 0 Then ExportDoc.Delete(CADIds)
                                RemoveCAD.Commit()
                            End Using
                        End If
                        ' SaveAs replaces any existing file with the same name in the folder.
                        ExportDoc.SaveAs(IO.Path.Combine(Folder, ModelName & ".rvt"), New SaveAsOptions With {.OverwriteExistingFile = True})
                    End If
                Finally
                    ' The copy is closed without saving on every path, including after an error,
                    ' so reopened models never stay open. The exception then reaches the outer
                    ' Catch.
                    ExportDoc.Close(False)
                End Try
            Next
        Catch ex As Exception
            Return ex.Message
        End Try
        ' "" means success to ExportButton_Click and to any other caller.
        Return ""
    End Function
End Class
