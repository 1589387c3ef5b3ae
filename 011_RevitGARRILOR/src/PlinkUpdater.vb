Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Exceptions
Imports System.Windows.Forms
Imports System.Guid
Imports System.Drawing


Public Class PlinkUpdater
    Implements IUpdater

    Private m_updaterId As UpdaterId = Nothing
    ''' <summary>
    ''' MyApp and MyDoc are set at the start of each Execute. Every helper below, including the
    ''' public GetPLinkFilePath, relies on that having happened.
    ''' </summary>
    Private MyApp As UIApplication
    Friend MyDoc As Document
    Private docs As DocumentSet

    ''' <summary>
    ''' Two element maps are equal when both unique IDs match. IDs, document names and parameter
    ''' sets are ignored, and List.Contains relies on this.
    ''' </summary>
    Public Structure ElementMap
        Dim SourceUniqueID As String
        Dim SourceID As String
        Dim SourceDocumentName As String
        Dim SourceParameterSet As String
        Dim DestinationUniqueID As String
        Dim DestinationID As String
        Dim DestinationDocumentName As String
        Dim DestinationParameterSet As String
        Dim ShowParameters As String
        Dim SortingParameter As String


#Region "Overrides"

        ''' <summary>
        ''' Determine if two separate items have matching unique source and destination IDs - If so they are considered the same
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' An obj of another type fails the cast and is reported as not equal.
            Try
                Dim obj1 As String = CType(obj, ElementMap).SourceUniqueID
                Dim obj2 As String = CType(obj, ElementMap).DestinationUniqueID

                If obj1 = SourceUniqueID And obj2 = DestinationUniqueID Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region

    End Structure

    ''' <summary>
    ''' Equal when the map name and both parameter names match; value, prefix, suffix and formula
    ''' are ignored.
    ''' </summary>
    Public Structure ParameterMap
        Dim MapName As String
        Dim Element1ParameterName As String
        Dim Element2ParameterName As String
        Dim ValueToUse As String
        Dim Prefix As String
        Dim Suffix As String
        Dim Formula As String


#Region "Overrides"

        ''' <summary>
        ''' Determine if two separate instances of ParameterMap have the same MapName, Element1ParameterName, and Element2ParameterName to see if they match
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Try
                Dim obj1 As String = CType(obj, ParameterMap).MapName
                Dim obj2 As String = CType(obj, ParameterMap).Element1ParameterName
                Dim obj3 As String = CType(obj, ParameterMap).Element2ParameterName

                If obj1 = MapName And obj2 = Element1ParameterName And obj3 = Element2ParameterName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region
    End Structure

    ''' <summary>
    ''' Rules are equal by RuleName alone.
    ''' </summary>
    Public Structure MatchElementsRule
        Dim SourceDocument As String
        Dim SourceCategory As String
        Dim SourceFamily As String
        Dim SourceType As String
        Dim SourceParameterName As String
        Dim SourceParameterName2 As String
        Dim ComparisonOperator As String
        Dim DestinationDocument As String
        Dim DestinationCategory As String
        Dim DestinationFamily As String
        Dim DestinationType As String
        Dim DestinationParameterName As String
        Dim DestinationParameterName2 As String
        Dim RuleName As String
        Dim ParameterSet As String


#Region "Overrides"

        ''' <summary>
        ''' Determine if two separate rules have the same rule name
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Try
                Dim obj1 As String = CType(obj, MatchElementsRule).RuleName

                If obj1 = RuleName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region
    End Structure


    ''' <summary>
    ''' Replaced with the file's contents on each Execute; AddLinksFromSavedRules then adds links to
    ''' AllElementMaps in memory.
    ''' </summary>
    Dim AllParameterMaps As List(Of ParameterMap) = New List(Of ParameterMap)
    Dim AllElementMaps As List(Of ElementMap) = New List(Of ElementMap)
    Dim AllMatchElementRules As List(Of MatchElementsRule) = New List(Of MatchElementsRule)

#Region "Execute"
    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        'This update is run on each of the documents open in the Revit session.
        'This update will grab the changed elements, and check if it has a ParamLink association
        'If has an association it will take a look at the parameters in the associate parameter map, it will grab the source value in PEOjectSource 
        'and push it to the destination value in PEOjectDestination

        Try
            Dim ModifiedElementIDs As List(Of ElementId)
            ModifiedElementIDs = data.GetModifiedElementIds()


            Dim AddedElementIDs As List(Of ElementId)
            AddedElementIDs = data.GetAddedElementIds()

            ' Added elements are merged in so that a new element matched by a rule in
            ' AddLinksFromSavedRules is pushed in the same run.
            For Each id In AddedElementIDs
                ModifiedElementIDs.Add(id)
            Next

            'should return as many as change
            'Go Through list of elements
            MyDoc = data.GetDocument() 'use document that got changed
            ' GetDocumentFromDocumentName lists open documents through MyApp, and
            ' SetElementParametersFromMappedValues compares against its active document.
            MyApp = New UIApplication(MyDoc.Application)

            ' Disabled before any value is written, so the writes below do not trigger this
            ' updater again. This class holds no call that enables it again.
            UpdaterRegistry.DisableUpdater(GetUpdaterId)


            Dim AllLists As List(Of Object)
            AllLists = ReadElementAndParameterMapsFromTextFile(GetPLinkFilePath)
            ' Nothing comes back when the file is missing or the read fails as a whole, and the
            ' lists from the previous run are then kept. Indexes 0, 1 and 2 follow the order in
            ' which ReadElementAndParameterMapsFromTextFile adds its lists.
            If Not AllLists Is Nothing Then
                If Not AllLists(0) Is Nothing Then
                    AllParameterMaps.Clear()
                    AllParameterMaps = CType(AllLists(0), List(Of ParameterMap))
                End If
                If Not AllLists(1) Is Nothing Then
                    AllElementMaps.Clear()
                    AllElementMaps = CType(AllLists(1), List(Of ElementMap))
                End If
                If Not AllLists(2) Is Nothing Then
                    AllMatchElementRules.Clear()
                    AllMatchElementRules = CType(AllLists(2), List(Of MatchElementsRule))
                End If
            End If


            ' Runs after the file read because that read replaces AllElementMaps. The links added
            ' here exist only in memory, and the next successful read replaces them.
            AddLinksFromSavedRules()


            Dim NoErrors As Boolean = True

            ' A false result for one element marks the run as failed, but the remaining elements
            ' are still pushed.
            For Each modElemID In ModifiedElementIDs 'all changed elements within revit session
                Dim SuccessBoolean As Boolean = PushDataFromElementInCurrentDoc(modElemID, MyDoc, ModifiedElementIDs)
                If SuccessBoolean = False Then NoErrors = False
            Next

            Dim MyText As String = "Not all parameter values were permitted to synchronize.  Open the Parameter Linker to resolve any discrepancies." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close."

            If Not NoErrors Then
                ' The notice is shown modelessly at the bottom right of its screen's working area.
                ' If placing it fails, it keeps its default position.
                Dim dlg As New ModelessMessage(MyText, "Parameter Linker Sync Message", 0.75, AutoClosingIntervals.Message_Average)
                dlg.StartPosition = FormStartPosition.Manual
                Try
                    'set screen position
                    Dim BottomRightScreen As Rectangle = Screen.GetWorkingArea(dlg)
                    dlg.Location = New Point(BottomRightScreen.Right - dlg.Size.Width, BottomRightScreen.Bottom - dlg.Size.Height)
                Catch ex As Exception
                    'Did not work - so do nothing and leave on standard startup screen
                    Dim ErrMsg As String = ex.Message
                End Try
                dlg.TopMost = True
                dlg.Show()
            End If
        Catch ex As Exception
            ' Any exception is shown, and Execute returns without rethrowing.
            MsgBox(ex.Message)
            Dim ErrMsg As String = ex.Message
        End Try

    End Sub

    'Creates temporary/live links between matched elements (not saved maps)
    Private Sub AddLinksFromSavedRules()

        Dim GenTools As New GeneralTools
        Dim CountWhilstAddingLinks As Integer = 0
        ' These lists are reused for every rule and cleared before each fill.
        Dim TrackElementSet As List(Of Element)
        TrackElementSet = New List(Of Element)

        Dim DestinationElementSet As List(Of Element)
        DestinationElementSet = New List(Of Element)

        Dim SourceElementMapList As List(Of ElementMap)
        SourceElementMapList = New List(Of ElementMap)

        Dim DestinationElementMapList As List(Of ElementMap)
        DestinationElementMapList = New List(Of ElementMap)


        For Each MyRule In AllMatchElementRules

            'Populate SourceElementMapList
            'Get elements from source document
            Dim SourceDocument As Document
            SourceDocument = GetDocumentFromDocumentName(MyRule.SourceDocument)

            Dim collectorsource As FilteredElementCollector = Nothing
            collectorsource = New FilteredElementCollector(SourceDocument)
            Dim collectorlistsource As ICollection(Of Element) = collectorsource.WhereElementIsNotElementType().ToElements 'get list of all elements
            TrackElementSet.Clear()

            For Each Element In collectorlistsource

                ' A category is required. A family narrows it, and a type narrows it further only
                ' together with a family. A rule with a type but no family, or with no category,
                ' matches no element. All comparisons are exact string matches.
                If MyRule.SourceCategory <> "" And MyRule.SourceFamily = "" And MyRule.SourceType = "" Then
                    If GenTools.GetMainCategoryString(Element, SourceDocument) = MyRule.SourceCategory Then
                        TrackElementSet.Add(Element) 'capture the elements meeting the rule
                    End If
                ElseIf MyRule.SourceCategory <> "" And MyRule.SourceFamily <> "" And MyRule.SourceType = "" Then
                    If GenTools.GetMainCategoryString(Element, SourceDocument) = MyRule.SourceCategory Then
                        If GenTools.GetFamilyStringFromElement(Element, SourceDocument) = MyRule.SourceFamily Then
                            TrackElementSet.Add(Element) 'capture the elements meeting the rule
                        End If
                    End If
                ElseIf MyRule.SourceCategory <> "" And MyRule.SourceFamily <> "" And MyRule.SourceType <> "" Then
                    If GenTools.GetMainCategoryString(Element, SourceDocument) = MyRule.SourceCategory Then
                        If GenTools.GetFamilyStringFromElement(Element, SourceDocument) = MyRule.SourceFamily Then
                            If GenTools.GetTypeStringFromElement(Element, SourceDocument) = MyRule.SourceType Then
                                TrackElementSet.Add(Element) 'capture the elements meeting the rule
                            End If
                        End If
                    End If
                End If

            Next

            'From MyRule get elements in Destination Document
            Dim DestinationDocument As Document
            DestinationDocument = GetDocumentFromDocumentName(MyRule.DestinationDocument)

            Dim collectordestination As FilteredElementCollector = Nothing
            collectordestination = New FilteredElementCollector(DestinationDocument)
            Dim collectorlistdestination As ICollection(Of Element) = collectordestination.WhereElementIsNotElementType().ToElements 'get list of all elements
            DestinationElementSet.Clear()

            For Each Element In collectorlistdestination
                If MyRule.DestinationCategory <> "" And MyRule.DestinationFamily = "" And MyRule.DestinationType = "" Then 'if this is provided
                    If GenTools.GetMainCategoryString(Element, DestinationDocument) = MyRule.DestinationCategory Then
                        DestinationElementSet.Add(Element) 'capture the elements meeting the rule
                    End If
                ElseIf MyRule.DestinationCategory <> "" And MyRule.DestinationFamily <> "" And MyRule.DestinationType = "" Then 'if this is provided
                    If GenTools.GetMainCategoryString(Element, DestinationDocument) = MyRule.DestinationCategory Then
                        If GenTools.GetFamilyStringFromElement(Element, DestinationDocument) = MyRule.DestinationFamily Then
                            DestinationElementSet.Add(Element) 'capture the elements meeting the rule
                        End If
                    End If
                ElseIf MyRule.DestinationCategory <> "" And MyRule.DestinationFamily <> "" And MyRule.DestinationType <> "" Then 'if this is provided
                    If GenTools.GetMainCategoryString(Element, DestinationDocument) = MyRule.DestinationCategory Then 'and this is true - cat, family, and type are the same
                        If GenTools.GetFamilyStringFromElement(Element, DestinationDocument) = MyRule.DestinationFamily Then
                            If GenTools.GetTypeStringFromElement(Element, DestinationDocument) = MyRule.DestinationType Then
                                DestinationElementSet.Add(Element) 'capture the elements meeting the rule
                            End If
                        End If
                    End If
                End If
            Next


            DestinationElementMapList.Clear()
            For Each Element In DestinationElementSet

                'Get MyRule.ParameterNames from each element and compare them to sourcParamOrPropVal
                Dim DestinationParamOrPropVal As String = GenTools.GetParameterOrPropertyValue(Element, MyRule.DestinationParameterName, DestinationDocument, "Either", MyDoc)

                ' An element without a value for the first key parameter is left out, as is one
                ' without a value for the second when a second is named. The key joins both
                ' values, so "A" and "3" give "A, 3", and it must equal the source key exactly.
                If DestinationParamOrPropVal = "" Then Continue For
                If MyRule.DestinationParameterName2 <> "" Then
                    Dim DestinationParamOrPropVal2 As String = GenTools.GetParameterOrPropertyValue(Element, MyRule.DestinationParameterName2, DestinationDocument, "Either", MyDoc)
                    If DestinationParamOrPropVal2 = "" Then Continue For
                    DestinationParamOrPropVal &= ", " & DestinationParamOrPropVal2
                    DestinationParamOrPropVal &= ""
                End If


                'get all properties
                Dim MyElementMap As ElementMap = Nothing 'get properties
                ' These maps fill only the destination fields. SortingParameter holds the match
                ' key until the links are built.
                MyElementMap.DestinationDocumentName = MyRule.DestinationDocument
                MyElementMap.DestinationID = Element.Id.ToString
                MyElementMap.DestinationUniqueID = Element.UniqueId.ToString
                MyElementMap.SortingParameter = DestinationParamOrPropVal
                DestinationElementMapList.Add(MyElementMap)
            Next

            SourceElementMapList.Clear()
            For Each SourceElement In TrackElementSet

                'Get MyRule.ParameterNames from each element and compare them to sourcParamOrPropVal
                Dim SourceParamOrPropVal As String = GenTools.GetParameterOrPropertyValue(SourceElement, MyRule.SourceParameterName, SourceDocument, "Either", MyDoc)
                If SourceParamOrPropVal = "" Then Continue For
                If MyRule.SourceParameterName2 <> "" Then
                    Dim SourceParamOrPropVal2 As String = GenTools.GetParameterOrPropertyValue(SourceElement, MyRule.SourceParameterName2, SourceDocument, "Either", MyDoc)
                    If SourceParamOrPropVal2 = "" Then Continue For
                    SourceParamOrPropVal &= ", " & SourceParamOrPropVal2
                    SourceParamOrPropVal &= ""
                End If


                'get all properties
                Dim MyElementMap As ElementMap = Nothing 'get properties
                MyElementMap.SourceDocumentName = MyRule.SourceDocument
                MyElementMap.SourceID = SourceElement.Id.ToString
                MyElementMap.SourceUniqueID = SourceElement.UniqueId.ToString
                MyElementMap.SortingParameter = SourceParamOrPropVal
                SourceElementMapList.Add(MyElementMap)

            Next


            ' Every source and destination pair with equal keys is considered, so one source
            ' element can be linked to several destinations.
            If SourceElementMapList.Count > 0 Then
                For Each MyElementMapP1 In SourceElementMapList
                    Dim FoundMatchingElementMap1 As Boolean = False
                    For Each MyElementMapP2 In DestinationElementMapList

                        'if p1 element has a property in varabel
                        If MyElementMapP2.SortingParameter = MyElementMapP1.SortingParameter Then
                            'if so, check destination uniqueid, then set source/destination is same is different, add that new elementMap to source list
                            Dim FoundLinkAlreadyInSameParameterSet As Boolean = False
                            ' Only maps whose destination is this rule's Element2 set count here.
                            ' New links join AllElementMaps as they are made, so each destination
                            ' gets at most one link per parameter set in this run. With an empty
                            ' ParameterSet the new map carries no set and this check never matches
                            ' it.
                            For Each ExistingElementMap In AllElementMaps
                                If ExistingElementMap.DestinationUniqueID = MyElementMapP2.DestinationUniqueID And ExistingElementMap.DestinationParameterSet = MyRule.ParameterSet & "-[Element2]" Then
                                    FoundLinkAlreadyInSameParameterSet = True
                                    Exit For
                                End If
                            Next
                            If FoundLinkAlreadyInSameParameterSet = True Then
                                'If so we just skip as we just want to make one link
                                Continue For
                            Else
                                'make a bi directional map (source to destination and reverse)
                                Dim NewElementMap As New ElementMap
                                NewElementMap.SourceUniqueID = MyElementMapP1.SourceUniqueID
                                NewElementMap.SourceID = MyElementMapP1.SourceID
                                NewElementMap.SourceDocumentName = MyElementMapP1.SourceDocumentName
                                NewElementMap.DestinationUniqueID = MyElementMapP2.DestinationUniqueID
                                NewElementMap.DestinationID = MyElementMapP2.DestinationID
                                NewElementMap.DestinationDocumentName = MyElementMapP2.DestinationDocumentName

                                Dim DocToUse1 As Document = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)
                                Dim ElementToRead1 As Element = DocToUse1.GetElement(NewElementMap.SourceUniqueID)
                                Dim FamilyTypeString1 As String = GenTools.GetFamilyNameAndTypeString(ElementToRead1, DocToUse1)
                                ' The sort key is the family-type text, an underscore, the source
                                ' unique ID, then the destination ID with no separator. For
                                ' example, "F-T", "abc" and "123" give "F-T_abc123". Saved maps
                                ' read from the file get keys of the same form.
                                NewElementMap.SortingParameter = FamilyTypeString1 & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                                NewElementMap.ShowParameters = "-"

                                If MyRule.ParameterSet <> "" Then
                                    'this is now unidirectional - only create one element map per link
                                    NewElementMap.SourceParameterSet = MyRule.ParameterSet & "-[Element1]"
                                    NewElementMap.DestinationParameterSet = MyRule.ParameterSet & "-[Element2]"
                                    ' PushDataFromElementInCurrentDoc compares SortingParameter
                                    ' with this exact text to refuse pushing from Element2 back to
                                    ' Element1, so both copies of the literal must stay identical.
                                    ' It replaces the family-type sort key set above.
                                    NewElementMap.SortingParameter = "TEMPORARY LINK WILL BE UNI-DIRECTIONAL ONLY"
                                Else
                                    ' No set: both ends name the empty set, which the pushes read as text.
                                    NewElementMap.SourceParameterSet = ""
                                    NewElementMap.DestinationParameterSet = ""
                                End If

                                ' Contains uses ElementMap.Equals, which compares the two unique
                                ' IDs only. A stored link between the same two elements therefore
                                ' blocks the new one whatever its parameter sets. The reversed
                                ' copy is built only to test the opposite direction and is never
                                ' added.
                                If Not AllElementMaps.Contains(NewElementMap) Then
                                    Dim NewElementMapReversed As New ElementMap
                                    NewElementMapReversed.DestinationUniqueID = NewElementMap.SourceUniqueID
                                    NewElementMapReversed.DestinationID = NewElementMap.SourceID
                                    NewElementMapReversed.DestinationDocumentName = NewElementMap.SourceDocumentName
                                    NewElementMapReversed.SourceUniqueID = NewElementMap.DestinationUniqueID
                                    NewElementMapReversed.SourceID = NewElementMap.DestinationID
                                    NewElementMapReversed.SourceDocumentName = NewElementMap.DestinationDocumentName
                                    NewElementMapReversed.SortingParameter = NewElementMap.SortingParameter
                                    NewElementMapReversed.ShowParameters = NewElementMap.ShowParameters
                                    NewElementMapReversed.DestinationParameterSet = NewElementMap.SourceParameterSet
                                    NewElementMapReversed.SourceParameterSet = NewElementMap.DestinationParameterSet

                                    If Not AllElementMaps.Contains(NewElementMapReversed) Then
                                        AllElementMaps.Add(NewElementMap)
                                        CountWhilstAddingLinks += 1
                                    End If

                                End If
                                FoundMatchingElementMap1 = True
                            End If
                        End If

                    Next
                Next
            End If


        Next

    End Sub


#End Region

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "This updater monitors changes in linked elements by the Parameter Linker."
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.GridsLevelsReferencePlanes
    End Function

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Parameter Linker Updater"
    End Function

    ''' <summary>
    ''' Create an Updater
    ''' </summary>
    Public Sub New(ByVal id As AddInId)
        ' The GUID is fixed, so the updater id formed from the add-in id and this GUID stays the
        ' same every session.
        m_updaterId = New UpdaterId(id, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
    End Sub


    ''' <summary>
    ''' Fill parameter maps with the current values on elements
    ''' </summary>
    ''' <param name="CurrentElementID">element to search</param>
    ''' <param name="MyDoc">Document to search</param>
    ''' <param name="MyListOfChangedElements">List of element IDs that were just modified - these should ALREADY have the values that will get pushed to other elements</param>
    ''' <returns>true if all elements were updated without errors</returns>
    ''' <remarks></remarks>
    Public Function PushDataFromElementInCurrentDoc(ByVal CurrentElementID As ElementId, ByVal MyDoc As Document, ByVal MyListOfChangedElements As List(Of ElementId)) As Boolean
        Dim AllElementsUpdatedCorrectly As Boolean = True

        Dim ConfirmedObjectMapsList As List(Of ElementMap)
        ConfirmedObjectMapsList = New List(Of ElementMap)

        ' Both ends are looked up in the document that changed. An end that lives in another
        ' document is Nothing here, so only links with an end in this document can match the first
        ' two branches.
        For Each MyElementMapPair In AllElementMaps
            Dim MyElement As Element = MyDoc.GetElement(MyElementMapPair.SourceUniqueID)
            Dim MyDestinationElement As Element = MyDoc.GetElement(MyElementMapPair.DestinationUniqueID)
            Dim FoundSource As Boolean = False
            Dim FoundDestination As Boolean = False

            If Not MyElement Is Nothing Then
                FoundSource = True
            End If
            If Not MyDestinationElement Is Nothing Then
                FoundDestination = True
            End If

            ' Maps store element IDs as text, so the changed ID is compared in its string form.
            If FoundSource And MyElementMapPair.SourceID = CurrentElementID.ToString Then
                ConfirmedObjectMapsList.Add(MyElementMapPair)
            ElseIf FoundDestination And MyElementMapPair.DestinationID = CurrentElementID.ToString Then
                'flip mapping ad add to list to process
                If MyElementMapPair.SortingParameter = "TEMPORARY LINK WILL BE UNI-DIRECTIONAL ONLY" Then
                    'This is unidirectional only and should not work the other way
                Else
                    ' Reached only for two-way links whose destination end changed. If the source
                    ' end is also in this batch, its own pass pushes source to destination, so the
                    ' reverse push is skipped rather than writing both ways in one run.
                    Dim AlreadyInModifiedList As Boolean = False
                    For Each ElementID1 In MyListOfChangedElements
                        If MyElementMapPair.SourceID = ElementID1.ToString Then
                            AlreadyInModifiedList = True
                        End If
                    Next
                    If AlreadyInModifiedList Then
                        'Skip this one
                    Else
                        ' The parameter sets are swapped too, so values are read through the
                        ' Element2 parameter names and written through the Element1 names.
                        Dim ReversedMap As New PlinkUpdater.ElementMap
                        ReversedMap.SourceDocumentName = MyElementMapPair.DestinationDocumentName
                        ReversedMap.SourceID = MyElementMapPair.DestinationID
                        ReversedMap.SourceParameterSet = MyElementMapPair.DestinationParameterSet
                        ReversedMap.SourceUniqueID = MyElementMapPair.DestinationUniqueID
                        ReversedMap.DestinationDocumentName = MyElementMapPair.SourceDocumentName
                        ReversedMap.DestinationID = MyElementMapPair.SourceID
                        ReversedMap.DestinationParameterSet = MyElementMapPair.SourceParameterSet
                        ReversedMap.DestinationUniqueID = MyElementMapPair.SourceUniqueID
                        ConfirmedObjectMapsList.Add(ReversedMap)
                    End If
                End If
            Else
                ' A change to the Project Information element queues every map not taken by the
                ' two branches above, in its saved direction. This includes links whose elements
                ' are in other documents.
                If CurrentElementID = MyDoc.ProjectInformation.Id Then
                    ConfirmedObjectMapsList.Add(MyElementMapPair)
                End If
            End If

        Next

        'Make sure that element mapping addresses the same parameter sets so you can work with them

        Dim GenTools As New GeneralTools

        'Format parameter values for any element in the list
        For Each ConfirmedMapPair In ConfirmedObjectMapsList
            Dim SourceDocToUse As Document = GetDocumentFromDocumentName(ConfirmedMapPair.SourceDocumentName)
            Dim DestinationDocToUse As Document = GetDocumentFromDocumentName(ConfirmedMapPair.DestinationDocumentName)
            ' The filled list replaces AllParameterMaps, so the write below sees the values just
            ' read. Maps of other sets keep whatever ValueToUse they already held.
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDocToUse.GetElement(ConfirmedMapPair.SourceUniqueID), SourceDocToUse, AllParameterMaps, ConfirmedMapPair.SourceParameterSet)
            'Now set the element parameters to the new values
            Dim SingleConversionSuccess As Boolean = SetElementParametersFromMappedValues(DestinationDocToUse.GetElement(ConfirmedMapPair.DestinationUniqueID), DestinationDocToUse, AllParameterMaps, ConfirmedMapPair.DestinationParameterSet)
            ' One failed map makes the result false, but the remaining maps are still pushed.
            If SingleConversionSuccess = False Then
                AllElementsUpdatedCorrectly = False
            End If
        Next

        Return AllElementsUpdatedCorrectly
    End Function


    ''' <summary>
    ''' Finds value of parameter on source project element for push to parameter on destination project element
    ''' </summary>
    ''' <param name="SourceElement">ElementToRead</param>
    ''' <param name="SourceDocument">Document</param>
    ''' <param name="SourceParameterValuePairsToModify">ParameterValuePairs</param>
    ''' <param name="UseParameterSet">UseParameterSet</param>
    ''' <returns>ParameterValuPairs</returns>
    ''' <remarks></remarks>
    Friend Function FillParameterValuePairsFromElement(ByVal SourceElement As Element, ByVal SourceDocument As Document, ByVal SourceParameterValuePairsToModify As List(Of ParameterMap), ByVal UseParameterSet As String) As List(Of ParameterMap)
        Dim GenTools As New GeneralTools

        Dim splitterPara() As String = New String() {"-["}
        ' For example, "Doors-[Element1]" splits on "-[" into "Doors" and "Element1]". The first
        ' part must equal a ParameterMap's MapName for that map to be filled.
        Dim MyMapNames() As String = UseParameterSet.Split(splitterPara, StringSplitOptions.None)
        Dim MyMapName As String = MyMapNames(0)

        Dim ReturnParameterValuePairs As New List(Of ParameterMap)

        'Fills the parameter maps for the element to be read, only do it for one set

        For Each MyParamMap In SourceParameterValuePairsToModify
            If MyParamMap.MapName = MyMapName Then 'add only if use parameter set has param set
                Dim ParamNameToUse As String = Nothing
                ' Any set string without "[Element2]" reads the Element1 parameter names.
                If UseParameterSet.Contains("[Element2]") Then
                    ParamNameToUse = MyParamMap.Element2ParameterName
                Else
                    ParamNameToUse = MyParamMap.Element1ParameterName
                End If

                'Set the value for the given map
                MyParamMap.ValueToUse = GenTools.GetParameterOrPropertyValue(SourceElement, ParamNameToUse, SourceDocument, "Either", MyDoc)
            End If
            ' ParameterMap is a structure, so For Each yields copies. The value read is kept only
            ' in the copy added here, and the input list is left as it was. Every map is added,
            ' filled or not, so the result keeps the input's length and order.
            ReturnParameterValuePairs.Add(MyParamMap)
        Next

        'Return the filled list (nothing is skipped)
        Return ReturnParameterValuePairs
    End Function

    ''' <summary>
    ''' Set parameter values on given element from the parameter maps
    ''' </summary>
    ''' <param name="DestinationElement">Element2</param>
    ''' <param name="DestinationDocument">Document2</param>
    ''' <param name="ParameterValuePairsToUse">ParameterValuePairs</param>
    ''' <returns>true if there were no errors, false if something failed to set at some point</returns>
    ''' <remarks></remarks>
    Private Function SetElementParametersFromMappedValues(ByVal DestinationElement As Element, ByVal DestinationDocument As Document, ByVal ParameterValuePairsToUse As List(Of ParameterMap), ByVal UseParameterSet As String) As Boolean
        Dim GenTools As New GeneralTools

        Dim SuccessGlobal As Boolean = True

        Dim splitterPara() As String = New String() {"-["}
        Dim MyMapNames() As String = UseParameterSet.Split(splitterPara, StringSplitOptions.None)
        Dim MyMapName As String = MyMapNames(0)

        For Each MyParamMap In ParameterValuePairsToUse
            If MyParamMap.MapName = MyMapName Then 'add only if use parameter set has param set
                Dim ParamNameToUse As String = Nothing
                If UseParameterSet.Contains("[Element2]") Then
                    ParamNameToUse = MyParamMap.Element2ParameterName
                Else
                    ParamNameToUse = MyParamMap.Element1ParameterName
                End If
                ' Maps that name no parameter on this side are skipped.
                If ParamNameToUse Is Nothing Then Continue For
                If ParamNameToUse = "" Then Continue For
                ' Values are written only when the destination is the active document. For any
                ' other destination nothing is written and the map is not counted as a failure.
                If DestinationDocument.Equals(MyApp.ActiveUIDocument.Document) Then
                    'We can interact with active document objects
                    Dim ErrorString As String = GenTools.WriteElementParameters(DestinationElement, "Both", True, ParamNameToUse, MyParamMap.ValueToUse, Nothing, MyDoc, "BottomLeft")
                    ' A non-empty string from WriteElementParameters means the write failed. It
                    ' counts as a failure only when the destination element has a parameter of
                    ' that name; a missing parameter or a missing element is not reported.
                    If Not ErrorString = "" Then
                        'Error happened, check if parameter does not exist on destination
                        If Not DestinationElement Is Nothing Then
                            Dim MyParamAtLocation As Parameter = Nothing
                            MyParamAtLocation = DestinationElement.LookupParameter(ParamNameToUse)
                            If MyParamAtLocation Is Nothing Then
                                'its no longer an error since parameter does not exist on destination and so cannot be set
                            Else
                                SuccessGlobal = False
                            End If
                        End If
                    End If
                Else
                    'This was just closed, not loaded or a read-only file link.  We need to use our saved copy.
                End If
            End If
        Next
        Return SuccessGlobal
    End Function

#Region "Active Parameter Mapping File Methods"

    ''' <summary>
    ''' Load element and parameter maps from the file tools file
    ''' </summary>
    ''' <param name="MyFileName">name of the file to load maps from</param>
    ''' <remarks></remarks>
    Private Function ReadElementAndParameterMapsFromTextFile(ByVal MyFileName As String) As List(Of Object)

        Dim Response As List(Of Object)
        Dim ReturnList As List(Of Object)
        ReturnList = New List(Of Object)

        Dim ElementMapsToReturn As List(Of ElementMap)
        ElementMapsToReturn = New List(Of ElementMap)

        Dim ParameterMapsToReturn As List(Of ParameterMap)
        ParameterMapsToReturn = New List(Of ParameterMap)

        Dim MatchingRulesToReturn As List(Of MatchElementsRule)
        MatchingRulesToReturn = New List(Of MatchElementsRule)

        If IO.File.Exists(MyFileName) Then
            Dim FilesArray As Array
            FilesArray = IO.File.ReadAllLines(MyFileName)
            Dim AllCurrentLinesInFile As New List(Of String)
            AllCurrentLinesInFile.AddRange(CType(FilesArray, IEnumerable(Of String)))

            Try
                For i = 0 To AllCurrentLinesInFile.Count - 1
                    Try

                        If AllCurrentLinesInFile(i).Trim = "" Then
                            Continue For
                        Else
                            Dim LineArray() As String = AllCurrentLinesInFile(i).Split(vbTab)
                            ' Each line is tab-separated with the record kind first. Lines of any
                            ' other kind are ignored. A line with too few fields throws on
                            ' indexing, is reported and skipped, and the rest of the file is still
                            ' read.
                            If LineArray(0) = "ElementMap" Then
                                Dim NewElementMap As ElementMap 'now set each parameter name on new map
                                NewElementMap = Nothing 'reset between parameter names to avoid redundancy
                                NewElementMap.SourceUniqueID = LineArray(1) 'set first
                                NewElementMap.SourceID = LineArray(2) 'set first
                                NewElementMap.SourceDocumentName = LineArray(3) 'set first
                                NewElementMap.SourceParameterSet = LineArray(4) 'set first
                                NewElementMap.DestinationUniqueID = LineArray(5) 'set first
                                NewElementMap.DestinationID = LineArray(6) 'set first
                                NewElementMap.DestinationDocumentName = LineArray(7) 'set first
                                NewElementMap.DestinationParameterSet = LineArray(8) 'set first
                                ' "+" marks maps read from the file; links made in
                                ' AddLinksFromSavedRules get "-".
                                NewElementMap.ShowParameters = "+" 'set new
                                Dim GenTools As New GeneralTools
                                If Not NewElementMap.SourceUniqueID Is Nothing Then
                                    Dim DocToUse As Document = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)
                                    Dim ElementToRead As Element = DocToUse.GetElement(NewElementMap.SourceUniqueID)
                                    Dim FamilyTypeString As String = GenTools.GetFamilyNameAndTypeString(ElementToRead, DocToUse)
                                    NewElementMap.SortingParameter = FamilyTypeString & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                                End If

                                ElementMapsToReturn.Add(NewElementMap)
                            ElseIf LineArray(0) = "ParameterMap" Then
                                Dim NewParameterMap As ParameterMap 'now set each parameter name on new map
                                NewParameterMap = Nothing 'reset between parameter names to avoid redundancy
                                NewParameterMap.MapName = LineArray(1) 'set first
                                NewParameterMap.Element1ParameterName = LineArray(2) 'set new
                                NewParameterMap.Element2ParameterName = LineArray(3) 'set new
                                NewParameterMap.ValueToUse = LineArray(4) 'set new
                                NewParameterMap.Prefix = LineArray(5) 'set new
                                NewParameterMap.Suffix = LineArray(6) 'set new
                                NewParameterMap.Formula = LineArray(7) 'set new
                                ParameterMapsToReturn.Add(NewParameterMap)
                            ElseIf LineArray(0) = "MatchElementsRule" Then
                                Dim NewMatchElementsRule As MatchElementsRule 'now set each parameter name on new map
                                NewMatchElementsRule = Nothing 'reset between parameter names to avoid redundancy
                                NewMatchElementsRule.SourceDocument = LineArray(1)
                                NewMatchElementsRule.SourceCategory = LineArray(2)
                                NewMatchElementsRule.SourceFamily = LineArray(3)
                                NewMatchElementsRule.SourceType = LineArray(4)
                                NewMatchElementsRule.SourceParameterName = LineArray(5)
                                NewMatchElementsRule.ComparisonOperator = LineArray(6)
                                NewMatchElementsRule.DestinationDocument = LineArray(7)
                                NewMatchElementsRule.DestinationCategory = LineArray(8)
                                NewMatchElementsRule.DestinationFamily = LineArray(9)
                                NewMatchElementsRule.DestinationType = LineArray(10)
                                NewMatchElementsRule.DestinationParameterName = LineArray(11)
                                NewMatchElementsRule.RuleName = LineArray(12)
                                NewMatchElementsRule.ParameterSet = LineArray(13)
                                ' The file columns are not in structure order: ParameterSet is
                                ' column 13, and the second key parameter names are columns 14 and
                                ' 15.
                                NewMatchElementsRule.SourceParameterName2 = LineArray(14)
                                NewMatchElementsRule.DestinationParameterName2 = LineArray(15)
                                MatchingRulesToReturn.Add(NewMatchElementsRule)
                            End If
                        End If
                    Catch ex As Exception
                        ' i is zero-based, so one is added to report the line as counted in the
                        ' file.
                        Dim MyString As String = "Error reading line " & i + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & AllCurrentLinesInFile(i) & vbCrLf & vbCrLf & ex.Message
                        TaskDialog.Show("Read Error", MyString)
                    End Try
                Next


                ' Execute reads this list by position: parameter maps, then element maps, then
                ' rules. Keep this order.
                ReturnList.Add(ParameterMapsToReturn)
                ReturnList.Add(ElementMapsToReturn)
                ReturnList.Add(MatchingRulesToReturn)
                Response = ReturnList
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Read Error")
            End Try
        End If
        Return Response
    End Function


#End Region

#Region "Get Correct Document From Document Name"
    ''' <summary>
    ''' Nothing, or a name that matches no open document, resolves to MyDoc, the document that
    ''' changed. Names are compared as file names, ignoring case.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        If DocName Is Nothing Then
            Return MyDoc
        End If
        docs = MyApp.Application.Documents

        For Each doc In docs
            Dim CurrentDocTitle As String = GetDocCentralName(doc)
            If CurrentDocTitle.ToLower = DocName.ToLower Then
                Return doc
            End If
        Next

        Return MyDoc
    End Function
#End Region

#Region "Get Document File Path"
    Public Function GetPLinkFilePath() As String
        Dim MyFolder As String

        Dim centralFilePath As String = Nothing
        ' A workshared model uses its central path, so every local copy resolves to the same map
        ' file.
        If MyDoc.IsWorkshared Then
            If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
                centralFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If

        Dim DocPath As String = MyDoc.PathName
        Dim myPath As String
        ' Because a Nothing string equals "" in VB, an empty central path also falls back to the
        ' document's own path.
        If centralFilePath <> Nothing Then
            myPath = centralFilePath
        Else
            myPath = DocPath
        End If


        Dim F1, F7 As Integer 'counters

        ' F7 ends at the 1-based position of the last backslash or slash. For "C:\P\A.rvt" it is
        ' 5, giving folder "C:\P\" and name "A" once the last four characters are dropped. With no
        ' separator, both stay empty.
        Dim J As Integer = Len(myPath)
        For F1 = 1 To J
            If Mid(myPath, F1, 1) = "\" Or Mid(myPath, F1, 1) = "/" Then
                F7 = F1
            End If
        Next

        MyFolder = ""
        Dim MyName As String = ""

        If F7 > 0 Then
            MyFolder = Mid(myPath, 1, F7)
            MyName = Mid(myPath, F7 + 1, Len(myPath))
            MyName = Left(MyName, Len(MyName) - 4)
        End If
        Dim StoredDirectory As String = Nothing

        'Look at project information object for storage of RFProject Files file path (string)
        Try
            ' The GUID, vendor id, access levels and field name must match the copy in
            ' GetAndStoreUserSelectedProjectFilesPath, or the path is read under a different
            ' schema than it was stored.
            Dim guid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            Dim sb As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(guid)
            sb.SetReadAccessLevel(ExtensibleStorage.AccessLevel.Public)
            sb.SetWriteAccessLevel(ExtensibleStorage.AccessLevel.Vendor)
            sb.SetVendorId("RUSH")
            Dim fieldMyDouble As ExtensibleStorage.FieldBuilder = sb.AddSimpleField("RFSharedFilesPath", GetType(String))
            sb.SetSchemaName("RFProjects")
            Dim ProjectTools As ExtensibleStorage.Schema = sb.Finish()
            Dim ent As New ExtensibleStorage.Entity(ProjectTools)
            Dim fld As ExtensibleStorage.Field = ProjectTools.GetField("RFSharedFilesPath")
            Dim SharedFilePathEntity As ExtensibleStorage.Entity = MyDoc.ProjectInformation.GetEntity(ProjectTools)
            If Not SharedFilePathEntity Is Nothing Then
                If Not SharedFilePathEntity.Schema Is Nothing Then
                    Try
                        StoredDirectory = SharedFilePathEntity.Get(Of String)(fld)
                        ' A stored path may begin with %UserProfile%. It is expanded to the
                        ' current user's profile folder, so one stored value serves every user.
                        If StoredDirectory.StartsWith("%UserProfile%") Then
                            Dim eachUsersDocumentsPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            StoredDirectory = StoredDirectory.Replace("%UserProfile%", eachUsersDocumentsPath)
                        End If
                        MyFolder = StoredDirectory
                        If Right(MyFolder, 1) <> "\" Then MyFolder = MyFolder & "\"
                    Catch ex As Exception
                        'Unable to get any data 
                        'Do nothing and let it flow to other storage options
                    End Try
                End If
            End If
        Catch ex As Exception
            'No access to storage space
            'Do nothing and let it flow to other storage options
        End Try

        If StoredDirectory Is Nothing Then StoredDirectory = ""
        If StoredDirectory = "" Then
            ' The user is asked for a folder only when no path is stored and the model's own
            ' folder does not exist. Cancelling falls back to a folder under the user's Documents.
            If Not IO.Directory.Exists(MyFolder) Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.OkOnly, "Central Folder Not Accessible")
                'Directory for project not found - need folder that stores RFProjects Files
                StoredDirectory = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                'Store in project information object extensible storage (central folder is no longer available for some reason)
                'if nothing then use path below

                If StoredDirectory <> "" Then
                    'if there is a directory path then use that instead of default
                    MyFolder = StoredDirectory
                    If Right(MyFolder, 1) <> "\" Then MyFolder = MyFolder & "\"
                Else
                    Dim MyDocuments As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    Dim MyUserDocumentsPath As String = MyDocuments & "\BradeRia Files\"
                    My.Computer.FileSystem.CreateDirectory(MyUserDocumentsPath)
                    MyFolder = MyDocuments & "\BradeRia Files\Parameter Linker Files\"  'at project path on users local path
                End If
            End If
        End If
        If System.Environment.UserDomainName.ToUpper = "TT" Then
            'Replace drive path with server path
            If MyFolder.ToLower.Contains("data1") Then
                MyFolder = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(MyFolder)
            End If
        End If

        'STEP 2C: Try making the directory in case it doesnt exist
        Try
            ' CreateDirectory does nothing for a folder that already exists. Only a failure
            ' switches to the Documents fallback.
            My.Computer.FileSystem.CreateDirectory(MyFolder)
        Catch ex As Exception
            MsgBox("Unable to find saved file in folder: " & MyFolder & vbCrLf & vbCrLf & "You will need to change the save path or reset the path in order to save link sets for this project.", MsgBoxStyle.OkOnly, "Missing File")
            Dim MyDocuments As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim MyUserDocumentsPath As String = MyDocuments & "\BradeRia Files\"
            My.Computer.FileSystem.CreateDirectory(MyUserDocumentsPath)
            MyFolder = MyDocuments & "\BradeRia Files\Parameter Linker Files\"  'at project path on users local path
        End Try

        'STEP 3: Add the actual file name at the end of the path
        Return MyFolder & "ParameterLinkerMaps_" & MyName & ".txt"
    End Function

    Private Function GetAndStoreUserSelectedProjectFilesPath(ByVal MyDoc As Document) As String
        Dim ReturnPath As String = ""
        Dim openDialog As New OpenFileDialog
        openDialog.CheckPathExists = True
        openDialog.ShowReadOnly = False
        openDialog.ReadOnlyChecked = True
        openDialog.CheckFileExists = False
        openDialog.ValidateNames = False
        ' With CheckFileExists and ValidateNames off, the user can accept the placeholder name
        ' inside any folder. Only the folder part of the returned name is kept, so "D:\S\[CURRENT
        ' FOLDER]" gives "D:\S".
        openDialog.FileName = "[CURRENT FOLDER]"
        openDialog.Filter = "Folders Only|Folders"
        openDialog.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."

        Dim Response As DialogResult = openDialog.ShowDialog 'A dialog is opened for the user to pick the folder'

        If Response = System.Windows.Forms.DialogResult.OK Then
            Dim MyFileInfo As IO.FileInfo = New IO.FileInfo(openDialog.FileName)
            Dim MyDirInfo As IO.DirectoryInfo = MyFileInfo.Directory
            ReturnPath = MyDirInfo.FullName

            ' Commit runs even when storing failed, and the chosen path is returned either way.
            Dim t = New SubTransaction(MyDoc)
            t.Start()
            Try
                Dim guid As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
                Dim sb As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(guid)
                sb.SetReadAccessLevel(ExtensibleStorage.AccessLevel.Public)
                sb.SetWriteAccessLevel(ExtensibleStorage.AccessLevel.Vendor)
                sb.SetVendorId("RUSH")
                Dim fieldMyDouble As ExtensibleStorage.FieldBuilder = sb.AddSimpleField("RFSharedFilesPath", GetType(String))
                sb.SetSchemaName("RFProjects")
                Dim ProjectTools As ExtensibleStorage.Schema = sb.Finish()
                Dim ent As New ExtensibleStorage.Entity(ProjectTools)
                Dim fld As ExtensibleStorage.Field = ProjectTools.GetField("RFSharedFilesPath")
                Dim eachUsersDocumentsPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                ' A path under the choosing user's profile is stored with that prefix replaced.
                ' For example, "<profile>\Shared" is stored as "%UserProfile%\Shared", and
                ' GetPLinkFilePath expands it for each user; the folder itself is returned.
                ent.Set(Of String)(fld, If(ReturnPath.StartsWith(eachUsersDocumentsPath), ReturnPath.Replace(eachUsersDocumentsPath, "%UserProfile%"), ReturnPath))
                MyDoc.ProjectInformation.SetEntity(ent)
            Catch ex As Exception
                MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.OkOnly, "Unable To Store")
            End Try
            t.Commit()
        End If

        Return ReturnPath
    End Function
#End Region

#Region "Get Model Name"
    ''' <summary>
    ''' This gets the Filename of a document, assumes the document hasn't been re-named
    ''' </summary>
    ''' <param name="CurrentDoc">Document to get name of</param>
    ''' <returns>String Filename of the Model Document</returns>
    ''' <remarks></remarks>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        'STEP 1: This gets the Filename of a document, assumes the document hasn't been re-named

        Dim centralFilePath As String = Nothing

        ' Only the file name is returned, taken from the central path for workshared models, so
        ' documents are matched by name regardless of folder.
        If (CurrentDoc.IsWorkshared) Then
            If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then
                centralFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' VB treats a Nothing string as equal to "". An empty central path therefore falls back to
        ' PathName, and an empty result skips GetFileName.
        If centralFilePath = Nothing Then
            centralFilePath = CurrentDoc.PathName
        End If
        If centralFilePath <> Nothing Then
            centralFilePath = System.IO.Path.GetFileName(centralFilePath)
        End If

        Return centralFilePath
    End Function
#End Region

End Class
