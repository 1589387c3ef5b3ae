' Places new elements at each stored location, using each element type taken from the form's list
' box, and can delete the source elements in the same transaction. Family symbols with
' curve-based, curve-based detail or curve-driven structural placement go to
' CreateLinearElementAtLocation, as does any type that is not a family symbol. Other family
' symbols go to CreateElementAtLocation with the document named in the geometry combo box. The
' loop drives a progress bar and checks the shared HasCancelled flag. After the first transaction
' commits, the entries in ListOfElementsToConnect (emptied before the loop) are grouped by
' matching source GUIDs at each end and joined with fittings in a second transaction.
#Region "Imports"
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Drawing
Imports System.Windows.Forms

Imports System.Collections.Generic
Imports System.Linq

#End Region

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Create Elements"
    Private Sub ButtonCreateAtLocations_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCreateAtLocations.Click

        ' Creation and source deletion share this transaction, and connections are made only after
        ' it commits.
        Using tx As New Transaction(MyDoc, "Parameter Transformer - Create Elements")
        tx.Start()

        Dim ListOfElementsWithTypeInfo As New List(Of ElementWithTypeInfo)
        ListOfElementsWithTypeInfo = GetListOfElementTypesFromListbox()

        Dim ErrorString As String = ""

        ' The bar counts locations, not created elements; 20 locations with 3 selected types make
        ' 60 create calls on a 20-step bar.
        ProgressBar1.Maximum = ListOfLocationInformation.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        Me.Refresh()
        HasCancelled = False
        Dim iCount As Integer = 0

        Dim CurrentDocument As Document
        ' The first open document whose file name, without folder, equals the combo box text is
        ' used for point-placed families.
        Dim TargetDocumentName As String = ComboBoxGeometryToUse.Text
        For Each doc As Autodesk.Revit.DB.Document In MyApp.Application.Documents
            If System.IO.Path.GetFileName(doc.PathName) = TargetDocumentName Then
                CurrentDocument = doc
                Exit For
            End If
        Next
        Dim ListOfElementIds As New List(Of ElementId)
        ListOfElementIds.Clear()
        ListOfElementsToConnect.Clear()
        For Each MyLocationInfo As LocationInformation In ListOfLocationInformation
            iCount = iCount + 1
            ProgressBar1.Value = iCount
            ' Every tenth location the bar repaints and DoEvents lets a cancel click set
            ' HasCancelled; with 25 locations this happens at 10 and 20.
            If iCount Mod 10 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' Cancelling only leaves the loop, so the deletions and commit below still run and
            ' elements already placed are kept.
            If HasCancelled = True Then
                MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                HasCancelled = False

                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If
            ' Each location gets one element per selected type, in list order.
            For iElement = 0 To ListOfElementsWithTypeInfo.Count - 1
                Dim MyElement = ListOfElementsWithTypeInfo(iElement).SourceElementType
                Dim placingElementId As ElementId = Nothing
                Dim MyFamilySymbol = TryCast(MyElement, FamilySymbol)

                If MyFamilySymbol IsNot Nothing Then
                    ' These three placement types go through the linear path with the placeholder
                    ' flag and type string, while every other family symbol is placed through
                    ' CreateElementAtLocation.
                    If MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.CurveBased _
                    Or MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.CurveBasedDetail _
                    Or MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.CurveDrivenStructural Then
                        placingElementId = CreateLinearElementAtLocation(MyLocationInfo, MyFamilySymbol, ListOfElementsWithTypeInfo(iElement).IsPlaceHolder, ListOfElementsWithTypeInfo(iElement).TypeString)
                    Else
                        placingElementId = CreateElementAtLocation(MyLocationInfo, CurrentDocument, MyFamilySymbol)
                    End If

                Else
                    ' Types that are not family symbols also take the linear path.
                    placingElementId = CreateLinearElementAtLocation(MyLocationInfo, ListOfElementsWithTypeInfo(iElement).SourceElementType, ListOfElementsWithTypeInfo(iElement).IsPlaceHolder, ListOfElementsWithTypeInfo(iElement).TypeString)
                End If


                ' Source IDs are only collected here, so a source reached by several types is
                ' deleted once, after all placements from it; only sources whose document path
                ' equals MyDoc's are kept, since deletion runs on MyDoc.
                If CheckBoxDeleteSourceElements.Checked = True Then
                    Dim ElementDoc = GetDocumentFromDocumentName(MyLocationInfo.SourceElementDocumentName)
                    If ElementDoc.PathName = MyDoc.PathName AndAlso Not ListOfElementIds.Contains(MyLocationInfo.SourceElementID) Then
                        ListOfElementIds.Add(MyLocationInfo.SourceElementID)
                    End If
                End If

            Next
        Next


        Dim DeletionError = False
        ' Each delete is tried separately, so one failure does not stop the rest and only sets the
        ' flag for a single message.
        For Each delId In ListOfElementIds
            Try
                MyDoc.Delete(delId)
            Catch ex As Exception
                DeletionError = True
            End Try
        Next
        If DeletionError = True Then
            MsgBox("Note: Unable to delete all source elements.  Verify that you have worksharing permission to delete the source elements.", vbOKOnly, "Unable to Delete All Source Elements")
        End If
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        Me.Refresh()

        If ErrorString <> "" Then
            MsgBox(ErrorString, vbOKOnly, "Type Not Supported")
        End If

        tx.Commit()
        End Using


        ' Two groups per element: one holding it plus every element whose source GUID is in its
        ' start list, the other the same for its end list; a group holding only the element itself
        ' is dropped. An element whose start lists the GUIDs of B and C gives the group [element,
        ' B, C].
        If ListOfElementsToConnect.Count > 0 Then
            Dim tx2 As New Transaction(MyDoc, "Create Element Connections")
            tx2.Start()

            Dim ListOfElementLists As New List(Of List(Of Element))

            For Each currentElement As ElementToConnect In ListOfElementsToConnect
                Dim ElementsToConnect As New List(Of Element)
                ElementsToConnect.Add(currentElement.ElementGettingConnected)
                For Each elementGuid In currentElement.StartConnectedElementGUIDs

                    For Each otherElement In ListOfElementsToConnect
                        If otherElement.SourceElementGUID = elementGuid Then
                            ElementsToConnect.Add(otherElement.ElementGettingConnected)
                        End If
                    Next
                Next
                If ElementsToConnect.Count > 1 Then
                    ListOfElementLists.Add(ElementsToConnect)
                End If

                Dim ElementsToConnect2 As New List(Of Element)
                ElementsToConnect2.Add(currentElement.ElementGettingConnected)
                For Each elementGuid In currentElement.EndConnectedElementGUIDs

                    For Each otherElement In ListOfElementsToConnect
                        If otherElement.SourceElementGUID = elementGuid Then
                            ElementsToConnect2.Add(otherElement.ElementGettingConnected)
                        End If
                    Next
                Next
                If ElementsToConnect2.Count > 1 Then
                    ListOfElementLists.Add(ElementsToConnect2)
                End If


            Next

            Dim ListOfConnectionErrors As New List(Of String)
            For Each ElementList In ListOfElementLists
                ' An empty string from CreateFittingForLinearElements means that group connected
                ' without error.
                Dim ConnectionError As String = CreateFittingForLinearElements(ElementList)
                If ConnectionError <> "" Then
                    ' Identical error texts from different groups are reported once, joined by
                    ' line breaks in a single message.
                    If ListOfConnectionErrors.Contains(ConnectionError) = False Then
                        ListOfConnectionErrors.Add(ConnectionError)
                    End If
                End If
            Next

            If ListOfConnectionErrors.Count > 0 Then
                Dim ConnectErrorString As String
                For Each ErrorEvent In ListOfConnectionErrors
                    ConnectErrorString = ConnectErrorString + vbCrLf + ErrorEvent
                Next

                MsgBox(ConnectErrorString, vbOKOnly, "Connection Errors")
            End If

            tx2.Commit()
        End If

        MsgBox("Finished Creating Elements", vbOKOnly, "Finished")

    End Sub

#End Region

End Class
