Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the project's shared folder (the central model's folder, or the folder stored in the project)
''' in Explorer, as RFAutomation's "Open Project Folder" task does.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class OpenProjectFolder
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim ThisDoc = revit.Application.ActiveUIDocument.Document
        Dim centralFolderPath As String
        Dim GeneralToolSet As New GeneralTools
        centralFolderPath = GeneralToolSet.GetOrSetCentralSharedFilesFolderPath(ThisDoc)
        Shell("C:\WINDOWS\explorer.exe """ & centralFolderPath & """", AppWinStyle.NormalFocus)
        Return Result.Succeeded
    End Function

End Class
