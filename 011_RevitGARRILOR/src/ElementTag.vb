' Revit command that shows the ElementTagger dialog modally with the command data and message,
' then returns Succeeded once it closes. Unlike the other launcher commands, it makes no message
' or domain-name check before opening the dialog.
Imports Autodesk.Revit

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class ElementTag : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim uiapp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = uiapp.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = uiapp.ActiveUIDocument.Document

        Dim controls As New ElementTagger(revit, message)
        controls.ShowDialog()

        ' Succeeded is returned however the dialog was closed, so Revit records every run as
        ' successful.
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

End Class
