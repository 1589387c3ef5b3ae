Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit.UI.Selection
Imports autodesk.revit.UI.Events


''' <summary>
''' Revit command that moves the circuits of the current selection onto a panel the user picks, all
''' inside one transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class MergeCkts
   Implements IExternalCommand


   Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

   Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute


      ' Only the "PickPanel" status set by this dialog leads to any change; any other status ends
      ' the command without touching the model.
      Dim SC As New SelectedCircuits(revit)
      Dim R As Autodesk.Revit.UI.UIApplication = revit.Application
      Dim UIDoc As UIDocument = R.ActiveUIDocument
      Dim D As Document = R.ActiveUIDocument.Document
      ' The selection is copied into an ElementSet before the dialog opens and before it is
      ' cleared at Again, so retries still work on the original picks.
      Dim selIds As ICollection(Of ElementId) = UIDoc.Selection.GetElementIds()
      Dim selected As New ElementSet

      For Each id As ElementId In selIds
         selected.Insert(D.GetElement(id))
      Next

      ' One transaction object is reused across retries: it is rolled back when SelectPanel fails
      ' and started again after the next pick.
      Dim T As Transaction = New Transaction(D, "Pick Panel")

      SC.ShowDialog()
      If SC.StatusCommand = "PickPanel" Then
         MsgBox("Select the panel in Revit to move to.", , "Panel Select")

Again:
         ' The selection is cleared on every pass, retries included. The elements to move were
         ' already captured above, so nothing is lost here.
         UIDoc.Selection.SetElementIds(New List(Of ElementId))
         Dim MyRef As Reference = Nothing

         ' PickObject throws when the user cancels. Any exception is treated as a cancel and the
         ' command leaves before the transaction is started.
         Try
            MyRef = UIDoc.Selection.PickObject(ObjectType.Element, "Select desired Panel")
         Catch ex As Exception
            MsgBox("Selection has been cancelled.", , "Panel select")
            SC.StatusCommand = ""

            Exit Function
         End Try

         T.Start()
         Dim ThePanel As Element = D.GetElement(MyRef.ElementId)
         For Each el As Element In selected

            ' Family instances, such as fixtures and devices, move every electrical system they
            ' belong to. Elements in the circuit category are moved directly, and all other
            ' elements are ignored.
            If TypeOf (el) Is FamilyInstance Then

               Dim FI As FamilyInstance = TryCast(el, FamilyInstance)
               Dim MEP As MEPModel = FI.MEPModel
               ' MEPModel is Nothing for families without MEP data; ecs is then Nothing and the
               ' element is skipped.
               Dim ecs As HashSet(Of ElectricalSystem) = If(MEP Is Nothing, Nothing, MEP.GetElectricalSystems())

               If ecs Is Nothing Then

               Else
                  For Each es As ElectricalSystem In ecs
                     Dim theFI As FamilyInstance = TryCast(ThePanel, FamilyInstance)
                     ' Circuits are matched by panel name. A circuit fed from "LP-1" is left alone
                     ' when the picked element is also named "LP-1", and is moved otherwise.
                     If es.PanelName.ToString() <> ThePanel.Name.ToString() Then
                        Try
                           ' One failure undoes every circuit already moved in this pass. The user
                           ' then picks again, and the loop restarts from the first selected
                           ' element.
                           es.SelectPanel(theFI)
                        Catch ex As Exception
                           MsgBox("Invalid panel selected.  Verify that the panel has a compatible distribution system and that there are sufficient empty circuits that are not breakers, spaces, or spares. Try again.", , "Panel select")
                           T.RollBack()
                           GoTo Again
                        End Try
                     Else
                     End If
                  Next
               End If

            ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Then

               Dim es As ElectricalSystem = TryCast(el, ElectricalSystem)
               Dim theFI As FamilyInstance = TryCast(ThePanel, FamilyInstance)
               If es.PanelName.ToString() <> ThePanel.Name.ToString() Then
                  Try
                     es.SelectPanel(theFI)
                  Catch ex As Exception
                     MsgBox("Invalid panel selected. Verify that the panel has a compatible distribution system and that there are sufficient empty circuits that are not breakers, spaces, or spares.  Try again.", , "Panel select")
                     T.RollBack()
                     GoTo Again
                  End Try
               Else
               End If

            End If
         Next

         MsgBox("Done modifying circuits.", , "Panel select")
         ' The commit is reached only when every selected element was processed without a
         ' SelectPanel failure.
         T.Commit()

      End If

      Return Result.Succeeded

   End Function

   ''' <summary>
   ''' Disconnects every connected electrical connector of the instance from all connectors it
   ''' references, showing a message box for each connector and each disconnect. It returns False on
   ''' every path.
   ''' </summary>
   Private Shared Function RemoveConnectors(fi As FamilyInstance) As Boolean

      Dim info As Boolean = False
      Try

         Dim mepmodel As MEPModel = fi.MEPModel
         If mepmodel Is Nothing Then
            MsgBox("mepmodel is nothing")
            Return info
         End If
         Dim cm As ConnectorManager = mepmodel.ConnectorManager
         Dim cset As ConnectorSet = cm.Connectors
         For Each c As Connector In cset

            MsgBox("Connector domain is " + c.Domain.ToString())
            If c.Domain = Domain.DomainElectrical Then

               If c.IsConnected Then
                  For Each connector2 As Connector In c.AllRefs
                     MsgBox("Disconnecting")
                     c.DisconnectFrom(connector2)
                  Next
               End If
            End If

         Next

      Catch ex As Exception
         ' An exception stops the loop, and disconnections made before it remain.
         Return info
      End Try
      Return info
   End Function

End Class
