' Opens the external file that matches the one selected element, using the program associated with
' that file. Execute requires exactly one selection, then scans every external file reference of
' the document. It converts each absolute path to a user-visible path and takes the first path
' that contains the selected element's category name. If a path is found and the file exists on
' disk, it is started through the shell; otherwise the user gets a message and nothing is opened.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Events
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class OpenSelectedLink
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        Dim selectedElement As Autodesk.Revit.DB.Element
        Dim selectedElementIDs As ICollection(Of ElementId) = uidoc.Selection.GetElementIds
        Dim selectedElements As ElementSet = New ElementSet
        Dim linkedAutoCADLayerPath As String

        '## Put selected element(s) into an elementSet
        For Each selectedElementID As ElementId In selectedElementIDs
            selectedElements.Insert(doc.GetElement(selectedElementID))
        Next

        ' Exactly one selected element is accepted; empty and multiple selections only show a
        ' message.
        If selectedElements.IsEmpty Then
            MsgBox("Select a linked AutoCAD element first to open it for editing in AutoCAD.", , "Open CAD Link")
        ElseIf selectedElements.Size > 1 Then
            MsgBox("More than one element selected.  Please select only one element.", , "Open Link")
        Else
            For Each selectedElement In selectedElements

                ' References are searched in the order returned, and the first matching path wins.
                Dim refs As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(doc)
                For Each id As ElementId In refs
                    Dim elem As Element = doc.GetElement(id)

                    ' Get the information regarding the referenced file.
                    Dim extFileRef As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(doc, id)
                    Dim path_type As ExternalFileReferenceType = extFileRef.ExternalFileReferenceType
                    Dim model_path As ModelPath = extFileRef.GetAbsolutePath()

                    Dim full_file_path As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(model_path)
                    ' InStr gives the 1-based position of the category name in the path, and any
                    ' non-zero position counts as a match. For example, name "Site.dwg" in
                    ' "C:\Proj\Site.dwg" returns 9. Elements without a category can never match.
                    If selectedElement.Category IsNot Nothing AndAlso InStr(full_file_path, selectedElement.Category.Name) Then
                        linkedAutoCADLayerPath = full_file_path
                        Exit For
                    End If
                Next id

                ' Still Nothing means no reference path contained the category name.
                If (linkedAutoCADLayerPath Is Nothing) Then
                    MsgBox("Could not find link associated with selected element.", , "Open Link")
                    Exit Function
                End If

                '--- Open the file if it exists
                If Dir(linkedAutoCADLayerPath, vbNormal) <> "" Then
                    Dim proc_start_info = New ProcessStartInfo()
                    ' Shell execution lets Windows pick the program registered for the file's
                    ' extension.
                    proc_start_info.UseShellExecute = True
                    proc_start_info.FileName = linkedAutoCADLayerPath
                    Process.Start(proc_start_info)
                Else
                    MsgBox("Could not find linked path: " & vbCrLf & linkedAutoCADLayerPath, , "Open Link")
                End If
            Next
            Return Result.Succeeded
        End If
    End Function
End Class
