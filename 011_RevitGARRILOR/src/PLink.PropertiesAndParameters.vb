' Collects, for a set of Revit elements, the names of the properties and parameters that can be
' read from them, returned as a string array with each name once, in first-seen order.
' FillListOfDocumentsWithRooomSpaceLists runs at the start of every call and rebuilds the shared
' ListofDocumentsWithRooomSpaceLists from MyDoc and ListOfLinkedDocs, recording each document's
' rooms, spaces, phases and link offset. GetListOfPropertiesAndParametersFromElementMap then
' resolves elements from element maps or takes a given list. It seeds the result with fixed
' pseudo-property names, then adds wall, text, electrical, room, space, instance and type
' parameter names for one element per family string. Duplicates are kept out by checking each name
' with Array.IndexOf before it is appended.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Collections.Generic
Imports Autodesk.Revit.Creation
Imports ARDB = Autodesk.Revit.DB
Imports ARUI = Autodesk.Revit.UI
Imports BuiltInParameter = Autodesk.Revit.DB.BuiltInParameter



Imports System.Windows
Imports System.ComponentModel
Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ListofDocumentsWithRooomSpaceLists from scratch: one entry for MyDoc first, then
    ''' one per document in ListOfLinkedDocs in that list's order. Each entry holds the document,
    ''' its central name, its rooms, spaces and phases, and an offset that places the linked model
    ''' in MyDoc's coordinates.
    ''' </summary>
    Private Sub FillListOfDocumentsWithRooomSpaceLists()

        ' Clearing first means repeated calls replace the entries rather than appending duplicates
        ' for the same documents.
        ListofDocumentsWithRooomSpaceLists.Clear()

        Dim CurrentDocWithRooomSpaceLists As New DocumentWithRooomSpaceLists

        CurrentDocWithRooomSpaceLists.DocumentElement = MyDoc
        CurrentDocWithRooomSpaceLists.DocumentCentralPath = GetDocCentralName(MyDoc)
        ' The host model is the reference frame, so its offset is zero; linked entries get the
        ' origin of their link instance below.
        CurrentDocWithRooomSpaceLists.DocumentTransform = XYZ.Zero

        CurrentDocWithRooomSpaceLists.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, MyDoc)
        CurrentDocWithRooomSpaceLists.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)

        ' Phases are collected by class rather than by category, so every Phase element of the
        ' document is returned.
        Dim myCollector = New FilteredElementCollector(MyDoc)
        CurrentDocWithRooomSpaceLists.ListOfPhases = myCollector.OfClass(GetType(Autodesk.Revit.DB.Phase)).ToElements


        ListofDocumentsWithRooomSpaceLists.Add(CurrentDocWithRooomSpaceLists)


        For Each doc As Autodesk.Revit.DB.Document In ListOfLinkedDocs

            ' Linked entries are filled the same way as the host entry, except the offset, which
            ' needs the matching link instance found in MyDoc.
            Dim CurrentDocWithRooomSpaceLists2 As New DocumentWithRooomSpaceLists
            CurrentDocWithRooomSpaceLists2.DocumentElement = doc
            CurrentDocWithRooomSpaceLists2.DocumentCentralPath = GetDocCentralName(doc)
            CurrentDocWithRooomSpaceLists2.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, doc)
            CurrentDocWithRooomSpaceLists2.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, doc)

            Dim myCollector2 = New FilteredElementCollector(doc)
            CurrentDocWithRooomSpaceLists2.ListOfPhases = myCollector2.OfClass(GetType(Autodesk.Revit.DB.Phase)).ToElements

            'Get DocumentTransform
            Dim sc As New FilteredElementCollector(MyDoc) ' MyDoc is the open Document
            ' Link instances are searched in MyDoc, not in the linked document, because a link's
            ' placement is stored on its instance in the host. This collection is rebuilt for each
            ' linked document.
            Dim importInstances As IList(Of Element) = sc.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()

            ' Stays Nothing when no instance in MyDoc resolves to this document, which leads to a
            ' zero offset below.
            Dim MyTransform As Transform = Nothing
            For Each ELem As Element In importInstances
                Try


                    Dim MyRevitLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(ELem, Autodesk.Revit.DB.RevitLinkInstance)

                    If Not MyRevitLinkInstance Is Nothing Then
                        ' The first link instance whose linked document is this document
                        ' supplies the transform, so with several
                        ' instances of one link only the first one found is used.
                        If doc.Equals(MyRevitLinkInstance.GetLinkDocument()) = True Then
                            MyTransform = MyRevitLinkInstance.GetTotalTransform
                            Exit For
                        End If
                    End If


                Catch ex As Exception
                    ' A failure on one instance is swallowed and the search moves on to the next
                    ' instance.
                    Dim exstr As String = ""
                End Try

            Next

            If Not MyTransform Is Nothing Then
                ' Only the origin of the total transform is kept, so any rotation of the link is
                ' lost.
                CurrentDocWithRooomSpaceLists2.DocumentTransform = New XYZ(MyTransform.Origin.X, MyTransform.Origin.Y, MyTransform.Origin.Z)
            Else
                ' Without a matching instance the linked model is treated as sitting at the host
                ' origin.
                CurrentDocWithRooomSpaceLists2.DocumentTransform = XYZ.Zero
            End If

            ' Linked entries are added after the host entry, so index 0 of the list holds MyDoc
            ' once this sub has run.
            ListofDocumentsWithRooomSpaceLists.Add(CurrentDocWithRooomSpaceLists2)

        Next


    End Sub

    ''' <summary>
    ''' Returns the names of properties and parameters available on the given elements. When
    ''' UseElementList is False, the elements are resolved from ElementMapList and appended to
    ''' MyElementList, so that list must not be Nothing and the caller sees it grow. When
    ''' UseElementList is True, MyElementList is used as given and ElementMapList is ignored.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersFromElementMap(ByVal ElementMapList As List(Of ElementMap), ByVal SourceOrDestination As String, ByVal UseElementList As Boolean, ByVal MyElementList As List(Of ARDB.Element)) As String()

        ' Runs before the empty-input check, so the shared document list reflects MyDoc and
        ' ListOfLinkedDocs at the time of this call even when there is no element to examine.
        FillListOfDocumentsWithRooomSpaceLists()

        ' Family strings already handled. Any later element with a recorded string is skipped
        ' whole, so only the first element of each family string contributes names.
        Dim FamilyTypeArray() As String
        Dim FamilyTypeArrayCounter As Integer = 0

        ' The result array grows one slot at a time with ReDim Preserve. The counter always equals
        ' the current length, so ReDim Preserve to the counter adds exactly one slot at the end.
        ' Example: with 30 names present the counter is 30; ReDim Preserve makes indexes 0 to 30,
        ' and the new name goes into index 30.
        Dim ParameterStringArray() As String
        Dim ParameterStringArray_Counter As Integer = 0

        Dim MyGeneralTools As New GeneralTools

        If UseElementList = False Then
            ' An empty map list returns a one-element array holding an empty string rather than an
            ' empty array, so callers always get at least one entry.
            If ElementMapList.Count = 0 Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = ""
                Return ParameterStringArray
            End If
        Else
            ' An empty element list gets the same single-empty-entry result. The fixed names below
            ' are not added in either empty case.
            If MyElementList.Count = 0 Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = ""
                Return ParameterStringArray
            End If
        End If





        'Add Elements and instance and type parameters
        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ' The 30 fixed names below are added for any non-empty input in this exact order, before
        ' any name taken from an element, so they occupy indexes 0 to 29.
        ParameterStringArray(ParameterStringArray_Counter) = "Type"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Family"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Family and Type"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Space.Boundary"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Property.Host"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Category"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Property.IsWorkPlaneFlipped"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Rotation.Degrees"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ' Location and shared-coordinate names alternate per axis: X, then Y, then Z.
        ParameterStringArray(ParameterStringArray_Counter) = "Location.X"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "SharedCoordinates.X"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Location.Y"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "SharedCoordinates.Y"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Location.Z"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "SharedCoordinates.Z"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1


        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Geometry.Center.X"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Geometry.Center.Y"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Geometry.Center.Z"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Element.Pinned"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Location.EndPointX"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Location.EndPointY"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Location.EndPointZ"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "View.VisualStyle"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1


        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Project.FilePath"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1


        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Worksharing.CreatedBy"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Worksharing.CurrentOwner"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "Worksharing.LastUpdateInCentralBy"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "GUID"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "ElementID"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ' Added unconditionally, even when none of the elements has electrical connectors.
        ParameterStringArray(ParameterStringArray_Counter) = "Electrical Connector Circuits"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
        ParameterStringArray(ParameterStringArray_Counter) = "[Category]->Family-Type"
        ParameterStringArray_Counter = ParameterStringArray_Counter + 1

        ' HasSheetNumber and HasViewReference defer their names to the end of the list: any View
        ' sets the first, and a category named View Reference sets the second. HasText instead
        ' adds its name at once and only guards against adding it twice.
        Dim HasSheetNumber As Boolean = False
        Dim HasViewReference As Boolean = False
        Dim HasText As Boolean = False

        ' Each becomes True once the parameters of one room or one space have been added, so at
        ' most one room and one space supply names for the whole call.
        Dim AddedRoomBoundaryParameters As Boolean = False
        Dim AddedSpaceBoundaryParameters As Boolean = False

        If UseElementList = False Then
            For Each MyElementMap As ElementMap In ElementMapList

                Dim MyElem As ARDB.Element
                Dim MyDestinationOrSourceDoc As ARDB.Document

                ' Any SourceOrDestination value other than exactly "Destination" reads the source
                ' side of the map.
                If SourceOrDestination = "Destination" Then
                    MyDestinationOrSourceDoc = GetDocumentFromDocumentName(MyElementMap.DestinationDocumentName)
                    ' GetElement with a string looks the element up by its unique id in the
                    ' resolved document.
                    MyElem = MyDestinationOrSourceDoc.GetElement(MyElementMap.DestinationUniqueID)
                Else
                    MyDestinationOrSourceDoc = GetDocumentFromDocumentName(MyElementMap.SourceDocumentName)
                    MyElem = MyDestinationOrSourceDoc.GetElement(MyElementMap.SourceUniqueID)
                End If

                ' Maps whose element cannot be found in that document are skipped instead of
                ' failing.
                If MyElem Is Nothing Then Continue For

                ' The resolved elements go into the caller's list, which is the list the main loop
                ' walks.
                MyElementList.Add(MyElem)

            Next
        End If


        ' Set only by the wall check below, so Wall.Width is added once, for the first wall met;
        ' later elements skip the check.
        Dim MyElementProcessed As Boolean = False

        For Each CurrentElement As ARDB.Element In MyElementList


            Dim MyFamilyName As String = MyGeneralTools.GetFamilyStringFromElement(CurrentElement, MyDoc)
            If FamilyTypeArray Is Nothing = False Then
                ' An element whose family string was already recorded is skipped before any flag
                ' check. A wall or text note that shares a family string with an earlier element
                ' therefore adds nothing.
                If Array.IndexOf(Of String)(FamilyTypeArray, MyFamilyName) > -1 Then
                    Continue For
                End If
            End If

            If MyElementProcessed = False Then
                Dim CurrentWall As Autodesk.Revit.DB.Wall = TryCast(CurrentElement, Autodesk.Revit.DB.Wall)
                If Not CurrentWall Is Nothing Then

                    ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                    ParameterStringArray(ParameterStringArray_Counter) = "Wall.Width"
                    ParameterStringArray_Counter = ParameterStringArray_Counter + 1

                    MyElementProcessed = True
                End If
            End If

            If HasSheetNumber = False Then

                ' Any View subclass passes this cast, sheets and schedules included. Only the flag
                ' is set here; Sheet Number is added after the loop.
                Dim MyView As Autodesk.Revit.DB.View = TryCast(CurrentElement, Autodesk.Revit.DB.View)

                If Not MyView Is Nothing Then
                    HasSheetNumber = True
                End If

            End If

            If HasViewReference = False Then
                Try
                    ' Category can be Nothing for some elements, so it is checked before its name
                    ' is read. The display name must equal "View Reference" exactly to set the
                    ' flag.
                    If CurrentElement.Category Is Nothing = False Then

                        Dim tCatName As String = CurrentElement.Category.Name.ToString

                        If tCatName = "View Reference" Then
                            HasViewReference = True
                        End If


                    End If


                Catch ex As Exception
                    ' An error while reading the category leaves HasViewReference False, so the
                    ' next element is checked again.
                    Dim exstr As String = ex.Message


                End Try
            End If


            If HasText = False Then

                Dim CurrentTextNote As Autodesk.Revit.DB.TextNote = TryCast(CurrentElement, Autodesk.Revit.DB.TextNote)

                If Not CurrentTextNote Is Nothing Then

                    ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                    ParameterStringArray(ParameterStringArray_Counter) = "Property.Text"
                    ParameterStringArray_Counter = ParameterStringArray_Counter + 1

                    HasText = True
                End If


            End If

            ' Looks up the labels of six electrical parameters through LabelUtils, so the names
            ' match what Revit displays. Three of them are given as raw integer values cast to
            ' BuiltInParameter. The labels are computed for every element, but each is added only
            ' on the first element that reaches here, whatever its type.
            Dim bicParam1 As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PANEL_PARAM)
            Dim bicParam2 As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_NUMBER)
            Dim bicParam3 As String = LabelUtils.GetLabelFor(CType(-1140004, BuiltInParameter))
            Dim bicParam4 As String = LabelUtils.GetLabelFor(CType(-1140089, BuiltInParameter))
            Dim bicParam5 As String = LabelUtils.GetLabelFor(CType(-1140038, BuiltInParameter))
            Dim bicParam6 As String = LabelUtils.GetLabelFor(CType(-1140154, BuiltInParameter))

            ' bicParam4 to bicParam6 are stored with a "Circuit." prefix, while bicParam1 to
            ' bicParam3 below are stored as bare labels. An element parameter with the same label
            ' as one of those three is then treated as already present.
            If Array.IndexOf(Of String)(ParameterStringArray, "Circuit." & bicParam4) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = "Circuit." & bicParam4
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If

            If Array.IndexOf(Of String)(ParameterStringArray, "Circuit." & bicParam5) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = "Circuit." & bicParam5
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If

            If Array.IndexOf(Of String)(ParameterStringArray, "Circuit." & bicParam6) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = "Circuit." & bicParam6
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If




            If Array.IndexOf(Of String)(ParameterStringArray, bicParam1) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = bicParam1
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If

            If Array.IndexOf(Of String)(ParameterStringArray, bicParam2) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = bicParam2
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If

            If Array.IndexOf(Of String)(ParameterStringArray, bicParam3) > -1 = False Then
                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                ParameterStringArray(ParameterStringArray_Counter) = bicParam3
                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
            End If

            ' In VB, And binds tighter than Or. This block therefore runs when space names are
            ' still missing, or when room names are missing and the element is not view-specific.
            ' A view-specific element can still reach the room step while space names are missing.
            If AddedSpaceBoundaryParameters = False Or AddedRoomBoundaryParameters = False And CurrentElement.ViewSpecific = False Then

                If AddedRoomBoundaryParameters = False Then
                    'Try to get a room
                    Dim GotRoom As Boolean = False
                    ' A room is taken from FamilyInstance.Room or, for MEP spaces, from
                    ' Space.Room. GotRoom records that the property was read without error. Other
                    ' element types leave it False, which also skips the location fallback.
                    Dim MyFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(CurrentElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim MyRoom As Autodesk.Revit.DB.Architecture.Room
                    If Not MyFamilyInst Is Nothing Then
                        Try
                            MyRoom = MyFamilyInst.Room
                            GotRoom = True

                        Catch ex As Exception
                            Dim exstr = ""
                        End Try
                    Else
                        Dim MecSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(CurrentElement, Autodesk.Revit.DB.Mechanical.Space)
                        If MecSpace IsNot Nothing Then
                            Try
                                MyRoom = MecSpace.Room
                                GotRoom = True

                            Catch ex As Exception
                                Dim exstr = ""
                            End Try

                        End If
                    End If

                    ' The location fallback runs only when a room property was read but returned
                    ' Nothing. The point is the LocationPoint, or else the start of a
                    ' LocationCurve. Elements with neither keep XYZLocation as Nothing and get no
                    ' room.
                    If MyRoom Is Nothing And GotRoom = True Then
                        'See if it is a locaiton based item

                        Dim MyLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(CurrentElement.Location, Autodesk.Revit.DB.LocationPoint)
                        Dim XYZLocation As XYZ
                        If MyLocationPoint Is Nothing Then
                            Dim MyLocationCurve As Autodesk.Revit.DB.LocationCurve = TryCast(CurrentElement.Location, Autodesk.Revit.DB.LocationCurve)
                            If Not MyLocationCurve Is Nothing Then
                                XYZLocation = New XYZ(MyLocationCurve.Curve.GetEndPoint(0).X, MyLocationCurve.Curve.GetEndPoint(0).Y, MyLocationCurve.Curve.GetEndPoint(0).Z)
                            End If

                        Else
                            XYZLocation = New XYZ(MyLocationPoint.Point.X, MyLocationPoint.Point.Y, MyLocationPoint.Point.Z)
                        End If

                        If XYZLocation Is Nothing = False Then
                            MyRoom = GetRoomFromXYZ(XYZLocation)

                            If MyRoom Is Nothing = True Then
                                ' The linked-model search only applies to Space elements; family
                                ' instances stop after GetRoomFromXYZ.
                                Dim MySpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(CurrentElement, Autodesk.Revit.DB.Mechanical.Space)
                                If Not MySpace Is Nothing Then
                                    ' Every linked document is searched, so a room found in a
                                    ' later document replaces one found in an earlier one.
                                    For Each doc As Autodesk.Revit.DB.Document In ListOfLinkedDocs

                                        ' Uses the same search as
                                        ' FillListOfDocumentsWithRooomSpaceLists: the first link
                                        ' instance in MyDoc that resolves to this linked document
                                        ' gives the transform.
                                        Dim sc As New FilteredElementCollector(MyDoc)
                                        ' MyDoc is the open Document
                                        Dim importInstances As IList(Of Autodesk.Revit.DB.Element) = sc.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()

                                        Dim MyTransform As Transform = Nothing
                                        For Each ELem As Element In importInstances
                                            Try


                                                Dim MyRevitLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(ELem, Autodesk.Revit.DB.RevitLinkInstance)

                                                If Not MyRevitLinkInstance Is Nothing Then
                                                    If doc.Equals(MyRevitLinkInstance.GetLinkDocument()) = True Then
                                                        MyTransform = MyRevitLinkInstance.GetTotalTransform
                                                        Exit For
                                                    End If
                                                End If


                                            Catch ex As Exception
                                                Dim exstr As String = ""
                                            End Try

                                        Next

                                        Dim MyTranslatedXYZ As XYZ = Nothing
                                        ' Without a matching link instance there is no translated
                                        ' point, and this document's rooms are not searched.
                                        If MyTransform Is Nothing = False And XYZLocation Is Nothing = False Then
                                            ' The point is mapped through the inverse of the link
                                            ' transform, so rotation is included. Example: an
                                            ' element at (12, 8, 0) with an unrotated link placed at (10,
                                            ' 5, 0) gives (2, 3, 0) in link coordinates.
                                            MyTranslatedXYZ = MyTransform.Inverse.OfPoint(XYZLocation)

                                        End If

                                        If MyTranslatedXYZ Is Nothing = False Then

                                            ' Rooms are read from the linked document itself,
                                            ' since the point has been converted into that
                                            ' document's coordinates.
                                            Dim RoomList As ICollection(Of Autodesk.Revit.DB.Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, doc)
                                            For Each ELem As Autodesk.Revit.DB.Element In RoomList

                                                Try

                                                    Dim MyRoom2 As Autodesk.Revit.DB.Architecture.Room = TryCast(ELem, Autodesk.Revit.DB.Architecture.Room)
                                                    Dim LocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(ELem.Location, Autodesk.Revit.DB.LocationPoint)
                                                    Dim XYZRoomLocation As XYZ = New XYZ(LocationPoint.Point.X, LocationPoint.Point.Y, LocationPoint.Point.Z)

                                                    ' This tests whether the linked room contains
                                                    ' the element's point. There is no Exit For, so if
                                                    ' several rooms match, the last one wins.
                                                    If MyRoom2.IsPointInRoom(MyTranslatedXYZ) = True Then
                                                        MyRoom = MyRoom2

                                                    End If


                                                Catch ex As Exception
                                                    ' Errors for one room are swallowed and the next
                                                    ' room is tried.
                                                    Dim exstr = ""
                                                End Try

                                            Next

                                        End If

                                    Next


                                End If

                            End If
                        End If

                    End If


                    ' Every parameter of the found room is added with a "Room: " prefix, which
                    ' keeps room names apart from the element's own parameter names.
                    If Not MyRoom Is Nothing Then

                        For Each p As ARDB.Parameter In MyRoom.Parameters

                            If Not p.Definition Is Nothing Then

                                If Not ParameterStringArray Is Nothing Then

                                    If Array.IndexOf(Of String)(ParameterStringArray, "Room: " & p.Definition.Name) > -1 Then
                                        Continue For
                                    End If
                                End If

                                ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                                ParameterStringArray(ParameterStringArray_Counter) = "Room: " & p.Definition.Name
                                ParameterStringArray_Counter = ParameterStringArray_Counter + 1
                            End If
                        Next
                        ' Once one room has supplied names, no later element looks up a room.
                        AddedRoomBoundaryParameters = True
                    End If

                End If

                ' Space names come only from family instances: FamilyInstance.Space first, then
                ' GetSpaceFromXYZ with the LocationPoint or the curve's start point. Unlike rooms,
                ' spaces have no linked-model search.
                If AddedSpaceBoundaryParameters = False Then
                    'Try to get a space
                    Dim MyFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(CurrentElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim MySpace As Autodesk.Revit.DB.Mechanical.Space
                    If Not MyFamilyInst Is Nothing Then
                        ' One Try covers both the lookup and the adding. An error part way leaves
                        ' AddedSpaceBoundaryParameters False, so a later family instance can try
                        ' again, but names added before the error stay in the array.
                        Try
                            MySpace = MyFamilyInst.Space

                            If MySpace Is Nothing Then
                                Dim MyDocToUse As Autodesk.Revit.DB.Document = MyDoc
                                'See if it is a locaiton based item

                                Dim MyLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(CurrentElement.Location, Autodesk.Revit.DB.LocationPoint)
                                Dim XYZLocation As XYZ
                                If MyLocationPoint Is Nothing Then
                                    Dim MyLocationCurve As Autodesk.Revit.DB.LocationCurve = TryCast(CurrentElement.Location, Autodesk.Revit.DB.LocationCurve)
                                    If Not MyLocationCurve Is Nothing Then
                                        XYZLocation = New XYZ(MyLocationCurve.Curve.GetEndPoint(0).X, MyLocationCurve.Curve.GetEndPoint(0).Y, MyLocationCurve.Curve.GetEndPoint(0).Z)
                                    End If

                                Else
                                    XYZLocation = New XYZ(MyLocationPoint.Point.X, MyLocationPoint.Point.Y, MyLocationPoint.Point.Z)
                                End If

                                If XYZLocation Is Nothing = False Then
                                    MySpace = GetSpaceFromXYZ(XYZLocation)

                                End If
                            End If


                            If Not MySpace Is Nothing Then

                                For Each p As ARDB.Parameter In MySpace.Parameters

                                    If Not p.Definition Is Nothing Then

                                        If Not ParameterStringArray Is Nothing Then
                                            If Array.IndexOf(Of String)(ParameterStringArray, "Space: " & p.Definition.Name) > -1 Then
                                                Continue For
                                            End If
                                        End If

                                        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                                        ' The "Space: " prefix keeps these apart from room names
                                        ' and the element's own parameter names.
                                        ParameterStringArray(ParameterStringArray_Counter) = "Space: " & p.Definition.Name
                                        ParameterStringArray_Counter = ParameterStringArray_Counter + 1
                                    End If
                                Next
                                AddedSpaceBoundaryParameters = True
                            End If

                        Catch ex As Exception
                            Dim exstr = ""
                        End Try

                    End If
                End If

            End If


            ' The family string is recorded only here, after the wall, text, electrical, room and
            ' space steps, and only for elements that were not skipped.
            ReDim Preserve FamilyTypeArray(FamilyTypeArrayCounter)
            FamilyTypeArray(FamilyTypeArrayCounter) = MyFamilyName
            FamilyTypeArrayCounter = FamilyTypeArrayCounter + 1


            ' Instance parameters are added by definition name alone. Parameters of different
            ' elements with the same name collapse into one entry, which keeps the position of its
            ' first occurrence.
            For Each p As ARDB.Parameter In CurrentElement.Parameters


                If Not p.Definition Is Nothing Then

                    If Not ParameterStringArray Is Nothing Then

                        ' Names already in the list are not added again, including any fixed name
                        ' or electrical label added above.
                        If Array.IndexOf(Of String)(ParameterStringArray, p.Definition.Name) > -1 Then
                            Continue For
                        End If
                    End If

                    ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                    ParameterStringArray(ParameterStringArray_Counter) = p.Definition.Name
                    ParameterStringArray_Counter = ParameterStringArray_Counter + 1
                End If
            Next


            ' Type parameters come from GetTypeParameterSetIterator, and Nothing skips this step.
            ' They share the same de-duplication as instance names, so a type parameter named like
            ' an instance parameter appears once.
            Dim tParamSet = MyGeneralTools.GetTypeParameterSetIterator(CurrentElement, MyDoc)
            If tParamSet Is Nothing = False Then
                While (tParamSet.MoveNext())

                    Dim p As ARDB.Parameter = tParamSet.Current

                    If Not p.Definition Is Nothing Then

                        If Not ParameterStringArray Is Nothing Then
                            If Array.IndexOf(Of String)(ParameterStringArray, p.Definition.Name) > -1 Then
                                Continue While
                            End If
                        End If

                        ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
                        ParameterStringArray(ParameterStringArray_Counter) = p.Definition.Name
                        ParameterStringArray_Counter = ParameterStringArray_Counter + 1
                    End If

                End While
            End If

        Next

        ' Deferred names go last, after every element's parameters, and only if an element
        ' parameter with the same name was not already added.
        If HasSheetNumber = True And Array.IndexOf(Of String)(ParameterStringArray, "Sheet Number") <= -1 Then
            ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
            ParameterStringArray(ParameterStringArray_Counter) = "Sheet Number"
            ParameterStringArray_Counter = ParameterStringArray_Counter + 1
        End If

        ' OwnerView is added once, after the loop, if any element had the View Reference category.
        If HasViewReference = True And Array.IndexOf(Of String)(ParameterStringArray, "OwnerView") <= -1 Then
            ReDim Preserve ParameterStringArray(ParameterStringArray_Counter)
            ParameterStringArray(ParameterStringArray_Counter) = "OwnerView"
            ParameterStringArray_Counter = ParameterStringArray_Counter + 1
        End If

        ' The result is never Nothing and never empty: it is either the single empty string or the
        ' fixed names followed by the gathered ones.
        Return ParameterStringArray

    End Function

End Class
