''' <summary>
''' FreeMove's hidden branch (one user on one machine) and the Bridge's UpdatePowerSuite start this
''' command; nothing in the repository shows what it does, so it only says that it is not part of
''' this build.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
Public Class PowerSuite
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        message = "PowerSuite is not part of this build."
        Return Autodesk.Revit.UI.Result.Failed
    End Function

End Class
