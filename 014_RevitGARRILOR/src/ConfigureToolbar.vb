Imports System
Imports System.Data.OleDb
Imports System.Environment
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


''' <summary>
''' Manual transaction mode means Revit opens no transaction around Execute, so any model change
''' made from here must start its own; NoCommandData keeps the command's data out of the journal.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ConfigureToolbar : Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' The function ends without a Return, so Revit receives Result's default value, Succeeded,
    ''' however the dialog is closed.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Using disposes the options form as soon as the modal dialog returns.
        Using oForm1 As RFOptionsForm = New RFOptionsForm

            oForm1.ShowDialog()
        End Using

    End Function
End Class
