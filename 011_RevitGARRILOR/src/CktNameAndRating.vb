' Sets breaker ratings and tidies spare and space load names on the model's power circuits, all in
' one manual transaction. A Yes/No/Cancel prompt sets the scope. Yes sets every power circuit's
' rating to 20. No sets 20 only where the current rating rounds to zero. Cancel rolls the
' transaction back and returns Cancelled. In the same pass, load names that are exactly "Spare" or
' "Space" become "SPARE" or "SPACE".
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class CktNameAndRating
  Implements IExternalCommand
  Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

  Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
    Dim uiApp As UIApplication = revit.Application
    Dim Doc As Document = uiApp.ActiveUIDocument.Document
    Dim fc As New FilteredElementCollector(Doc)
    Dim fc2 As ICollection(Of Element) = fc.OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalCircuit).ToElements

    ' The transaction starts before the prompt, so Cancel has to roll it back; every circuit
    ' change is committed together at the end.
    Dim updt As New Transaction(Doc, "Set Spare Name and Rating")
    updt.Start()

    Dim res As System.Windows.Forms.DialogResult = MessageBox.Show("Update ALL Spare ratings?" & vbCrLf & vbCrLf & " Press 'No' to update only unassigned breaker ratings", "Assign Spare Ratings", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

    If res = System.Windows.Forms.DialogResult.Cancel Then
      updt.RollBack()
      Return Result.Cancelled
    Else
      For Each ec As Element In fc2
        Dim elecCkt As ElectricalSystem = TryCast(ec, ElectricalSystem)
        If elecCkt.SystemType.ToString = "PowerCircuit" Then
          Dim getRating As Double = 0
          getRating = elecCkt.Rating
          Dim spareTest As String = elecCkt.LoadName
          If (res = System.Windows.Forms.DialogResult.Yes) Then
            elecCkt.Rating = 20
          Else
            ' Rounding decides what counts as unassigned: a rating of 0.4 rounds to 0 and is set
            ' to 20, while 0.6 rounds to 1 and is kept.
            If Math.Round(getRating, 0) = 0 Then
              elecCkt.Rating = 20
            End If
          End If

          ' The rename goes through an underscore form and back: "Spare" becomes "SPARE_" here and
          ' then "SPARE" in the next block.
          If spareTest = "Spare" Then
            elecCkt.LoadName = UCase("SPARE_")
          ElseIf spareTest = "Space" Then
            elecCkt.LoadName = "SPACE_"
          End If
          ' This reads the name back after the first block, so a load name that was already
          ' "SPARE_" or "SPACE_" is also reduced to "SPARE" or "SPACE".
          If elecCkt.LoadName = "SPARE_" Then
            elecCkt.LoadName = UCase("SPARE")
          ElseIf elecCkt.LoadName = "SPACE_" Then
            elecCkt.LoadName = "SPACE"
          End If
        End If
      Next
      updt.Commit()
      MsgBox("Done setting circuit names and ratings.")
    End If
    Return Result.Succeeded
  End Function
End Class
