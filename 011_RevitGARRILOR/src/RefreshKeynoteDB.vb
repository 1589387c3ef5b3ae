''' <summary>
''' OtherTool2 and the Bridge's UpdateRefreshKeynoteDB start this command; nothing in the repository
''' (the Bridge's Revit_Keynotes resource is empty) shows what it refreshes, so it only says that it
''' is not part of this build.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
Public Class RefreshKeynoteDB
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        message = "The keynote database refresh is not part of this build."
        Return Autodesk.Revit.UI.Result.Failed
    End Function

End Class
