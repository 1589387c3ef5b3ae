' Opens the model QA/QC report as a modal window, passing the report key "QAQC" and the command
' data to ReportViewer. Execute opens no transaction itself, so any model change has to be made by
' the viewer.
Imports System
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms.MessageBox
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection.ObjectType
Imports System.Security.Principal
Imports System.DirectoryServices.AccountManagement

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class ModelQAQCReport
  Implements Autodesk.Revit.UI.IExternalCommand

  Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

    Dim reportWindow As New ReportViewer("QAQC", revit)
    reportWindow.Text = "MEP Model QA/QC Report"
    ' ShowDialog blocks until the window closes, so Succeeded is returned whatever the viewer did.
    reportWindow.ShowDialog()
    Return Result.Succeeded

  End Function

End Class
