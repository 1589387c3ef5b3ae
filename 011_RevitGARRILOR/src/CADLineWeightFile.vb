Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.IO
Imports System.Text
Imports Autodesk.Revit.UI.Selection
Imports autodesk.revit.UI.Events

''' <summary>
''' Revit command that overwrites the line-weight mapping text file in the shared network data
''' folder with the copy embedded in the assembly's resources.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class CADLineWeightFile
   Implements IExternalCommand

   Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

   Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

      'This will reset the lineweights for the revitlineweights.dwg

      Dim dir As System.IO.DirectoryInfo
      Dim path As String
      dir = New System.IO.DirectoryInfo("X:\Revit 2012\Data")
      path = "X:\Revit 2012\Data\RGV_importlineweights-dwg-default.txt-migrated.txt"

      ' The write is tried only when the data folder is reachable. WriteAllText creates the file
      ' or replaces an existing one, so no separate existence check is needed.
      If dir.Exists Then
         Try
            ' Encoding.Unicode writes UTF-16 with a byte order mark.
            File.WriteAllText(path, My.Resources.RGV_importlineweights_dwg_default_txt_migrated, System.Text.Encoding.Unicode)

            MsgBox("CAD LineWeight File has been Restored.")

         Catch a As Exception
            MsgBox("Faiied to write file to X: drive. " & vbCrLf & vbCrLf & a.Message)
         End Try
      Else
         MsgBox("Can't find network folder.")
      End If

   End Function

End Class
