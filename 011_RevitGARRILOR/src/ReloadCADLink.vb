' Reloads the CAD link type whose file path matches the one selected element. Execute accepts
' exactly one selection and scans every external file reference of the document. It treats the
' first user-visible path containing the selected element's category name as the match. If that
' reference's element is a CADLinkType, it is reloaded in its own transaction and the user is
' told. A match that is not a CADLinkType ends the command without a reload or a message.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ReloadCADLink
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
        If selectedElements.IsEmpty Then 'If no elementID selected
            MsgBox("Select a linked AutoCAD element first to reload it.", , "Reload CAD Link")
        ElseIf selectedElements.Size > 1 Then
            MsgBox("More than one element selected.  Please select only one element.", , "Open Link")
        Else
            '--- Loop through selected elements ---'
            For Each selectedElement In selectedElements
                ' The path is reset for each element so the not-found test below reflects only
                ' this element's search.
                linkedAutoCADLayerPath = Nothing

                Dim refs As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(doc)
                Dim id As ElementId
                For Each id In refs

                    ' Get the information regarding the referenced file.
                    Dim extFileRef As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(doc, id)
                    Dim path_type As ExternalFileReferenceType = extFileRef.ExternalFileReferenceType
                    Dim model_path As ModelPath = extFileRef.GetAbsolutePath()

                    Dim full_file_path As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(model_path)
                    ' InStr returns the 1-based position of the category name in the path, and any
                    ' non-zero value is a match. An element without a category never matches.
                    If selectedElement.Category IsNot Nothing AndAlso InStr(full_file_path, selectedElement.Category.Name) Then
                        Dim myImportInstance As Element = doc.GetElement(id)
                        ' The reference id is resolved to its element; only CAD link types are
                        ' reloaded, and other matching references are passed over.
                        Dim linkedCADLink As CADLinkType = TryCast(myImportInstance, CADLinkType)
                        If (Not linkedCADLink Is Nothing) Then
                            ' The command runs in manual transaction mode, so reloading, which
                            ' changes the document, needs its own started and committed
                            ' transaction.
                            Dim t As Transaction = New Transaction(doc, "Reload Link")
                            t.Start()
                            linkedCADLink.Reload()
                            t.Commit()
                            MsgBox("Done Reloading Link.", , "Reload Link")
                        End If
                        ' The path is recorded even when no reload happened, which suppresses the
                        ' not-found message for any matching reference.
                        linkedAutoCADLayerPath = full_file_path
                        Exit For
                    End If
                Next id

                If (linkedAutoCADLayerPath Is Nothing) Then
                    MsgBox("Could not find link associated with selected element.", , "Reload CAD Link")
                    Exit Function
                End If
            Next
            Return Result.Succeeded
        End If
    End Function

End Class
