' The constructor picks up the Revit application and active document from the command data and
' checks the user's domain before doing anything else. It then works out which templates file to
' use from RFSettings.ini in the user's Documents folder, and saves that choice back to the INI.
' Next it writes the embedded default templates to that path if no file is there yet. Finally it
' lists the current and previous paths in CurrentTemplateFileBox and sets DoneInitializing.
#Region "'Imports'"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.DB.Architecture
Imports System.ComponentModel
#End Region

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

#Region "'Class-level Declarations'"
    Friend ListOfPresetNames As New List(Of String)
    Friend AllTagCreationProperties As New List(Of TagCreationProperty)
    Dim ListOfPurgedElements As New List(Of Element)
    Dim HasCancelled As Boolean = False
    ''' <summary>
    ''' Set to True only as the constructor's last step, so it stays False if the domain check exits
    ''' early.
    ''' </summary>
    Dim DoneInitializing As Boolean = False


#End Region

#Region "'Constructors and Destructors'"
    Public Sub New(ByVal RevitData As ExternalCommandData, ByVal messageString As String)
        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        InitializeComponent()

        ' Passes when the uppercased domain contains the first listed name or equals "CORP";
        ' otherwise messageString must contain "RFProjects". For example, domain "HOME" with an
        ' empty message shows the box and exits, leaving no templates path and DoneInitializing
        ' False.
        If Not Environment.UserDomainName.ToUpper.Contains("GARNETRA") And Environment.UserDomainName.ToUpper <> "CORP" Then
            If Not messageString.Contains("RFProjects") Then
                MsgBox("Unable to initialize form.", MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        BradeRiaFilesPath = MyDocsPath + "\BradeRia Files\"
        ' CreateDirectory does nothing when the folder already exists, so this is harmless on
        ' every run.
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
        Dim settingsfile As String = BradeRiaFilesPath + "RFSettings.ini"
        ' Holds the user profile root, not Documents; it is swapped to and from the %UserProfile%
        ' token so the stored path works on any PC.
        Dim CurrentMyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        If File.Exists(settingsfile) Then
            MyTemplatesFilePath = FileRoutines.ReadValueFromIni("ElementTaggerTemplatePath", settingsfile)
            If MyTemplatesFilePath.StartsWith("%UserProfile%") Then MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", CurrentMyDocsPath)
            ' A stored path on the legacy share is replaced by the current network templates file.
            If MyTemplatesFilePath.ToLower.Contains("\\legacydata.example") Then
                MyTemplatesFilePath = "\\files.example\Unit\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\ElementTaggerTemplates - GARNETRA.txt"
            End If
            ' An empty stored value is resolved the same way as the no-INI branch below and then
            ' saved, so later runs read it directly.
            If MyTemplatesFilePath = "" Then
                MyTemplatesFilePath = BradeRiaFilesPath + "ElementTaggerTemplates.txt"
                If Environment.UserDomainName.ToUpper = "CORP" Then
                    Dim mytts As New GeneralTools
                    ' Only this operating unit gets the shared network file, and it falls back to
                    ' the local copy when that file cannot be reached.
                    If mytts.GetOperatingUnit = "CORPUNIT" Then
                        MyTemplatesFilePath = "\\files.example\Unit\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\ElementTaggerTemplates - GARNETRA.txt"
                        If Not File.Exists(MyTemplatesFilePath) Then MyTemplatesFilePath = BradeRiaFilesPath + "ElementTaggerTemplates.txt"
                    End If
                End If

                Dim FilePathForVariable As String = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(CurrentMyDocsPath) Then FilePathForVariable = MyTemplatesFilePath.Replace(CurrentMyDocsPath, "%UserProfile%") 'Make sure we don't save a file path unique to the current PC
                FileRoutines.WriteorCreateValueAndIni(settingsfile, "ElementTaggerTemplatePath", FilePathForVariable)
            End If
        Else
            ' No INI exists yet, so the default path is chosen and the INI is created.
            MyTemplatesFilePath = BradeRiaFilesPath + "ElementTaggerTemplates.txt"
            If Environment.UserDomainName.ToUpper = "CORP" Then
                Dim mytts As New GeneralTools
                If mytts.GetOperatingUnit = "CORPUNIT" Then
                    MyTemplatesFilePath = "\\files.example\Unit\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\ElementTaggerTemplates - GARNETRA.txt"
                    If Not File.Exists(MyTemplatesFilePath) Then MyTemplatesFilePath = BradeRiaFilesPath + "ElementTaggerTemplates.txt"
                End If
                If Not File.Exists(MyTemplatesFilePath) Then MyTemplatesFilePath = BradeRiaFilesPath + "ElementTaggerTemplates.txt"
            End If
            Dim FilePathForVariable As String = MyTemplatesFilePath
            If MyTemplatesFilePath.StartsWith(CurrentMyDocsPath) Then FilePathForVariable = MyTemplatesFilePath.Replace(CurrentMyDocsPath, "%UserProfile%") 'Make sure we don't save a file path unique to the current PC
            FileRoutines.WriteorCreateValueAndIni(settingsfile, "ElementTaggerTemplatePath", FilePathForVariable)
        End If
        ' Whatever path was resolved is seeded from the embedded resource when missing; a failure
        ' only shows a message, so the form still opens with that path listed.
        If Not File.Exists(MyTemplatesFilePath) Then
            Try
                My.Computer.FileSystem.CreateDirectory(FolderFromFileName(MyTemplatesFilePath)) 'Just in case this directory is not available
                File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ElementTaggerTemplates)
            Catch ex As Exception
                MsgBox("Unable to find or create templates file: " + MyTemplatesFilePath, MsgBoxStyle.OkOnly, "Missing File")
            End Try
        End If
        Dim PreviousTemplateFilepath As String = FileRoutines.ReadValueFromIni("ElementTaggerTemplatePreviousPath", settingsfile)
        ' The previous path is expanded the same way; an empty value adds no second entry.
        If PreviousTemplateFilepath.StartsWith("%UserProfile%") Then PreviousTemplateFilepath = PreviousTemplateFilepath.Replace("%UserProfile%", CurrentMyDocsPath)

        CurrentTemplateFileBox.Items.Clear()
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        If Not PreviousTemplateFilepath = "" Then CurrentTemplateFileBox.Items.Add(PreviousTemplateFilepath)
        ' Setting Text selects the current path, which is always the first item.
        CurrentTemplateFileBox.Text = MyTemplatesFilePath

        DoneInitializing = True
    End Sub
#End Region

End Class
