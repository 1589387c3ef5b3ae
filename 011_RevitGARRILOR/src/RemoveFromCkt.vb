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
''' Revit command that removes each selected element from every circuit it is on and detaches wires
''' connected to it, in a single transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class RemoveFromCkt
   Implements IExternalCommand


   Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

   Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

      Dim R As Autodesk.Revit.UI.UIApplication = revit.Application
      Dim UIDoc As UIDocument = R.ActiveUIDocument
      Dim D As Document = R.ActiveUIDocument.Document
      Dim el As Element

      ' The selected ids are resolved into elements before the transaction starts.
      Dim selIds As ICollection(Of ElementId) = UIDoc.Selection.GetElementIds()
      Dim selected As New ElementSet

      For Each id As ElementId In selIds
         selected.Insert(D.GetElement(id))
      Next

      Dim T As Transaction = New Transaction(D, "Remove From Circuit")

      ' One transaction covers the whole selection. It is committed even when some elements fail,
      ' because every failure is caught inside the loop.
      T.Start()

      For Each el In selected
         Try
            ' For an element that is not a family instance, or that has no MEPModel, the next
            ' lines throw. The outer Catch then skips that element silently.
            Dim FI As FamilyInstance = TryCast(el, FamilyInstance)
            Dim MEP As MEPModel = FI.MEPModel
            Dim ecs As HashSet(Of ElectricalSystem) = MEP.GetElectricalSystems()

            If ecs Is Nothing Then
            Else
               For Each es As ElectricalSystem In ecs

                  Try
                     Dim fixtureSet As New ElementSet ' only this element: the rest of the selection may be on other circuits
                     fixtureSet.Insert(el)
                     es.RemoveFromCircuit(fixtureSet)
                     ' Every wire in the document is collected again for each circuit of each
                     ' element, so the cost grows with wire count times circuit count.
                     Dim m_collector As FilteredElementCollector = New FilteredElementCollector(D)
                     Dim filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Wire)
                     Dim wires As ICollection(Of Element) = m_collector.WherePasses(filter).ToElements()
                     For Each wire As Element In wires
                        Dim thisWire As Wire = TryCast(wire, Wire)
                        Dim WireoneConnected As Boolean = False
                        If thisWire IsNot Nothing Then
                           Dim cm As ConnectorManager = thisWire.ConnectorManager
                           Dim cset As ConnectorSet = Nothing
                           If cm IsNot Nothing Then
                              Try
                                 cset = cm.Connectors
                              Catch
                              End Try
                           End If
                           If cset IsNot Nothing Then
                              For Each con As Connector In cset
                                 If con.IsConnected Then
                                    Dim conSet As ConnectorSet = con.AllRefs
                                    For Each connRef As Connector In conSet
                                       If connRef.IsConnected Then
                                          ' A wire connector is detached only from a connector
                                          ' owned by the element just removed. Wires ending on
                                          ' other elements keep their connections.
                                          If connRef.Owner.Id = el.Id Then
                                             WireoneConnected = True
                                             con.DisconnectFrom(connRef)
                                             ' Finding the first match ends both loops, so at most
                                             ' one connection is removed per wire. A wire with
                                             ' both ends on this element keeps its second end.
                                             Exit For
                                          End If
                                       End If
                                    Next connRef
                                    If WireoneConnected Then
                                       Exit For
                                    End If
                                 End If
                              Next con
                           End If
                        End If

                     Next wire
                  Catch ex As Exception
                     ' A failure is reported and the loop moves on to the next circuit. Changes
                     ' made before the failure stay in the transaction.
                     MsgBox("Error removing stuff")
                  End Try
               Next
            End If

         Catch ex As Exception

         End Try
      Next

      T.Commit()

   End Function

End Class
