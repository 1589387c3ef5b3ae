' Starts and immediately commits an empty transaction named "OtherTool2" in the active document,
' then reports success, so running it changes nothing in the model.
#Region "Namespaces"
Imports System
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class OtherToolTemplate
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document

        Dim t As Transaction
        t = New Transaction(doc, "OtherTool2") 'Change name displayed in modify history
        ' Model changes placed between Start and Commit are grouped into this one transaction
        ' under its name in the undo history.
        t.Start() 'add transactions below

        t.Commit() ' end transactions

        ' Succeeded is returned unconditionally.
        Return Result.Succeeded
    End Function
End Class
