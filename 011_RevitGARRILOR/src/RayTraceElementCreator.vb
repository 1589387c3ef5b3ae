Public Class RayTraceElementCreator
#Region "Structures"
    ''' <summary>
    ''' A structure, so it is copied on assignment and when passed ByVal, and a method that edits
    ''' one must return it. StartPoint Nothing is the marker for "nothing to place". Radius, Length,
    ''' RadiusX and RadiusY are text.
    ''' </summary>
    Public Structure LocationInformation
        Property LocationType As String
        Property StartPoint As Autodesk.Revit.DB.XYZ
        Property EndPoint As Autodesk.Revit.DB.XYZ
        Property Rotation As Double
        Property CenterPoint As Autodesk.Revit.DB.XYZ
        Property StartTangent As Autodesk.Revit.DB.XYZ
        Property EndTangent As Autodesk.Revit.DB.XYZ
        Property CurvePointsList As IList(Of Autodesk.Revit.DB.XYZ)
        Property SourceReference As Autodesk.Revit.DB.Reference
        Property SourceVectorDirection As Autodesk.Revit.DB.XYZ
        Property SourceHostElement As Autodesk.Revit.DB.Element
        Property NormalAtUV As Autodesk.Revit.DB.XYZ
        Property CurrentLevel As Autodesk.Revit.DB.Level
        Property Radius As String
        Property Length As String
        Property RadiusX As String
        Property RadiusY As String
        Property SourceElementID As Autodesk.Revit.DB.ElementId
        Property SourceElementDocumentName As String
    End Structure

    ''' <summary>
    ''' SourcePoint is in the coordinates of the document being ray cast, which is link coordinates
    ''' for a linked model. BoundaryPoint and IsPerimeterTrace = True are set only for perimeter
    ''' rays. SpaceUsed supplies the level used when placing.
    ''' </summary>
    Public Structure PointRayPair
        Public SourcePoint As Autodesk.Revit.DB.XYZ
        Public RayDirection As Autodesk.Revit.DB.XYZ
        Public IsPerimeterTrace As Boolean
        Public BoundaryPoint As Autodesk.Revit.DB.XYZ
        Public SpaceUsed As Autodesk.Revit.DB.Mechanical.Space
    End Structure
#End Region
#Region "Top Level Form Subroutines"

    Private RevitData As Autodesk.Revit.UI.ExternalCommandData
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document
    Private docs As Autodesk.Revit.DB.DocumentSet
    Private SelectedElements As Autodesk.Revit.DB.ElementSet
    Private ListOfLocationInformation As New List(Of LocationInformation)
    ''' <summary>
    ''' Tolerance of IsParallel in radians and of IsEqual as an absolute difference.
    ''' </summary>
    Const _eps As Double = 0.000000001
    ''' <summary>
    ''' RevitData must be set and InitializeComponent run before the lists are filled. MyApp and
    ''' MyDoc must be set before the category combo is filled, because selecting an item there runs
    ''' FilterFamilyTypeList.
    ''' </summary>
    Sub New(ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData)
        RevitData = ReceivedRevitData
        Me.InitializeComponent()
        MyApp = RevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument 'Top level doc window
        MyDoc = MyApp.ActiveUIDocument.Document

        Dim CurrentView As Autodesk.Revit.DB.View = MyDoc.ActiveView 'Current view
        'Get list of selected elements

        Dim SelectedIDs As ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds
        SelectedElements = New Autodesk.Revit.DB.ElementSet
        For Each TempID As Autodesk.Revit.DB.ElementId In SelectedIDs
            ' Every selected element is kept, whatever its category. The ray builders later skip
            ' and report anything that is not a space.
            SelectedElements.Insert(MyDoc.GetElement(TempID))
            Dim TempInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, MyDoc.GetElement(TempID), MyDoc)
            If TempInfo.StartPoint IsNot Nothing Then
                ListOfLocationInformation.Add(TempInfo)
            End If
        Next
        ' An empty selection makes HostClosestWall collect every space in MyDoc instead.
        If SelectedElements.IsEmpty Then
            MsgBox("No spaces are selected.  This tool will run on all spaces in the model.", , "Space Selection")
        End If
        docs = RevitData.Application.Application.Documents
        DocumentListBox.Items.Clear()
        For Each aDoc As Autodesk.Revit.DB.Document In docs
            ' Only file names are listed, and HostClosestWall matches them back to documents by
            ' file name. An unsaved document shows as an empty entry, which the OK button refuses.
            DocumentListBox.Items.Add(System.IO.Path.GetFileName(aDoc.PathName))
        Next
        If DocumentListBox.Items.Count > 0 Then
            ' The list box is sorted, so index 0 is the alphabetically first file, not necessarily
            ' the active document.
            DocumentListBox.SelectedIndex = 0
        End If
        Dim TempCategories As New List(Of String)
        TempCategories = GetListofCategoriesAndSubcategories()
        CategoriesComboBox.Items.Clear()
        CategoriesComboBox.Items.AddRange(TempCategories.ToArray)
        If CategoriesComboBox.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, which fills the family type list
            ' for the first category.
            CategoriesComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Merges category names from every open document, skipping duplicates. Subcategories are
    ''' listed as "Parent: Sub", the format GetCategoryFromString parses back. The combo box is
    ''' sorted, so insertion order does not matter.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        GetListofCategoriesAndSubcategories = New List(Of String)
        ' F4. Let's start with categories
        Dim tempdb As Autodesk.Revit.DB.Document
        For Each tempdb In MyApp.Application.Documents
            Dim catlist As Autodesk.Revit.DB.CategoryNameMap = tempdb.Settings.Categories
            Dim cat As Autodesk.Revit.DB.Category
            For Each cat In catlist
                Try
                    Dim tempname As String = cat.Name
                    If tempname.ToLower.Contains(".dwg") Then
                        ' Categories whose names contain .dwg are skipped together with all their
                        ' subcategories.
                        Continue For
                    End If
                    If Not GetListofCategoriesAndSubcategories.Contains(tempname) Then
                        GetListofCategoriesAndSubcategories.Add(tempname)
                    End If
                    For Each subcat As Autodesk.Revit.DB.Category In cat.SubCategories
                        Try
                            If Not GetListofCategoriesAndSubcategories.Contains(tempname & ": " & subcat.Name) Then
                                GetListofCategoriesAndSubcategories.Add(tempname & ": " & subcat.Name)
                            End If
                        Catch ex As Exception
                            Dim StringBuilder As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim StringBuilder As String = ""
                End Try
            Next
        Next
    End Function

    Private Sub SelectDocButton_Click(sender As Object, e As EventArgs) Handles SelectDocButton.Click
        ' Text is empty both when nothing is selected and when the selected entry is an unsaved
        ' document's blank name.
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", , "Select document")
        Else
            HostClosestWall()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Main run: pick the spaces and find the chosen document with a 3D view. Then, inside one
    ''' transaction, build the directions, find the type to place, cast all rays, turn them into
    ''' locations and create one element per location.
    ''' </summary>
    Private Sub HostClosestWall()

        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        LabelProgress.Visible = True
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        Dim SelectedFileName As String = DocumentListBox.SelectedItem
        Dim LinkedDoc As Autodesk.Revit.DB.Document = Nothing
        Dim LinkedView As Autodesk.Revit.DB.View3D = Nothing
        Dim MyGeneralTools As New GeneralTools
        Dim SelectedSpaces As Autodesk.Revit.DB.ElementSet
        If SelectedElements.IsEmpty Then
            SelectedSpaces = MyGeneralTools.GetElementSetFromCategory(MyDoc, Autodesk.Revit.DB.BuiltInCategory.OST_MEPSpaces)
            If SelectedSpaces.IsEmpty Then
                MsgBox("No spaces found in model.  Consider using the space creation tools from this same toolbar.  This program will exit.", , "Space Check")
                ' Leaves before the transaction starts, so the model is untouched.
                Exit Sub
            End If
        Else
            SelectedSpaces = SelectedElements
        End If

        'Find 3D view for linked model.  This partially supports Revit versions before automatic creation of 3D views for linked models.  This should not fail, but is just in case...
        Dim DidNotFindDefaultFlag As Boolean = False
        ' The first open document whose file name equals the selected entry is used.
        For Each tempdoc As Autodesk.Revit.DB.Document In docs 'loop 1 of 5 - get linked doc.
            If System.IO.Path.GetFileName(tempdoc.PathName) = SelectedFileName Then
                LinkedDoc = tempdoc
                Dim C_1 As New Autodesk.Revit.DB.FilteredElementCollector(tempdoc)
                Dim F_1 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Views)
                Dim ViewCollection As ICollection(Of Autodesk.Revit.DB.Element) = C_1.WherePasses(F_1).ToElements
                ' Takes non-template 3D views in collector order and stops at the first whose name
                ' contains "{3D". If none does, the last non-template 3D view seen is used and
                ' DidNotFindDefaultFlag names it in the final message.
                For Each tempview As Autodesk.Revit.DB.Element In ViewCollection 'loop 2 of 5 - get view
                    If TypeOf tempview Is Autodesk.Revit.DB.View3D Then
                        If Not (TryCast(tempview, Autodesk.Revit.DB.View3D)).IsTemplate Then
                            LinkedView = TryCast(tempview, Autodesk.Revit.DB.View3D)
                            If InStr(LinkedView.Name, "{3D") Then
                                Exit For
                            End If
                        End If
                    End If
                Next 'loop 2 of 5
                If LinkedView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & tempdoc.PathName & ".  Create a default 3D view containing '{3D' in its name with all elements visible and try again.", , "Default 3D view missing")
                    Me.Close()
                    ' Closes before the transaction starts, so nothing needs rolling back.
                    Return
                End If
                If InStr(LinkedView.Name, "{3D") < 1 Then
                    DidNotFindDefaultFlag = True
                End If
                Exit For
            End If
        Next 'loop 1 of 5

        ' All rays are cast and all elements created inside this one transaction. It is rolled
        ' back only when no type to place is found.
        Dim MyTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Raytrace Element Creator")
        MyTransaction.Start()

        'Get parameters for creating thethings
        Dim YAxisUp As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisY
        Dim YAxisDown As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisY
        Dim XAxisLeft As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisX
        Dim XAxisRight As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisX
        ' Each checked box fills the spare last slot and grows the array by one, which always
        ' leaves one spare slot at the end. Example: Up and Left checked leave DirectionsIndex 2
        ' and a three-slot array. Directions are fixed model axes: Up +Y, Down -Y, Left -X, Right
        ' +X, Floor -Z, Ceiling +Z.
        Dim Directions(0) As Autodesk.Revit.DB.XYZ
        Dim DirectionsIndex As Integer = 0
        If UpCheckBox.Checked Then
            Directions(DirectionsIndex) = YAxisUp
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If
        If DownCheckBox.Checked Then
            Directions(DirectionsIndex) = YAxisDown
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If
        If LeftCheckBox.Checked Then
            Directions(DirectionsIndex) = XAxisLeft
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If
        If RightCheckBox.Checked Then
            Directions(DirectionsIndex) = XAxisRight
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If
        If Z_DnCheckBox.Checked Then
            Directions(DirectionsIndex) = -Autodesk.Revit.DB.XYZ.BasisZ
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If
        If Z_UpCheckBox.Checked Then
            Directions(DirectionsIndex) = Autodesk.Revit.DB.XYZ.BasisZ
            DirectionsIndex += 1
            ReDim Preserve Directions(DirectionsIndex)
        End If

        ' Drops the spare slot. With no box checked this gives an empty array, and directional
        ' mode then produces no rays.
        ReDim Preserve Directions(DirectionsIndex - 1)

        'Find element type to place.
        Dim SelectedElementSetTypes As New Autodesk.Revit.DB.ElementSet
        SelectedElementSetTypes.Clear()
        ' When no category matches the combo text, GivenCategory is Nothing. Both lookups below
        ' then fall into their Catch blocks, both casts stay Nothing, and the transaction is
        ' rolled back.
        Dim GivenCategory As Autodesk.Revit.DB.Category = GetCategoryFromString(CategoriesComboBox.Text)
        Dim TempFEC As Autodesk.Revit.DB.FilteredElementCollector
        Dim TempElements As ICollection(Of Autodesk.Revit.DB.Element)
        Dim TempElement As Autodesk.Revit.DB.Element

        'Filter elements of correct category but don't filter instances
        Try
            TempFEC = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim CategoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(GivenCategory.Id)
            Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            Dim combinedFilter As New Autodesk.Revit.DB.LogicalAndFilter(CategoryFilter, ClassFilter)
            TempElements = TempFEC.WherePasses(combinedFilter).ToElements()
            For Each TempElement In TempElements
                SelectedElementSetTypes.Insert(TempElement)
            Next
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
        End Try

        'Handle placeholder ducts, placeholder pipes and line styles separately from other items
        Dim TypeElementCast As Autodesk.Revit.DB.FamilySymbol = Nothing
        Dim LinearElementCast As Autodesk.Revit.DB.Element = Nothing
        Dim IsPlaceholder As Boolean = False
        Dim IsLineBasedElement As Boolean = False
        Try
            ' Placeholder duct and pipe categories, and line-style subcategories, have no element
            ' types of their own. The duct types, pipe types or the line's graphics style are used
            ' instead.
            If SelectedElementSetTypes.Size = 0 Then          'Deal with placeholders and line styles
                If GivenCategory.Id.IntegerValue = Autodesk.Revit.DB.BuiltInCategory.OST_PlaceHolderDucts Then
                    IsPlaceholder = True
                    'Get all duct types
                    Try
                        TempFEC = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                        Dim CategoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_DuctCurves)
                        Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                        Dim combinedFilter As New Autodesk.Revit.DB.LogicalAndFilter(CategoryFilter, ClassFilter)
                        TempElements = TempFEC.WherePasses(combinedFilter).ToElements()
                        For Each TempElement In TempElements
                            SelectedElementSetTypes.Insert(TempElement)
                        Next
                    Catch ex As Exception
                        MsgBox("Unable to filter selected category.")
                    End Try
                ElseIf GivenCategory.Id.IntegerValue = Autodesk.Revit.DB.BuiltInCategory.OST_PlaceHolderPipes Then
                    IsPlaceholder = True
                    'Get all pipe types
                    Try
                        TempFEC = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                        Dim CategoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_PipeCurves)
                        Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
                        Dim combinedFilter As New Autodesk.Revit.DB.LogicalAndFilter(CategoryFilter, ClassFilter)
                        TempElements = TempFEC.WherePasses(combinedFilter).ToElements()
                        For Each TempElement In TempElements
                            SelectedElementSetTypes.Insert(TempElement)
                        Next
                    Catch ex As Exception
                        MsgBox("Unable to filter selected category.")
                    End Try
                ElseIf GivenCategory.Parent IsNot Nothing Then
                    If GivenCategory.Parent.Id.IntegerValue = Autodesk.Revit.DB.BuiltInCategory.OST_Lines Then
                        SelectedElementSetTypes.Insert(GetLineStyleByName(MyDoc, GivenCategory.Name))
                        IsLineBasedElement = True
                    End If
                End If
            End If

            'Narrow down to only one target element- either an element type, line style, or input family type (Assumes family type and type name are unique)
            For Each TempElement In SelectedElementSetTypes
                ' Placeholders and line styles take the first element in the set regardless of the
                ' combo text, which is empty for them. Other types must match the "[Family]Type"
                ' text exactly, and the first match wins.
                If IsPlaceholder Then
                    LinearElementCast = TryCast(TempElement, Autodesk.Revit.DB.ElementType)
                    Exit For
                End If
                If IsLineBasedElement Then
                    LinearElementCast = TempElement
                    Exit For
                End If
                Dim TempSymbolCast As Autodesk.Revit.DB.FamilySymbol = TryCast(TempElement, Autodesk.Revit.DB.FamilySymbol)
                If TempSymbolCast IsNot Nothing Then
                    ' FamilySymbol is tried before the wider ElementType cast, so family types end
                    ' up in TypeElementCast and not in LinearElementCast.
                    If "[" & TempSymbolCast.Family.Name & "]" & TempSymbolCast.Name = FamilyTypeComboBox.Text Then
                        TypeElementCast = TempSymbolCast
                        Exit For
                    End If
                End If
                Dim TempTypeCast As Autodesk.Revit.DB.ElementType = TryCast(TempElement, Autodesk.Revit.DB.ElementType)
                If TempTypeCast IsNot Nothing Then
                    If "[" & TempTypeCast.FamilyName & "]" & TempTypeCast.Name = FamilyTypeComboBox.Text Then
                        LinearElementCast = TempTypeCast
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        If TypeElementCast Is Nothing And LinearElementCast Is Nothing Then
            MsgBox("Cannot find the element type listed in the selection box.  Please select the name of an element type in the project.", , "Element Type Missing")
            LabelProgress.Visible = False
            ProgressBar1.Visible = False
            ' Nothing has been created yet, so the rollback only closes the open transaction.
            MyTransaction.RollBack()
        Else

            Dim IsErroneousFlag As Boolean = False
            Dim ErrorMessageCache As String = ""
            Dim TempBooleanResults As Boolean
            'ProgressBar
            LabelProgress.Text = "Step 1 of 2: Calculating Rays in " & SelectedSpaces.Size & " Spaces"

            'Get vector of all raycasts
            Dim ArrayOfRays As PointRayPair()
            If RadioButtonDirection.Checked Then
                ArrayOfRays = GetDirectionRays(SelectedSpaces, Directions, LinkedDoc)
            Else
                ArrayOfRays = GetPerimeterRays(SelectedSpaces, LinkedDoc, MyTransaction, LinkedView, Val(TextBoxDeviceSpacing.Text), 2, 2, Val(TextBoxMinDistanceFromCorners.Text))
            End If

            'Prepare progress bar
            ProgressBar1.Value = 0
            ' The bar advances once per location found, so rays that hit nothing, including a
            ' spare empty slot, leave it short of full.
            ProgressBar1.Maximum = ArrayOfRays.Length
            LabelProgress.Text = "Step 2 of 2: Placing elements based on " & ArrayOfRays.Length & " Rays"

            'Get location info for each raycast
            Dim ArrayOfLocationInfo As New List(Of LocationInformation)
            ' Every ray is cast before the first element is created, so elements placed by this
            ' run never block or host later rays.
            For Each TempRay As PointRayPair In ArrayOfRays
                Dim CurrentLocationInfo As LocationInformation = GetLocationInfoAtAtRayTrace(TempRay, LinkedDoc, LinkedView)
                If CurrentLocationInfo.StartPoint IsNot Nothing Then
                    ArrayOfLocationInfo.Add(CurrentLocationInfo)
                End If
            Next
            Dim ErrorMessage As String = ""
            For Each TempLocationInfo As LocationInformation In ArrayOfLocationInfo
                ProgressBar1.Value = ProgressBar1.Value + 1
                ProgressBar1.Refresh()
                ' Curve-based family types are handed to CreateLinearElementAtLocation, which
                ' places them along a two-point line. Other family types are placed at a point.
                If TypeElementCast IsNot Nothing Then
                    'Create a point-based, line-based, or surface-based element.
                    If TypeElementCast.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.CurveBased Or TypeElementCast.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.CurveBasedDetail Or TypeElementCast.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.CurveDrivenStructural Then
                        TempBooleanResults = CreateLinearElementAtLocation(TempLocationInfo, LinkedDoc, LinkedView, TypeElementCast, IsPlaceholder)
                    Else
                        TempBooleanResults = CreateElementAtLocation(TempLocationInfo, LinkedDoc, LinkedView, TypeElementCast)
                    End If
                ElseIf LinearElementCast IsNot Nothing Then
                    'Create a Duct, Line, Pipe, etc...
                    TempBooleanResults = CreateLinearElementAtLocation(TempLocationInfo, LinkedDoc, LinkedView, LinearElementCast, IsPlaceholder)
                End If
                ' The create functions return True on failure, so the Or latches any failure for
                ' the final message.
                IsErroneousFlag = TempBooleanResults Or IsErroneousFlag
            Next
            If ErrorMessage <> "" Then
                MsgBox(ErrorMessage, , "Type Not Supported")
            End If
            ' The commit comes before the form closes and before the summary messages, so the
            ' created elements stay even if the messages are dismissed.
            MyTransaction.Commit()
            Me.Close()
            If IsErroneousFlag Then
                MsgBox("Finished with errors.  Could not create all elements." & vbCrLf & vbCrLf & "Error Message: " & ErrorMessageCache, , "Finished with Errors")
            Else
                If DidNotFindDefaultFlag Then
                    Dim TempString As String = "Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & UCase("NOTE: Unable to find default 3D view with '{3D' in the name.") & vbCrLf & UCase("USED 3D VIEW '") & LinkedView.Name & "'." & vbCrLf & vbCrLf & UCase("If this tool doesn't work as expected, create a new default 3D view with all elements visible.")
                    MsgBox(TempString, , "Raytrace Element Creator")
                Else
                    MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '" & LinkedView.Name & "' for raytracing.", , "Raytrace Element Creator")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Casts one ray in the view of MyLinkedDoc and turns the nearest accepted hit into a point
    ''' location in host coordinates. The result carries the face reference, the host element, the
    ''' face normal and a placement direction. A result whose StartPoint is Nothing means nothing to
    ''' place, and HostClosestWall drops it.
    ''' </summary>
    Private Function GetLocationInfoAtAtRayTrace(ByVal RayToSend As PointRayPair, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal My3Dview As Autodesk.Revit.DB.View3D) As LocationInformation
        'Given a direction and location, find where the ray hits its closest host and describe that location.
        Dim MyLocationInfo As New LocationInformation
        MyLocationInfo.StartPoint = Nothing

        Dim RayDirection As Autodesk.Revit.DB.XYZ = RayToSend.RayDirection
        Dim RayOrigin As Autodesk.Revit.DB.XYZ = RayToSend.SourcePoint

        ' A default PointRayPair has both fields Nothing and ends here. The ray builders leave
        ' such a spare slot when they produce no rays.
        If RayDirection Is Nothing Or RayOrigin Is Nothing Then
            Return MyLocationInfo
        End If

        'Cast the ray from the point in the given direction
        Dim RayCollisionsCollection As IList
        Try
            Dim tempint As Autodesk.Revit.DB.ReferenceIntersector = New Autodesk.Revit.DB.ReferenceIntersector(My3Dview)
            RayCollisionsCollection = tempint.Find(RayOrigin, RayDirection)  'The issuesd seem to be here with calling ReferenceIntersector.  Not especially different than the FindReferencesWithContextByDirection method.
        Catch ex As Exception
            MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, , "Raytrace Element Creator")
            ' Exit Function returns the default LocationInformation, whose StartPoint is Nothing,
            ' so the ray is skipped after the message.
            Exit Function
        End Try
        If RayCollisionsCollection.Count <= 0 Then
            'No walls found by the search function.  Should probably exit with no points at all.
            Return MyLocationInfo
        End If

        'Typecast the first ReferenceWithContext as the closest result.  Reset and decide

        Dim ReferenceWithContextTemp As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(0), Autodesk.Revit.DB.ReferenceWithContext)
        ' Item 0 only seeds ClosestReference. NearestIntersection and ClosestReference are always
        ' set together in the loop, and without a qualifying hit the function returns before this
        ' reference is used for geometry.
        Dim ClosestReference As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp.GetReference

        'Define the intersection to be near the source point for direction rays at the moment.
        Dim NearestIntersection As Autodesk.Revit.DB.XYZ

        'Find the actual closest element containing walls.
        Dim NearestDistance As Double = 2000  '1000 meters should do
        Dim counter As Integer = 0
        Dim BestMatchHostElement As Autodesk.Revit.DB.Element = Nothing
        ' Distances are in Revit internal feet. Only hits nearer than 2000 can be chosen. Find
        ' returns every hit along the ray, which is why all of them are scanned instead of only
        ' the first.
        For counter = 0 To RayCollisionsCollection.Count - 1

            'Typecast the first ReferenceWithContext as the closest result.  Reset and decide
            Dim ReferenceWithContextTemp2 As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(counter), Autodesk.Revit.DB.ReferenceWithContext)
            Dim ClosestReference2 As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp2.GetReference
            ' The 3D view belongs to MyLinkedDoc, so hit references must be resolved there and not
            ' in MyDoc.
            Dim ClosestElement As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference2.ElementId)
            ' Vertical rays accept only ceilings and floors. Horizontal rays accept only walls, so
            ' doors, furniture and the like are passed through.
            If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Ceilings And ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Floors Then
                    Continue For
                End If
            Else
                If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                    Continue For
                End If
            End If
            Dim currentdistance As Double = 2000 '1000 meters should do
            Dim PointOnElement2 As Autodesk.Revit.DB.XYZ = ClosestReference2.GlobalPoint
            If PointOnElement2 Is Nothing Then
                Continue For
            End If
            If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                ' Vertical rays compare height only. Horizontal rays use the plan distance and
                ' ignore Z. Example: origin (0,0,5) and hit (3,4,9) give 5.
                currentdistance = Math.Abs(RayOrigin.Z - PointOnElement2.Z)
            Else
                currentdistance = Math.Sqrt((RayOrigin.X - PointOnElement2.X) * (RayOrigin.X - PointOnElement2.X) + (RayOrigin.Y - PointOnElement2.Y) * (RayOrigin.Y - PointOnElement2.Y))
            End If
            Dim uvpoint2 As Autodesk.Revit.DB.UV = ClosestReference2.UVPoint
            ' A hit without a UV cannot give a face normal, so it is never chosen.
            If uvpoint2 Is Nothing Then
                Continue For
            End If

            ' The strict comparison keeps the earliest of equally distant hits.
            If currentdistance < NearestDistance Then
                ClosestReference = ClosestReference2
                BestMatchHostElement = MyLinkedDoc.GetElement(ClosestReference.ElementId)
                NearestIntersection = ClosestReference.GlobalPoint
                NearestDistance = currentdistance
            End If
        Next

        'Assign best closest Wall
        Dim tempele As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference)

        'Once a closest element is identified, get its direction, and check if it's perpendicular to the direction vector.
        If NearestIntersection Is Nothing Then
            Return MyLocationInfo
        End If

        'How to handle the linked-model reference here?
        Dim ReferenceGeometry As Autodesk.Revit.DB.GeometryObject = tempele.GetGeometryObjectFromReference(ClosestReference)
        If ReferenceGeometry Is Nothing Then
            MsgBox("Unable to find geometry to analyze for current element:" & tempele.Name, , "Geometry Missing")
            ' As above, the default result with StartPoint Nothing is returned.
            Exit Function
        End If
        Dim ReferenceUV As Autodesk.Revit.DB.UV = ClosestReference.UVPoint
        Dim ReferenceFace As Autodesk.Revit.DB.Face = TryCast(ReferenceGeometry, Autodesk.Revit.DB.Face)
        ' Only a Face can supply a normal at the UV point. Its ComputeDerivatives BasisZ is the
        ' normal at that spot, so curved walls get the local normal.
        If ReferenceFace Is Nothing Then
            Return MyLocationInfo
        End If
        'Obtain normal at the location
        Dim ReferenceFaceNormal As Autodesk.Revit.DB.XYZ = ReferenceFace.ComputeDerivatives(ReferenceUV).BasisZ

        'This section corrects the orientation of the face away from the forward direction vector if the element is not directly under the target.
        If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
            '*** SPECIAL NOTE: FOR FLAT PANELS NOT POSITIONED ALONG THE X-Y AXIS, EDGE DISTORTION EFFECTS WILL POSSIBLY LEAD TO UNEXPECTED AND UNDESIRED ALIGNMENT.  
            'This is possible to fix by placing all elements found parallel to the ray trace and finding collisions.  It can calculate the local average between any two repeating walls.
        Else
            'Calculate the angle between the background component and the vector and if it's > 90 degrees, then flip the vector direction.
            Dim AngleBetweenRayDirectionAndNormal As Double = Math.Abs(Math.Atan2(-RayDirection.Y, -RayDirection.X) - Math.Atan2(ReferenceFaceNormal.Y, ReferenceFaceNormal.X))
            ' Compares the plan angle of the reversed ray with that of the normal, folded into 0
            ' to π. Over 90° means the normal faces away from the ray origin, so it is flipped to
            ' face back into the room. Example: ray (1,0,0) and normal (1,0,0) give π - 0 = π,
            ' which is over π/2, so the normal becomes (-1,0,0).
            If AngleBetweenRayDirectionAndNormal > Math.PI Then
                AngleBetweenRayDirectionAndNormal = Math.Abs(AngleBetweenRayDirectionAndNormal - 2 * Math.PI)
            End If
            If AngleBetweenRayDirectionAndNormal > Math.PI / 2 Then
                ReferenceFaceNormal = -ReferenceFaceNormal
            End If
        End If

        'Initial perpendicular.  This should never change unless it is the plan view.
        Dim InitialPerp1 As New Autodesk.Revit.DB.XYZ(-ReferenceFaceNormal.Y, ReferenceFaceNormal.X, ReferenceFaceNormal.Z)
        Dim InitialPerp2 As New Autodesk.Revit.DB.XYZ(ReferenceFaceNormal.Y, -ReferenceFaceNormal.X, ReferenceFaceNormal.Z)

        'Determine if the direction and face normal are vertical.  If so, then revert the perpendicular to the XY plane given the orientation of the face.
        Dim MyPerpendicular As Autodesk.Revit.DB.XYZ
        If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
            'Calculate where the perpendicular line is and add the location info here.
            Dim MyOffsetDistance As Double
            Try
                ' For a floor or ceiling hit this expression reduces to -Nx - Ny²/Nz, where N is
                ' the face normal, and the hit point cancels out. A level face with normal (0,0,1)
                ' gives 0, so MyPerpendicular becomes (1,0,0) and the horizontal offset runs along
                ' +X. A normal of (0,0,-1) gives (-1,0,0).
                MyOffsetDistance = (ReferenceFaceNormal.X * NearestIntersection.X + ReferenceFaceNormal.Y * NearestIntersection.Y + ReferenceFaceNormal.Z * NearestIntersection.Z - ReferenceFaceNormal.X * (NearestIntersection.X + ReferenceFaceNormal.Z) - ReferenceFaceNormal.Y * (NearestIntersection.Y + ReferenceFaceNormal.Y)) / (ReferenceFaceNormal.Z) - NearestIntersection.Z
            Catch 'If the normal vector has a Z component of 0, then go in the X direction...
                MyOffsetDistance = ReferenceFaceNormal.X
            End Try
            MyPerpendicular = New Autodesk.Revit.DB.XYZ(ReferenceFaceNormal.Z, ReferenceFaceNormal.Y, MyOffsetDistance)
        Else
            ' For horizontal rays the perpendicular is the normal turned 90° counterclockwise in
            ' plan, with Z kept. A wall normal of (-1,0,0) gives (0,-1,0), a direction along the
            ' face used both for the offset and as the placement reference direction.
            MyPerpendicular = InitialPerp1
        End If

        Try
            ' HorizOffsetBox is read in feet along MyPerpendicular and moves only X and Y.
            ' Example: an offset of 2 with perpendicular (0,-1,0) moves the point 2 ft toward -Y.
            ' Text that CDbl cannot read leaves the point at the raw hit.
            Dim TempOffsetVector As Autodesk.Revit.DB.XYZ = CDbl(HorizOffsetBox.Text) * MyPerpendicular
            NearestIntersection = New Autodesk.Revit.DB.XYZ(NearestIntersection.X + TempOffsetVector.X, NearestIntersection.Y + TempOffsetVector.Y, NearestIntersection.Z)
        Catch ex As Exception
            'Offset according to the direction of the wall normal
        End Try

        'Sanity check: If the perimeter trace is ripping on doors or other elements in the wall alignment, then delete the point.  Likely an issue with this is when a point is placed too close to the plank of a flat panel, causing a reversal of the face normal.
        If RayToSend.IsPerimeterTrace Then
            ' Subtracting the same offset recovers the raw hit, which is compared with the
            ' boundary point the ray was aimed at. A distance over 0.5 ft means the ray stopped on
            ' something other than that stretch of wall, and the location is dropped.
            Dim TempOffsetVector As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
            Try
                TempOffsetVector = CDbl(HorizOffsetBox.Text) * MyPerpendicular
            Catch ex As Exception
                'Unreadable text did not move the point above, so nothing is taken back
            End Try
            Dim AdjustedOriginPoint As New Autodesk.Revit.DB.XYZ(NearestIntersection.X - TempOffsetVector.X, NearestIntersection.Y - TempOffsetVector.Y, NearestIntersection.Z)
            Dim DistanceFromWallAndVerticalElementCentrally As Double = RayToSend.BoundaryPoint.DistanceTo(AdjustedOriginPoint)
            If DistanceFromWallAndVerticalElementCentrally > 0.5 Then
                Return MyLocationInfo
            End If
        End If

        'Move the geometry reference to the correct position.
        Try
            ' Same-model detection relies on equal PathName. For a link, the link instance origin
            ' is added so the point moves from link coordinates to host coordinates by
            ' translation.
            If MyDoc.PathName = MyLinkedDoc.PathName Then
                'Same model: no link offset is needed
            Else
                'Revise point by adding offset back to original model.  Make sure to do so with the starting and not the bounding box location points.
                Dim OffsetVector As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(MyLinkedDoc)
                Dim OffsetX As Double = OffsetVector.X  'newly created lines seem to rest on the document origin.
                Dim OffsetY As Double = OffsetVector.Y
                Dim OffsetZ As Double = OffsetVector.Z
                NearestIntersection = New Autodesk.Revit.DB.XYZ(NearestIntersection.X + OffsetX, NearestIntersection.Y + OffsetY, NearestIntersection.Z + OffsetZ)
            End If

            'Add location information to the current location to allow the host to be searched and element to be placed.
            MyLocationInfo.StartPoint = NearestIntersection
            ' EndPoint and CurvePointsList stay Nothing. CreateLinearElementAtLocation then builds
            ' the second point from SourceVectorDirection.
            MyLocationInfo.EndPoint = Nothing
            MyLocationInfo.CurvePointsList = Nothing
            MyLocationInfo.LocationType = "Point"
            MyLocationInfo.SourceReference = ClosestReference
            MyLocationInfo.SourceVectorDirection = MyPerpendicular
            MyLocationInfo.SourceHostElement = BestMatchHostElement
            MyLocationInfo.NormalAtUV = ReferenceFaceNormal
            ' CurrentLevel comes from the space the ray started in. It is required by the
            ' temporary wall and by every MEP, wall and framing creation call.
            MyLocationInfo.CurrentLevel = RayToSend.SpaceUsed.Level
        Catch ex As Exception
            Dim sd As String = ""
        End Try

        'Return location information;
        Return MyLocationInfo
    End Function

    ''' <summary>
    ''' Reads a point for any element. It uses the location point, otherwise the location curve's
    ''' ends, otherwise the origin (0,0,0). Viewports, tags and wires then override this. Level,
    ''' tangent, host and reference fields are always cleared, so these locations carry geometry
    ''' only.
    ''' </summary>
    Private Function GetLocationInfoFromElement(ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal currentElement As Autodesk.Revit.DB.Element, ByVal UnitsDoc As Autodesk.Revit.DB.Document) As LocationInformation
        Dim MyGeneralTools As New GeneralTools
        Dim MyLocationInfo As New LocationInformation
        MyLocationInfo.CurvePointsList = New List(Of Autodesk.Revit.DB.XYZ)

        'Determine location of element
        Dim LocationPointCast As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
        If LocationPointCast Is Nothing Then
            Dim LocationCurveCast As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
            ' The result of EditLocationInfoFromCurve must be assigned back, because
            ' LocationInformation is a structure passed by value.
            If LocationCurveCast Is Nothing Then
                'Nothing else to try...
                MyLocationInfo.StartPoint = New Autodesk.Revit.DB.XYZ(0, 0, 0)
            Else
                'Read the location based on the current curve type
                MyLocationInfo = EditLocationInfoFromCurve(MyLocationInfo, LocationCurveCast.Curve, MyGeneralTools, UnitsDoc)
            End If
        Else
            MyLocationInfo.StartPoint = New Autodesk.Revit.DB.XYZ(LocationPointCast.Point.X, LocationPointCast.Point.Y, LocationPointCast.Point.Z)
        End If

        'Carve out a specific case for viewports/rasters
        Dim TempViewportCast As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)
        ' For a viewport on a sheet, the point is its position on that sheet.
        If TempViewportCast Is Nothing Then
            'Do nothing
        Else
            Dim TempViewSheet As Autodesk.Revit.DB.ViewSheet = MyGeneralTools.GetViewSheetFromViewport(TempViewportCast, MyDoc)
            If TempViewSheet Is Nothing Then
                'Do nothing
            Else
                Dim ViewPointLocation As Autodesk.Revit.DB.XYZ = MyGeneralTools.GetViewPositionOnSheet(currentElement, TempViewSheet, False, MyDoc)
                MyLocationInfo.StartPoint = ViewPointLocation
            End If
        End If

        'Use the tag head position for tags
        Dim TempTagCast As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
        ' For a tag, the tag head position replaces the element location.
        If TempTagCast IsNot Nothing Then
            MyLocationInfo.StartPoint = TempTagCast.TagHeadPosition
        End If

        'Deal with wire elements as both locations are only one vertex (leading to doublets in the matrix)
        Dim TempWireCast As Autodesk.Revit.DB.Electrical.Wire = TryCast(currentElement, Autodesk.Revit.DB.Electrical.Wire)
        If TempWireCast IsNot Nothing Then
            MyLocationInfo.CurvePointsList.Clear()
            ' A wire's vertices replace the point list. StartPoint and EndPoint are left as read
            ' above.
            For I As Integer = 0 To TempWireCast.NumberOfVertices - 1
                MyLocationInfo.CurvePointsList.Add(TempWireCast.GetVertex(I))
            Next
        End If

        'Convert units 
        If UnitsDoc IsNot Nothing Then
            ' Units are converted with UnitsDoc, falling back to MyDoc when no units document is
            ' given.
            If MyLocationInfo.StartPoint IsNot Nothing Then MyLocationInfo.StartPoint = New Autodesk.Revit.DB.XYZ(MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.X, UnitsDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.Y, UnitsDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.Z, UnitsDoc))
            If MyLocationInfo.EndPoint IsNot Nothing Then MyLocationInfo.EndPoint = New Autodesk.Revit.DB.XYZ(MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.X, UnitsDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.Y, UnitsDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.Z, UnitsDoc))
        Else
            If MyLocationInfo.StartPoint IsNot Nothing Then MyLocationInfo.StartPoint = New Autodesk.Revit.DB.XYZ(MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.X, MyDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.Y, MyDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.StartPoint.Z, MyDoc))
            If MyLocationInfo.EndPoint IsNot Nothing Then MyLocationInfo.EndPoint = New Autodesk.Revit.DB.XYZ(MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.X, MyDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.Y, MyDoc), MyGeneralTools.ConvertFeetToProjectUnits(MyLocationInfo.EndPoint.Z, MyDoc))
        End If

        'Clear level, tangent and host information
        MyLocationInfo.CurrentLevel = Nothing
        ' These locations have no level. Any creation call that needs CurrentLevel cannot use
        ' them.
        MyLocationInfo.StartTangent = Nothing
        MyLocationInfo.EndTangent = Nothing
        MyLocationInfo.NormalAtUV = Nothing
        MyLocationInfo.SourceHostElement = Nothing
        MyLocationInfo.SourceReference = Nothing
        MyLocationInfo.SourceVectorDirection = Nothing
        Return MyLocationInfo

    End Function

    ''' <summary>
    ''' Fills type, end points and, for arcs and ellipses, center, radii and length from a curve,
    ''' and returns the edited copy. Points go through ConvertFeetToProjectUnits. Radius and Length
    ''' are stored as unconverted text.
    ''' </summary>
    Private Function EditLocationInfoFromCurve(ByVal MyLocationInfoToSend As LocationInformation, ByVal geoCurve As Autodesk.Revit.DB.Curve, ByVal MyGeneralTools As GeneralTools, ByVal UnitsDoc As Autodesk.Revit.DB.Document) As LocationInformation

        If TypeOf geoCurve Is Autodesk.Revit.DB.Line Then
            'Read the end points of the line.
            Dim LineToAdd As Autodesk.Revit.DB.Line
            Dim LineType As String = ""
            Dim LineXYZ1X As String = ""
            Dim LineXYZ1Y As String = ""
            Dim LineXYZ1Z As String = ""
            Dim LineXYZ2X As String = ""
            Dim LineXYZ2Y As String = ""
            Dim LineXYZ2Z As String = ""
            Dim ArcXYZ1X As String = ""
            Dim ArcXYZ1Y As String = ""
            Dim ArcXYZ1Z As String = ""
            Dim ArcXYZ2X As String = ""
            Dim ArcXYZ2Y As String = ""
            Dim ArcXYZ2Z As String = ""
            Dim CircleXYZ2X As String = ""
            Dim CircleXYZ2Y As String = ""
            Dim CircleXYZ2Z As String = ""
            Dim ArcCenterX As String = ""
            Dim ArcCenterY As String = ""
            Dim ArcCenterZ As String = ""
            Dim ArcRadius As String = ""
            Dim ArcLength As String = ""
            Dim StringBuilder As String = ""

            LineToAdd = TryCast(geoCurve, Autodesk.Revit.DB.Line)
            LineType = "LINE"
            Try
                LineXYZ1X = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(0).X, UnitsDoc)
                LineXYZ1Y = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(0).Y, UnitsDoc)
                LineXYZ1Z = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(0).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try
            Try
                LineXYZ2X = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(1).X, UnitsDoc)
                LineXYZ2Y = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(1).Y, UnitsDoc)
                LineXYZ2Z = MyGeneralTools.ConvertFeetToProjectUnits(LineToAdd.GetEndPoint(1).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try

            MyLocationInfoToSend.LocationType = LineType
            MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(LineXYZ1X, LineXYZ1Y, LineXYZ1Z)
            MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(LineXYZ2X, LineXYZ2Y, LineXYZ2Z)

        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.Arc Then
            'Read the end points, center, radius and length of the arc.
            Dim ArcToAdd As Autodesk.Revit.DB.Arc
            Dim LineType As String = ""
            Dim LineXYZ1X As String = ""
            Dim LineXYZ1Y As String = ""
            Dim LineXYZ1Z As String = ""
            Dim LineXYZ2X As String = ""
            Dim LineXYZ2Y As String = ""
            Dim LineXYZ2Z As String = ""
            Dim ArcXYZ1X As String = ""
            Dim ArcXYZ1Y As String = ""
            Dim ArcXYZ1Z As String = ""
            Dim ArcXYZ2X As String = ""
            Dim ArcXYZ2Y As String = ""
            Dim ArcXYZ2Z As String = ""
            Dim CircleXYZ2X As String = ""
            Dim CircleXYZ2Y As String = ""
            Dim CircleXYZ2Z As String = ""
            Dim ArcCenterX As String = ""
            Dim ArcCenterY As String = ""
            Dim ArcCenterZ As String = ""
            Dim ArcRadius As String = ""
            Dim ArcLength As String = ""

            ArcToAdd = TryCast(geoCurve, Autodesk.Revit.DB.Arc)
            If ArcToAdd.IsBound Then
                LineType = "ARC"

                Try
                    ArcXYZ1X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).X, UnitsDoc)
                    ArcXYZ1Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Y, UnitsDoc)
                    ArcXYZ1Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
                Try
                    ArcXYZ2X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).X, UnitsDoc)
                    ArcXYZ2Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Y, UnitsDoc)
                    ArcXYZ2Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
                Try
                    ArcCenterX = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.X, UnitsDoc)
                    ArcCenterY = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Y, UnitsDoc)
                    ArcCenterZ = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
            Else
                LineType = "CIRCLE"
                Try
                    ArcCenterX = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.X, UnitsDoc)
                    ArcCenterY = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Y, UnitsDoc)
                    ArcCenterZ = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
            End If
            Try
                ' The radius is kept in internal units as text, unlike the converted points above.
                ArcRadius = ArcToAdd.Radius.ToString
            Catch ex As Exception
                'Nothing
            End Try
            Try
                ArcLength = ArcToAdd.Length.ToString
            Catch ex As Exception
                'Nothing
            End Try


            MyLocationInfoToSend.LocationType = LineType
            MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ1X, ArcXYZ1Y, ArcXYZ1Z)
            MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ2X, ArcXYZ2Y, ArcXYZ2Z)
            MyLocationInfoToSend.CenterPoint = New Autodesk.Revit.DB.XYZ(ArcCenterX, ArcCenterY, ArcCenterZ)
            MyLocationInfoToSend.Radius = ArcRadius
            MyLocationInfoToSend.Length = ArcLength

        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.Ellipse Then

            'Read the end points, center, radii and length of the ellipse.
            Dim ArcToAdd As Autodesk.Revit.DB.Ellipse
            Dim LineType As String = ""
            Dim LineXYZ1X As String = ""
            Dim LineXYZ1Y As String = ""
            Dim LineXYZ1Z As String = ""
            Dim LineXYZ2X As String = ""
            Dim LineXYZ2Y As String = ""
            Dim LineXYZ2Z As String = ""
            Dim ArcXYZ1X As String = ""
            Dim ArcXYZ1Y As String = ""
            Dim ArcXYZ1Z As String = ""
            Dim ArcXYZ2X As String = ""
            Dim ArcXYZ2Y As String = ""
            Dim ArcXYZ2Z As String = ""
            Dim CircleXYZ2X As String = ""
            Dim CircleXYZ2Y As String = ""
            Dim CircleXYZ2Z As String = ""
            Dim ArcCenterX As String = ""
            Dim ArcCenterY As String = ""
            Dim ArcCenterZ As String = ""
            Dim ArcRadiusX As String = ""
            Dim ArcRadiusY As String = ""
            Dim ArcLength As String = ""

            ArcToAdd = TryCast(geoCurve, Autodesk.Revit.DB.Ellipse)
            If ArcToAdd.IsBound Then
                LineType = "ELLIPTICAL ARC"
                Try
                    ArcXYZ1X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).X, UnitsDoc)
                    ArcXYZ1Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Y, UnitsDoc)
                    ArcXYZ1Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
                Try
                    ArcXYZ2X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).X, UnitsDoc)
                    ArcXYZ2Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Y, UnitsDoc)
                    ArcXYZ2Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
                Try
                    ArcCenterX = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.X, UnitsDoc)
                    ArcCenterY = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Y, UnitsDoc)
                    ArcCenterZ = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
            Else
                LineType = "ELLIPSE"
                Try
                    ArcCenterX = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.X, UnitsDoc)
                    ArcCenterY = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Y, UnitsDoc)
                    ArcCenterZ = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.Center.Z, UnitsDoc)
                Catch ex As Exception
                    'Nothing
                End Try
            End If
            Try
                ArcLength = ArcToAdd.Length.ToString
            Catch ex As Exception
                'Nothing
            End Try
            Try
                ArcRadiusX = ArcToAdd.RadiusX.ToString
            Catch ex As Exception
                'Nothing
            End Try
            Try
                ArcRadiusY = ArcToAdd.RadiusY.ToString
            Catch ex As Exception
                'Nothing
            End Try


            MyLocationInfoToSend.LocationType = LineType
            MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ1X, ArcXYZ1Y, ArcXYZ1Z)
            MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ2X, ArcXYZ2Y, ArcXYZ2Z)
            MyLocationInfoToSend.CenterPoint = New Autodesk.Revit.DB.XYZ(ArcCenterX, ArcCenterY, ArcCenterZ)
            MyLocationInfoToSend.RadiusX = ArcRadiusX
            MyLocationInfoToSend.RadiusY = ArcRadiusY
            MyLocationInfoToSend.Length = ArcLength

        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.NurbSpline Then

            Dim ArcToAdd As Autodesk.Revit.DB.NurbSpline
            Dim LineType As String = ""
            Dim LineXYZ1X As String = ""
            Dim LineXYZ1Y As String = ""
            Dim LineXYZ1Z As String = ""
            Dim LineXYZ2X As String = ""
            Dim LineXYZ2Y As String = ""
            Dim LineXYZ2Z As String = ""
            Dim ArcXYZ1X As String = ""
            Dim ArcXYZ1Y As String = ""
            Dim ArcXYZ1Z As String = ""
            Dim ArcXYZ2X As String = ""
            Dim ArcXYZ2Y As String = ""
            Dim ArcXYZ2Z As String = ""
            Dim CircleXYZ2X As String = ""
            Dim CircleXYZ2Y As String = ""
            Dim CircleXYZ2Z As String = ""
            Dim ArcCenterX As String = ""
            Dim ArcCenterY As String = ""
            Dim ArcCenterZ As String = ""

            ArcToAdd = TryCast(geoCurve, Autodesk.Revit.DB.NurbSpline)
            LineType = "NURB SPLINE (endpoints)"
            Try
                ArcXYZ1X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).X, UnitsDoc)
                ArcXYZ1Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Y, UnitsDoc)
                ArcXYZ1Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try
            Try
                ArcXYZ2X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).X, UnitsDoc)
                ArcXYZ2Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Y, UnitsDoc)
                ArcXYZ2Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try

            MyLocationInfoToSend.LocationType = LineType
            MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ1X, ArcXYZ1Y, ArcXYZ1Z)
            MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ2X, ArcXYZ2Y, ArcXYZ2Z)

        ElseIf TypeOf geoCurve Is Autodesk.Revit.DB.HermiteSpline Then

            Dim ArcToAdd As Autodesk.Revit.DB.HermiteSpline
            Dim LineType As String = ""
            Dim LineXYZ1X As String = ""
            Dim LineXYZ1Y As String = ""
            Dim LineXYZ1Z As String = ""
            Dim LineXYZ2X As String = ""
            Dim LineXYZ2Y As String = ""
            Dim LineXYZ2Z As String = ""
            Dim ArcXYZ1X As String = ""
            Dim ArcXYZ1Y As String = ""
            Dim ArcXYZ1Z As String = ""
            Dim ArcXYZ2X As String = ""
            Dim ArcXYZ2Y As String = ""
            Dim ArcXYZ2Z As String = ""
            Dim CircleXYZ2X As String = ""
            Dim CircleXYZ2Y As String = ""
            Dim CircleXYZ2Z As String = ""
            Dim ArcCenterX As String = ""
            Dim ArcCenterY As String = ""
            Dim ArcCenterZ As String = ""

            ArcToAdd = TryCast(geoCurve, Autodesk.Revit.DB.HermiteSpline)
            LineType = "HERMITE SPLINE (endpoints)"
            Try
                ArcXYZ1X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).X, UnitsDoc)
                ArcXYZ1Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Y, UnitsDoc)
                ArcXYZ1Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(0).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try
            Try
                ArcXYZ2X = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).X, UnitsDoc)
                ArcXYZ2Y = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Y, UnitsDoc)
                ArcXYZ2Z = MyGeneralTools.ConvertFeetToProjectUnits(ArcToAdd.GetEndPoint(1).Z, UnitsDoc)
            Catch ex As Exception
                'Nothing
            End Try


            MyLocationInfoToSend.LocationType = LineType
            MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ1X, ArcXYZ1Y, ArcXYZ1Z)
            MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(ArcXYZ2X, ArcXYZ2Y, ArcXYZ2Z)
        Else
            'No other elements currently get handled
        End If
        Return MyLocationInfoToSend

    End Function

    ''' <summary>
    ''' Places one instance of a point, face or host based family at a ray-trace location. Returns
    ''' True when placement failed and False on success, matching the Or in HostClosestWall.
    ''' WorkPlaneBased symbols go on the hit face with SourceVectorDirection as reference direction.
    ''' OneLevelBasedHosted symbols use the hit element as host. Anything else is placed free and
    ''' non-structural.
    ''' </summary>
    Private Function CreateElementAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal MyFamilySymbol As Autodesk.Revit.DB.FamilySymbol) As Boolean
        Try

            ' Same document is detected by equal PathName. A linked model's faces cannot take the
            ' reference directly, hence the temporary wall in the Else branch.
            If MyDoc.PathName = MyLinkedDoc.PathName Then
                'If in the same model.
                Dim TempFamilyInstance As Autodesk.Revit.DB.FamilyInstance

                Try
                    ' Revit will not place an inactive FamilySymbol. Regenerate makes the
                    ' activation take effect before the instance is created.
                    If Not MyFamilySymbol.IsActive Then
                        MyFamilySymbol.Activate()
                        MyDoc.Regenerate()
                    End If
                    If MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.WorkPlaneBased Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo.SourceReference, CurrentLocationInfo.StartPoint, CurrentLocationInfo.SourceVectorDirection, MyFamilySymbol)
                    ElseIf MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.OneLevelBasedHosted Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo.StartPoint, MyFamilySymbol, CurrentLocationInfo.SourceHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtLocation = True
                        End If
                    Else
                        'Set the family instance to non-structural.  Otherwise fall back.  Place a hosted family here by: 
                        Dim tempstructtype As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo.StartPoint, MyFamilySymbol, tempstructtype)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtLocation = True
                        End If
                    End If
                Catch ex As Exception
                    CreateElementAtLocation = True
                End Try

            Else
                'If a link, create a wall, place a hosted family, then delete the wall object, leaving the location internally but name of correct item.
                Dim MyFarPoint As Autodesk.Revit.DB.XYZ = CurrentLocationInfo.StartPoint - CurrentLocationInfo.SourceVectorDirection
                ' A linked face is hosted through a temporary wall drawn from StartPoint minus
                ' SourceVectorDirection to StartPoint plus it. The wall is centred on the point
                ' and twice that vector's length.
                Dim MyNearPoint As Autodesk.Revit.DB.XYZ = CurrentLocationInfo.StartPoint + CurrentLocationInfo.SourceVectorDirection
                Dim app As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
                Dim MyLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(MyFarPoint, MyNearPoint)
                Dim MyCurve As Autodesk.Revit.DB.Curve = MyLine
                Dim TempWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(MyDoc, MyCurve, CurrentLocationInfo.CurrentLevel.Id, False)

                'Move as necessary!  I will need to find the width of the wall though to see where the correct face/vertex is.
                'Revision: Found wall width in feet by: TempWall.Width).
                Dim TempVectorDirection As Autodesk.Revit.DB.XYZ = -CurrentLocationInfo.NormalAtUV * TempWall.Width / 2
                ' Moving by minus the normal times half the width puts the wall's room-side face
                ' through StartPoint. Example: width 0.5 and NormalAtUV (-1,0,0) move the wall
                ' 0.25 ft toward +X, into the linked wall's body.
                TempWall.Location.Move(TempVectorDirection)
                'Next, we need to get the current face that the element is closest to in order to properly place the door/window.  
                Dim geomOptions As Autodesk.Revit.DB.Options = MyApp.Application.Create.NewGeometryOptions()
                ' Face references are filled only when ComputeReferences is True. The work-plane
                ' placement below needs Face.Reference.
                geomOptions.ComputeReferences = True
                Dim NewElementFaceForHostInsertion As Autodesk.Revit.DB.Face = GetClosestFace(TempWall, CurrentLocationInfo.StartPoint, CurrentLocationInfo.NormalAtUV, geomOptions)

                'Next, we need to place the window or door on that reference in the temporary wall object.
                Dim TempFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                ' Placement errors are caught here, so the temporary wall is deleted below whether
                ' or not placement worked.
                Try

                    If Not MyFamilySymbol.IsActive Then
                        MyFamilySymbol.Activate()
                        MyDoc.Regenerate()
                    End If
                    If MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.WorkPlaneBased Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NewElementFaceForHostInsertion.Reference, CurrentLocationInfo.StartPoint, CurrentLocationInfo.SourceVectorDirection, MyFamilySymbol)
                    ElseIf MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.OneLevelBasedHosted Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo.StartPoint, MyFamilySymbol, CurrentLocationInfo.SourceHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtLocation = True
                        End If
                    Else
                        'Set the family instance to non-structural.  Otherwise fall back.  Place a hosted family here by: 
                        Dim tempstructtype As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo.StartPoint, MyFamilySymbol, tempstructtype)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtLocation = True
                        End If
                    End If

                Catch ex As Exception
                    CreateElementAtLocation = True
                End Try

                'Before exiting, delete the created wall without a simulation.
                MyDoc.Delete(TempWall.Id)

            End If

        Catch ex As Exception
            CreateElementAtLocation = True
        End Try
        Return CreateElementAtLocation
    End Function

    Private Function GetLineStyleByName(ByVal MyDoc As Autodesk.Revit.DB.Document, ByVal Stylename As String) As Autodesk.Revit.DB.GraphicsStyle
        'Find an element in the project and get its graphics style by the name

        Dim LineCateg As Autodesk.Revit.DB.Category = MyDoc.Settings.Categories(Autodesk.Revit.DB.BuiltInCategory.OST_Lines)
        Dim subcat As Autodesk.Revit.DB.Category = Nothing
        Dim tempsty As Autodesk.Revit.DB.Category
        ' Falls back to the projection style of the last subcategory enumerated when no name
        ' matches. Returns Nothing if Lines has no subcategories.
        For Each tempsty In LineCateg.SubCategories
            subcat = tempsty
            If tempsty.Name = Stylename Then
                Return tempsty.GetGraphicsStyle(Autodesk.Revit.DB.GraphicsStyleType.Projection)
            End If
        Next
        Try
            GetLineStyleByName = subcat.GetGraphicsStyle(Autodesk.Revit.DB.GraphicsStyleType.Projection)
        Catch ex As Exception
            Dim StringBuilder As String = ""
        End Try

    End Function

    ''' <summary>
    ''' Creates one curve-driven element between two points, chosen by the runtime type of
    ''' MyTypeElement. The choices are detail line, wire, cable tray, duct, flex duct, flex pipe,
    ''' pipe, conduit, wall, curve-based family and railing. Returns True on failure. A type that
    ''' matches no branch creates nothing and returns False.
    ''' </summary>
    Private Function CreateLinearElementAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal MyTypeElement As Autodesk.Revit.DB.Element, ByVal IsAPlaceholder As Boolean) As Boolean
        Dim ErrorMessage As String = ""
        CreateLinearElementAtLocation = False
        Try
            'Verify or update the start and end points of a wire element.
            Dim MyP1 As Autodesk.Revit.DB.XYZ = CurrentLocationInfo.StartPoint
            Dim MyP2 As Autodesk.Revit.DB.XYZ
            ' Ray-trace locations have no EndPoint, so the element runs 3 units along
            ' SourceVectorDirection. Example: start (10,5,0) and direction (0,-1,0) give (10,2,0).
            ' Without a direction it runs 3 ft toward +Y.
            If CurrentLocationInfo.EndPoint IsNot Nothing Then
                MyP2 = CurrentLocationInfo.EndPoint
            Else
                If CurrentLocationInfo.SourceVectorDirection IsNot Nothing Then
                    MyP2 = CurrentLocationInfo.StartPoint + 3 * CurrentLocationInfo.SourceVectorDirection
                Else
                    MyP2 = CurrentLocationInfo.StartPoint + New Autodesk.Revit.DB.XYZ(0, 3, 0)
                End If
            End If

            'Make a wall-curve line in the middle of the element geometry 
            Dim app As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
            ' Line.CreateBound throws when the two points are too close together. The outer Catch
            ' reports that as a failure.
            Dim MyLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(MyP1, MyP2)
            Dim MyCurve As Autodesk.Revit.DB.Curve = MyLine

            'If the curvepoints list is empty, then fill with the center line points
            If CurrentLocationInfo.CurvePointsList Is Nothing Then
                ' CurrentLocationInfo is a ByVal copy, so filling its point list here does not
                ' change the caller's value.
                CurrentLocationInfo.CurvePointsList = New List(Of Autodesk.Revit.DB.XYZ)
                CurrentLocationInfo.CurvePointsList.Add(MyP1)
                CurrentLocationInfo.CurvePointsList.Add(MyP2)
            End If
            'Equalize start and end tangents if there is only one curve point.
            If CurrentLocationInfo.StartTangent Is Nothing Then
                ' With only P1 and P2 in the list, both tangents become P2 - P1. With a single
                ' point, both are zero vectors.
                If CurrentLocationInfo.CurvePointsList.Count > 1 Then
                    CurrentLocationInfo.StartTangent = CurrentLocationInfo.CurvePointsList(1) - CurrentLocationInfo.CurvePointsList(0)
                Else
                    CurrentLocationInfo.StartTangent = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                End If
            End If
            If CurrentLocationInfo.EndTangent Is Nothing Then
                If CurrentLocationInfo.CurvePointsList.Count > 1 Then
                    CurrentLocationInfo.EndTangent = -(CurrentLocationInfo.CurvePointsList(CurrentLocationInfo.CurvePointsList.Count - 2) - CurrentLocationInfo.CurvePointsList(CurrentLocationInfo.CurvePointsList.Count - 1))
                Else
                    CurrentLocationInfo.EndTangent = New Autodesk.Revit.DB.XYZ(0, 0, 0)
                End If
            End If


            'Create detail curves with a line style
            Dim linestyletocreate As Autodesk.Revit.DB.GraphicsStyle = TryCast(MyTypeElement, Autodesk.Revit.DB.GraphicsStyle)
            ' Detail curves are drawn in the active view. A view that does not accept detail lines
            ' makes the call throw, and the Catch reports failure.
            If linestyletocreate IsNot Nothing Then
                Try
                    'Case to deal with where purlins are too small.  This doesn't work for very short purlins.  
                    Dim mylinetocreate As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(MyP1, MyP2)
                    Dim mycurvetocreate As Autodesk.Revit.DB.Curve = mylinetocreate
                    Dim TempNewElement As Autodesk.Revit.DB.CurveElement = MyDoc.Create.NewDetailCurve(MyDoc.ActiveView, mylinetocreate)
                    TempNewElement.LineStyle = linestyletocreate
                Catch ex As Exception
                    CreateLinearElementAtLocation = True
                    If ex.Message.Contains("too small") Then
                    Else
                    End If
                End Try
                Return CreateLinearElementAtLocation
            End If

            'Create wires with a line-based system
            Dim WireTypeCast As Autodesk.Revit.DB.Electrical.WireType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.WireType)
            If WireTypeCast IsNot Nothing Then
                ' The wire is created in the active view through every point in CurvePointsList,
                ' with no connectors at either end.
                Dim TempWire As Autodesk.Revit.DB.Electrical.Wire = Autodesk.Revit.DB.Electrical.Wire.Create(MyDoc, WireTypeCast.Id, MyDoc.ActiveView.Id, Autodesk.Revit.DB.Electrical.WiringType.Arc, CurrentLocationInfo.CurvePointsList, Nothing, Nothing)
                Return CreateLinearElementAtLocation
            End If

            'Create cable trays
            Dim CableTrayType As Autodesk.Revit.DB.Electrical.CableTrayType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.CableTrayType)
            If CableTrayType IsNot Nothing Then
                'Create a cable tray between the two location points (All have a level)
                Dim MyCableTray As Autodesk.Revit.DB.Electrical.CableTray = Autodesk.Revit.DB.Electrical.CableTray.Create(MyDoc, CableTrayType.Id, MyP1, MyP2, CurrentLocationInfo.CurrentLevel.Id)
                Return CreateLinearElementAtLocation
            End If

            'Create ducts
            Dim DuctCast As Autodesk.Revit.DB.Mechanical.DuctType = TryCast(MyTypeElement, Autodesk.Revit.DB.Mechanical.DuctType)
            If DuctCast IsNot Nothing Then
                'Assign to first mechanical system type (for now)
                Dim SystemTypes As Object = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Mechanical.MechanicalSystemType)).ToElements
                Dim TypeChosen As Autodesk.Revit.DB.ElementId = Nothing
                ' The first MechanicalSystemType found is the default. The first one whose
                ' classification matches the test replaces it. With no system types in the model,
                ' TypeChosen stays Nothing.
                For Each SystemType As Autodesk.Revit.DB.Mechanical.MechanicalSystemType In SystemTypes
                    'Use as placeholder
                    If TypeChosen Is Nothing Then TypeChosen = SystemType.Id
                    'If an "other" systemtype is found, then redefine it
                    If SystemType.SystemClassification = Autodesk.Revit.DB.MEPSystemClassification.OtherAir Then
                        TypeChosen = SystemType.Id
                        Exit For
                    End If
                Next
                ' Placeholder categories arrive here with a real duct type, and IsAPlaceholder
                ' selects CreatePlaceholder instead of Create.
                If Not IsAPlaceholder Then
                    Dim MyDuct As Autodesk.Revit.DB.Mechanical.Duct = Autodesk.Revit.DB.Mechanical.Duct.Create(MyDoc, TypeChosen, DuctCast.Id, CurrentLocationInfo.CurrentLevel.Id, MyP1, MyP2)
                Else
                    Dim MyPlaceholderDuct As Autodesk.Revit.DB.Mechanical.Duct = Autodesk.Revit.DB.Mechanical.Duct.CreatePlaceholder(MyDoc, TypeChosen, DuctCast.Id, CurrentLocationInfo.CurrentLevel.Id, MyP1, MyP2)
                End If

                Return CreateLinearElementAtLocation
            End If
            'Create flex ducts
            Dim FlexDuctCast As Autodesk.Revit.DB.Mechanical.FlexDuctType = TryCast(MyTypeElement, Autodesk.Revit.DB.Mechanical.FlexDuctType)
            If FlexDuctCast IsNot Nothing Then
                'Assign to first mechanical system type (for now)
                Dim SystemTypes As Object = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Mechanical.MechanicalSystemType)).ToElements
                Dim TypeChosen As Autodesk.Revit.DB.ElementId = Nothing
                For Each SystemType As Autodesk.Revit.DB.Mechanical.MechanicalSystemType In SystemTypes
                    'Use as placeholder
                    If TypeChosen Is Nothing Then TypeChosen = SystemType.Id
                    'If an "other" systemtype is found, then redefine it
                    If SystemType.SystemClassification = Autodesk.Revit.DB.MEPSystemClassification.OtherAir Then
                        TypeChosen = SystemType.Id
                        Exit For
                    End If
                Next
                ' Flex ducts and flex pipes are built from the tangents and point list filled
                ' above, not from MyP1 and MyP2 alone.
                Dim MyFlexduct As Autodesk.Revit.DB.Mechanical.FlexDuct = Autodesk.Revit.DB.Mechanical.FlexDuct.Create(MyDoc, TypeChosen, FlexDuctCast.Id, CurrentLocationInfo.CurrentLevel.Id, CurrentLocationInfo.StartTangent, CurrentLocationInfo.EndTangent, CurrentLocationInfo.CurvePointsList)
                Return CreateLinearElementAtLocation
            End If

            'Create flex pipe (Pipes, creates two coincident pipes in general...)
            Dim FlexPipeCast As Autodesk.Revit.DB.Plumbing.FlexPipeType = TryCast(MyTypeElement, Autodesk.Revit.DB.Plumbing.FlexPipeType)
            If FlexPipeCast IsNot Nothing Then
                'Assign to first piping system type (for now)
                Dim SystemTypes As Object = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Plumbing.PipingSystemType)).ToElements
                Dim TypeChosen As Autodesk.Revit.DB.ElementId = Nothing
                For Each SystemType As Autodesk.Revit.DB.Plumbing.PipingSystemType In SystemTypes
                    'Use as placeholder
                    If TypeChosen Is Nothing Then TypeChosen = SystemType.Id
                    'If an "other" systemtype is found, then redefine it
                    If SystemType.SystemClassification = Autodesk.Revit.DB.MEPSystemClassification.UndefinedPipeSystemClass Then
                        TypeChosen = SystemType.Id
                        Exit For
                    End If
                Next
                Dim MyFlexpipe As Autodesk.Revit.DB.Plumbing.FlexPipe = Autodesk.Revit.DB.Plumbing.FlexPipe.Create(MyDoc, TypeChosen, FlexPipeCast.Id, CurrentLocationInfo.CurrentLevel.Id, CurrentLocationInfo.StartTangent, CurrentLocationInfo.EndTangent, CurrentLocationInfo.CurvePointsList)
                Return CreateLinearElementAtLocation
            End If

            'Create pipes 
            Dim PipeCast As Autodesk.Revit.DB.Plumbing.PipeType = TryCast(MyTypeElement, Autodesk.Revit.DB.Plumbing.PipeType)
            If PipeCast IsNot Nothing Then
                'Assign to first piping system type (for now)
                Dim SystemTypes As Object = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Plumbing.PipingSystemType)).ToElements
                Dim TypeChosen As Autodesk.Revit.DB.ElementId = Nothing
                For Each SystemType As Autodesk.Revit.DB.Plumbing.PipingSystemType In SystemTypes
                    'Use as placeholder
                    If TypeChosen Is Nothing Then TypeChosen = SystemType.Id
                    'If an "other" systemtype is found, then redefine it
                    If SystemType.SystemClassification = Autodesk.Revit.DB.MEPSystemClassification.UndefinedPipeSystemClass Then
                        TypeChosen = SystemType.Id
                        Exit For
                    End If
                Next
                If Not IsAPlaceholder Then
                    Dim MyPipe As Autodesk.Revit.DB.Plumbing.Pipe = Autodesk.Revit.DB.Plumbing.Pipe.Create(MyDoc, TypeChosen, PipeCast.Id, CurrentLocationInfo.CurrentLevel.Id, MyP1, MyP2)
                Else
                    Dim MyPlaceholderPipe As Autodesk.Revit.DB.Plumbing.Pipe = Autodesk.Revit.DB.Plumbing.Pipe.CreatePlaceholder(MyDoc, TypeChosen, PipeCast.Id, CurrentLocationInfo.CurrentLevel.Id, MyP1, MyP2)
                End If

                Return CreateLinearElementAtLocation
            End If

            'Create conduits
            Dim ConduitCast As Autodesk.Revit.DB.Electrical.ConduitType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.ConduitType)
            If ConduitCast IsNot Nothing Then
                Dim MyConduit As Autodesk.Revit.DB.Electrical.Conduit = Autodesk.Revit.DB.Electrical.Conduit.Create(MyDoc, ConduitCast.Id, MyP1, MyP2, CurrentLocationInfo.CurrentLevel.Id)
                Return CreateLinearElementAtLocation
            End If

            'Create surface or generic elements

            'Create walls 
            Dim WallTempCast As Autodesk.Revit.DB.WallType = TryCast(MyTypeElement, Autodesk.Revit.DB.WallType)
            If WallTempCast IsNot Nothing Then
                ' The wall follows MyCurve, from MyP1 to MyP2, on CurrentLevel, and is
                ' non-structural.
                Dim MyNewWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(MyDoc, MyCurve, CurrentLocationInfo.CurrentLevel.Id, False)
                ''''Note: Wall curve updating may be an issue if the wall is not level grading.  Should fail to create if it does not fit in a horizontal plane.  Parameter isstrucuturalflag = false 
                MyNewWall.WallType = WallTempCast
                Return CreateLinearElementAtLocation
            End If

            'Create framing elements like beams or columns
            Dim FramingTypeCast As Autodesk.Revit.DB.FamilySymbol = TryCast(MyTypeElement, Autodesk.Revit.DB.FamilySymbol)
            If FramingTypeCast IsNot Nothing Then
                If Not FramingTypeCast.IsActive Then
                    FramingTypeCast.Activate()
                    MyDoc.Regenerate()
                End If
                ''''Note: Castings will likely fail if the category type is mismatched.           
                'Note: The StructuralType best-match is not well defined.  This is using the best estimation that exists without declaring the type directly (ugh).
                Dim StructTypeToEnter As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                ' Tries NonStructural, then Beam, Brace and Column, moving on only while a call
                ' returns Nothing. If Column also gives Nothing, a Footing attempt is made and the
                ' call is reported as failed. An exception from any attempt goes straight to the
                ' outer Catch.
                Dim FamilyCast As Autodesk.Revit.DB.FamilyInstance = MyDoc.Create.NewFamilyInstance(MyCurve, FramingTypeCast, CurrentLocationInfo.CurrentLevel, StructTypeToEnter)
                If FamilyCast Is Nothing Then
                    StructTypeToEnter = Autodesk.Revit.DB.Structure.StructuralType.Beam
                    FamilyCast = MyDoc.Create.NewFamilyInstance(MyCurve, FramingTypeCast, CurrentLocationInfo.CurrentLevel, StructTypeToEnter)
                    If FamilyCast Is Nothing Then
                        StructTypeToEnter = Autodesk.Revit.DB.Structure.StructuralType.Brace
                        FamilyCast = MyDoc.Create.NewFamilyInstance(MyCurve, FramingTypeCast, CurrentLocationInfo.CurrentLevel, StructTypeToEnter)
                        If FamilyCast Is Nothing Then
                            StructTypeToEnter = Autodesk.Revit.DB.Structure.StructuralType.Column
                            FamilyCast = MyDoc.Create.NewFamilyInstance(MyCurve, FramingTypeCast, CurrentLocationInfo.CurrentLevel, StructTypeToEnter)
                            If FamilyCast Is Nothing Then
                                If FamilyCast Is Nothing Then
                                    StructTypeToEnter = Autodesk.Revit.DB.Structure.StructuralType.Footing
                                    FamilyCast = MyDoc.Create.NewFamilyInstance(MyCurve, FramingTypeCast, CurrentLocationInfo.CurrentLevel, StructTypeToEnter)
                                End If
                                CreateLinearElementAtLocation = True
                            End If
                        End If
                    End If
                End If
            End If

            'Create railings
            Dim RailingTempCast As Autodesk.Revit.DB.Architecture.RailingType = TryCast(MyTypeElement, Autodesk.Revit.DB.Architecture.RailingType)
            If RailingTempCast IsNot Nothing Then
                ''''Note: Curveloop may not like the sort order of the line- and shift to adjacent line if failure.
                Dim MyCurveCollection As New Autodesk.Revit.DB.CurveLoop
                MyCurveCollection.Append(MyCurve)
                Dim MyNewRailing As Autodesk.Revit.DB.Architecture.Railing = Autodesk.Revit.DB.Architecture.Railing.Create(MyDoc, MyCurveCollection, RailingTempCast.Id, CurrentLocationInfo.CurrentLevel.Id)
            End If

        Catch ex As Exception
            CreateLinearElementAtLocation = True
            Exit Function
        End Try
        Return CreateLinearElementAtLocation
    End Function

    ''' <summary>
    ''' Casts one ray and places the family instance in a single step, with the same hit selection,
    ''' normal flip, perpendicular, offset and perimeter check as GetLocationInfoAtAtRayTrace.
    ''' Returns True only when placement fails. A miss returns False and is not counted as an error.
    ''' </summary>
    Private Function CreateElementAtRayTrace(ByVal RayToSend As PointRayPair, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal MyFamilySymbol As Autodesk.Revit.DB.FamilySymbol) As Boolean
        'Note:  Need to check that the element will fit on the desired location in the host!  Last time this failed on a door causing it to be placed on the opposite side of a wall.
        'Also, need to move the wall to the centerline of the wall!

        'Given a direction and location, create a single element at that location and direction.
        Dim RayDirection As Autodesk.Revit.DB.XYZ = RayToSend.RayDirection
        Dim RayOrigin As Autodesk.Revit.DB.XYZ = RayToSend.SourcePoint

        If RayDirection Is Nothing Or RayOrigin Is Nothing Then
            Return False
        End If

        'Cast the ray from the point in the given direction
        Dim RayCollisionsCollection As IList
        Try
            Dim tempint As Autodesk.Revit.DB.ReferenceIntersector = New Autodesk.Revit.DB.ReferenceIntersector(My3Dview)
            RayCollisionsCollection = tempint.Find(RayOrigin, RayDirection)  'The issuesd seem to be here with calling ReferenceIntersector.  Not especially different than the FindReferencesWithContextByDirection method.
        Catch ex As Exception
            MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, , "Raytrace Element Creator")
            ' Exit Function returns False here, so a view error is reported by message but not
            ' counted as a failure.
            Exit Function
        End Try
        If RayCollisionsCollection.Count <= 0 Then
            'No walls found by the search function.  Should probably exit with no points at all.
            Return False
        End If

        'Typecast the first ReferenceWithContext as the closest result.  Reset and decide

        Dim ReferenceWithContextTemp As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(0), Autodesk.Revit.DB.ReferenceWithContext)
        Dim ClosestReference As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp.GetReference

        'Define the intersection to be near the source point for direction rays at the moment.
        Dim NearestIntersection As Autodesk.Revit.DB.XYZ

        'Find the actual closest element containing walls.
        Dim NearestDistance As Double = 2000  '1000 meters should do
        Dim counter As Integer = 0
        Dim BestMatchHostElement As Autodesk.Revit.DB.Element = Nothing
        For counter = 0 To RayCollisionsCollection.Count - 1

            'Typecast the first ReferenceWithContext as the closest result.  Reset and decide
            Dim ReferenceWithContextTemp2 As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(counter), Autodesk.Revit.DB.ReferenceWithContext)
            Dim ClosestReference2 As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp2.GetReference
            Dim ClosestElement As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference2.ElementId)
            If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Ceilings And ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Floors Then
                    Continue For
                End If
            Else
                If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                    Continue For
                End If
            End If
            Dim currentdistance As Double = 2000 '1000 meters should do
            Dim PointOnElement2 As Autodesk.Revit.DB.XYZ = ClosestReference2.GlobalPoint
            If PointOnElement2 Is Nothing Then
                Continue For
            End If
            If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                currentdistance = Math.Abs(RayOrigin.Z - PointOnElement2.Z)
            Else
                currentdistance = Math.Sqrt((RayOrigin.X - PointOnElement2.X) * (RayOrigin.X - PointOnElement2.X) + (RayOrigin.Y - PointOnElement2.Y) * (RayOrigin.Y - PointOnElement2.Y))
            End If
            Dim uvpoint2 As Autodesk.Revit.DB.UV = ClosestReference2.UVPoint
            If uvpoint2 Is Nothing Then
                Continue For
            End If

            If currentdistance < NearestDistance Then
                ClosestReference = ClosestReference2
                BestMatchHostElement = MyLinkedDoc.GetElement(ClosestReference.ElementId)
                NearestIntersection = ClosestReference.GlobalPoint
                NearestDistance = currentdistance
            End If
        Next

        'Assign best closest Wall
        Dim tempele As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference)

        'Once a closest element is identified, get its direction, and check if it's perpendicular to the direction vector.
        If NearestIntersection Is Nothing Then
            Return False
        End If

        'How to handle the linked-model reference here?
        Dim ReferenceGeometry As Autodesk.Revit.DB.GeometryObject = tempele.GetGeometryObjectFromReference(ClosestReference)
        If ReferenceGeometry Is Nothing Then
            MsgBox("Unable to find geometry to analyze for current element:" & tempele.Name, , "Geometry Missing")
            ' As above, missing geometry returns False.
            Exit Function
        End If
        Dim ReferenceUV As Autodesk.Revit.DB.UV = ClosestReference.UVPoint
        Dim ReferenceFace As Autodesk.Revit.DB.Face = TryCast(ReferenceGeometry, Autodesk.Revit.DB.Face)
        If ReferenceFace Is Nothing Then
            Return False
        End If
        'Obtain normal at the location
        Dim ReferenceFaceNormal As Autodesk.Revit.DB.XYZ = ReferenceFace.ComputeDerivatives(ReferenceUV).BasisZ

        'This section corrects the orientation of the face away from the forward direction vector if the element is not directly under the target.
        If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
            '*** SPECIAL NOTE: FOR FLAT PANELS NOT POSITIONED ALONG THE X-Y AXIS, EDGE DISTORTION EFFECTS WILL POSSIBLY LEAD TO UNEXPECTED AND UNDESIRED ALIGNMENT.  
            'This is possible to fix by placing all elements found parallel to the ray trace and finding collisions.  It can calculate the local average between any two repeating walls.
        Else
            'Calculate the angle between the background component and the vector and if it's > 90 degrees, then flip the vector direction.
            Dim AngleBetweenRayDirectionAndNormal As Double = Math.Abs(Math.Atan2(-RayDirection.Y, -RayDirection.X) - Math.Atan2(ReferenceFaceNormal.Y, ReferenceFaceNormal.X))
            If AngleBetweenRayDirectionAndNormal > Math.PI Then
                AngleBetweenRayDirectionAndNormal = Math.Abs(AngleBetweenRayDirectionAndNormal - 2 * Math.PI)
            End If
            If AngleBetweenRayDirectionAndNormal > Math.PI / 2 Then
                ReferenceFaceNormal = -ReferenceFaceNormal
            End If
        End If

        'Initial perpendicular.  This should never change unless it is the plan view.
        Dim InitialPerp1 As New Autodesk.Revit.DB.XYZ(-ReferenceFaceNormal.Y, ReferenceFaceNormal.X, ReferenceFaceNormal.Z)
        Dim InitialPerp2 As New Autodesk.Revit.DB.XYZ(ReferenceFaceNormal.Y, -ReferenceFaceNormal.X, ReferenceFaceNormal.Z)

        'Determine if the direction and face normal are vertical.  If so, then revert the perpendicular to the XY plane given the orientation of the face.
        Dim MyPerpendicular As Autodesk.Revit.DB.XYZ
        If RayDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or RayDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
            'Calculate where the perpendicular line is and add the location info here.
            Dim MyOffsetDistance As Double
            Try
                MyOffsetDistance = (ReferenceFaceNormal.X * NearestIntersection.X + ReferenceFaceNormal.Y * NearestIntersection.Y + ReferenceFaceNormal.Z * NearestIntersection.Z - ReferenceFaceNormal.X * (NearestIntersection.X + ReferenceFaceNormal.Z) - ReferenceFaceNormal.Y * (NearestIntersection.Y + ReferenceFaceNormal.Y)) / (ReferenceFaceNormal.Z) - NearestIntersection.Z
            Catch 'If the normal vector has a Z component of 0, then go in the X direction...
                MyOffsetDistance = ReferenceFaceNormal.X
            End Try
            MyPerpendicular = New Autodesk.Revit.DB.XYZ(ReferenceFaceNormal.Z, ReferenceFaceNormal.Y, MyOffsetDistance)
        Else
            MyPerpendicular = InitialPerp1
        End If

        Try
            Dim TempOffsetVector As Autodesk.Revit.DB.XYZ = CDbl(HorizOffsetBox.Text) * MyPerpendicular
            NearestIntersection = New Autodesk.Revit.DB.XYZ(NearestIntersection.X + TempOffsetVector.X, NearestIntersection.Y + TempOffsetVector.Y, NearestIntersection.Z)
        Catch ex As Exception
            'Offset according to the direction of the wall normal
        End Try

        'Sanity check: If the perimeter trace is ripping on doors or other elements in the wall alignment, then delete the point.  Likely an issue with this is when a point is placed too close to the plank of a flat panel, causing a reversal of the face normal.
        If RayToSend.IsPerimeterTrace Then
            Dim TempOffsetVector As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
            Try
                TempOffsetVector = CDbl(HorizOffsetBox.Text) * MyPerpendicular
            Catch ex As Exception
                'Unreadable text did not move the point above, so nothing is taken back
            End Try
            Dim AdjustedOriginPoint As New Autodesk.Revit.DB.XYZ(NearestIntersection.X - TempOffsetVector.X, NearestIntersection.Y - TempOffsetVector.Y, NearestIntersection.Z)
            Dim DistanceFromWallAndVerticalElementCentrally As Double = RayToSend.BoundaryPoint.DistanceTo(AdjustedOriginPoint)
            If DistanceFromWallAndVerticalElementCentrally > 0.5 Then
                Return False
            End If
        End If



        'Place a family instance here by:

        'Move the geometry reference to the correct position.
        Try
            If MyDoc.PathName = MyLinkedDoc.PathName Then
                'If in the same model
                Dim TempFamilyInstance As Autodesk.Revit.DB.FamilyInstance

                Try
                    If Not MyFamilySymbol.IsActive Then
                        MyFamilySymbol.Activate()
                        MyDoc.Regenerate()
                    End If
                    If MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.WorkPlaneBased Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(ClosestReference, NearestIntersection, MyPerpendicular, MyFamilySymbol)
                    ElseIf MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.OneLevelBasedHosted Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NearestIntersection, MyFamilySymbol, BestMatchHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtRayTrace = True
                        End If
                    Else
                        'Set the family instance to non-structural.  Otherwise fall back.  Place a hosted family here by: 
                        Dim tempstructtype As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NearestIntersection, MyFamilySymbol, tempstructtype)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtRayTrace = True
                        End If
                    End If
                Catch ex As Exception
                    CreateElementAtRayTrace = True
                End Try

            Else
                'Revise point by adding offset back to original model.  Make sure to do so with the starting and not the bounding box location points.
                Dim OffsetVector As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(MyLinkedDoc)
                Dim OffsetX As Double = OffsetVector.X  'newly created lines seem to rest on the document origin.
                Dim OffsetY As Double = OffsetVector.Y
                Dim OffsetZ As Double = OffsetVector.Z
                ' The link origin is added just before the temporary wall is built, so the wall is
                ' created in host coordinates.
                NearestIntersection = New Autodesk.Revit.DB.XYZ(NearestIntersection.X + OffsetX, NearestIntersection.Y + OffsetY, NearestIntersection.Z + OffsetZ)

                ' The temporary wall runs along MyPerpendicular on the level of the space the ray
                ' came from.
                Dim MyFarPoint As Autodesk.Revit.DB.XYZ = NearestIntersection - MyPerpendicular
                Dim MyNearPoint As Autodesk.Revit.DB.XYZ = NearestIntersection + MyPerpendicular
                Dim app As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
                Dim MyLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(MyFarPoint, MyNearPoint)
                Dim MyCurve As Autodesk.Revit.DB.Curve = MyLine
                '''''May be a bug/unexpected feature here where geometry sometimes doesn't get put in the middle of the wall--- make sure to debug this a bit.
                Dim TempWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(MyDoc, MyCurve, RayToSend.SpaceUsed.Level.Id, False)

                'Move as necessary!  I will need to find the width of the wall though to see where the correct face/vertex is.
                'Revision: Found wall width in feet by: TempWall.Width).
                Dim TempVectorDirection As Autodesk.Revit.DB.XYZ = -ReferenceFaceNormal * TempWall.Width / 2
                TempWall.Location.Move(TempVectorDirection)
                'Next, we need to get the current face that the element is closest to in order to properly place the door/window.  
                Dim geomOptions As Autodesk.Revit.DB.Options = MyApp.Application.Create.NewGeometryOptions()
                geomOptions.ComputeReferences = True
                Dim NewElementFaceForHostInsertion As Autodesk.Revit.DB.Face = GetClosestFace(TempWall, NearestIntersection, ReferenceFaceNormal, geomOptions)

                'Next, we need to place the window or door on that reference in the temporary wall object.
                Dim TempFamilyInstance As Autodesk.Revit.DB.FamilyInstance
                Try
                    If Not MyFamilySymbol.IsActive Then
                        MyFamilySymbol.Activate()
                        MyDoc.Regenerate()
                    End If
                    If MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.WorkPlaneBased Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NewElementFaceForHostInsertion.Reference, NearestIntersection, MyPerpendicular, MyFamilySymbol)
                    ElseIf MyFamilySymbol.Family.FamilyPlacementType = Autodesk.Revit.DB.FamilyPlacementType.OneLevelBasedHosted Then
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NearestIntersection, MyFamilySymbol, BestMatchHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtRayTrace = True
                        End If
                    Else
                        'Set the family instance to non-structural.  Otherwise fall back.  Place a hosted family here by: 
                        Dim tempstructtype As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                        TempFamilyInstance = MyDoc.Create.NewFamilyInstance(NearestIntersection, MyFamilySymbol, tempstructtype)
                        If TempFamilyInstance Is Nothing Then
                            CreateElementAtRayTrace = True
                        End If
                    End If

                Catch ex As Exception
                    CreateElementAtRayTrace = True
                End Try

                'Before exiting, delete the created wall without a simulation.
                MyDoc.Delete(TempWall.Id)

            End If

        Catch ex As Exception
            CreateElementAtRayTrace = True
        End Try
        Return CreateElementAtRayTrace
    End Function
    ''' <summary>
    ''' AngleTo returns 0 to π, so both the same and opposite directions count as parallel. Example:
    ''' (1,0,0) and (-1,0,0) give π and pass. The tolerance _eps is 1e-9 radians.
    ''' </summary>
    Public Shared Function IsParallel(ByVal a As Autodesk.Revit.DB.XYZ, ByVal b As Autodesk.Revit.DB.XYZ) As Boolean
        Dim angle As Double = a.AngleTo(b)
        Return _eps > angle OrElse IsEqual(angle, Math.PI)
    End Function
    ''' <summary>
    ''' Absolute difference test with _eps of 1e-9. It does not scale with the size of the values.
    ''' </summary>
    Public Shared Function IsEqual(ByVal a As Double, ByVal b As Double) As Boolean
        Return _eps > Math.Abs(a - b)
    End Function
    ''' <summary>
    ''' Returns the planar face, among those parallel to normal in either sense, with the smallest
    ''' signed distance from p measured against the face's outward normal. Returns Nothing when the
    ''' element has no such face.
    ''' </summary>
    Private Shared Function GetClosestFace(ByVal e As Autodesk.Revit.DB.Element, ByVal p As Autodesk.Revit.DB.XYZ, ByVal normal As Autodesk.Revit.DB.XYZ, ByVal opt As Autodesk.Revit.DB.Options) As Autodesk.Revit.DB.Face
        'Obtain the closest face aligned with the given normal
        Dim rc As Autodesk.Revit.DB.Face = Nothing

        'Inputs are point and vector direction
        Dim dmin As Double = Double.MaxValue
        Dim geo As Autodesk.Revit.DB.GeometryElement = e.Geometry(opt)
        Dim enu As System.Collections.Generic.IEnumerator(Of Autodesk.Revit.DB.GeometryObject) = geo.GetEnumerator()
        While enu.MoveNext()

            Dim solid As Autodesk.Revit.DB.Solid = TryCast(enu.Current, Autodesk.Revit.DB.Solid)
            If solid IsNot Nothing Then
                Dim faceEnum As Autodesk.Revit.DB.FaceArray = solid.Faces
                Dim enuface As System.Collections.IEnumerator = faceEnum.GetEnumerator()
                Do While enuface.MoveNext()
                    Dim f As Autodesk.Revit.DB.Face = enuface.Current
                    Dim pf As Autodesk.Revit.DB.PlanarFace = TryCast(f, Autodesk.Revit.DB.PlanarFace)
                    Debug.Assert(pf IsNot Nothing, "expected planar wall faces")
                    If pf IsNot Nothing Then

                        ' Alignment test
                        If IsParallel(normal, pf.FaceNormal) Then

                            Dim v As Autodesk.Revit.DB.XYZ = p - pf.Origin

                            ' Distance between point and face reference.origin

                            Dim d As Double = v.DotProduct(-pf.FaceNormal)

                            ' The distance is signed and measured only along the normal, so
                            ' in-plane offset of the face origin does not count. Example: a 0.5 ft
                            ' temporary wall with faces at the hit point and 0.5 ft behind it,
                            ' normal (-1,0,0), gives d = 0 for the room-side face and 0.5 for the
                            ' far face, so the room-side face wins.
                            If d < dmin Then
                                dmin = d
                                rc = f
                            End If
                        End If
                    End If
                Loop
            End If
        End While
        Return rc
    End Function

    ''' <summary>
    ''' Builds one ray per checked direction per space. Each starts at the space location point,
    ''' raised 1 ft for vertical rays or by the mounting height otherwise, and moved into link
    ''' coordinates. Rays are grouped by direction, with spaces inside each group.
    ''' </summary>
    Private Function GetDirectionRays(ByVal SpaceResult As Autodesk.Revit.DB.ElementSet, ByVal DirectionsToCreate() As Autodesk.Revit.DB.XYZ, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document) As PointRayPair()
        'Get raycast origin points and directions in the model.

        'Initialize empty raycast array for placing direction information
        Dim DirectionRays() As PointRayPair = Nothing
        ' The array always has at least one slot. When no ray is made, that slot stays a default
        ' PointRayPair with Nothing fields, which GetLocationInfoAtAtRayTrace ignores.
        ReDim Preserve DirectionRays(0)
        Dim RayArraySize As Integer = 0

        'Set up progress bar
        ProgressBar1.Maximum = DirectionsToCreate.Length * SpaceResult.Size
        ' Maximum is directions times spaces. The bar advances once per pair, skipped elements
        ' included, so it ends exactly full.
        ProgressBar1.Value = 0

        'Find ray origin as well as direction
        For Each tempdirection As Autodesk.Revit.DB.XYZ In DirectionsToCreate
            Dim CurrentDirection As Autodesk.Revit.DB.XYZ = tempdirection
            For Each X As Autodesk.Revit.DB.Element In SpaceResult
                'Advance Progress Bar
                ProgressBar1.Value = ProgressBar1.Value + 1
                Me.Refresh()

                'Check if the item is a space.
                If X.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_MEPSpaces Then
                    MsgBox("current element: " & X.Name & " is not a space")
                    Continue For
                End If

                'If the item does not have a location point, then skip it
                Dim TempLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(X.Location, Autodesk.Revit.DB.LocationPoint)
                If TempLocationPoint Is Nothing Then
                    Continue For
                End If

                'If the ray is vertical, then start the search vector one foot above the starting point to deal with door sills.  Otherwise, put it at the mounting height
                Dim myorig As Autodesk.Revit.DB.XYZ
                If CurrentDirection.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or CurrentDirection.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                    myorig = New Autodesk.Revit.DB.XYZ(TempLocationPoint.Point.X, TempLocationPoint.Point.Y, TempLocationPoint.Point.Z + 1)
                Else
                    myorig = New Autodesk.Revit.DB.XYZ(TempLocationPoint.Point.X, TempLocationPoint.Point.Y, TempLocationPoint.Point.Z + MountingHeightBox.Text)
                End If
                'Make sure to get an offset for the linked doc

                Dim RayOrigin As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(MyLinkedDoc)
                ' Space points are in host coordinates while the 3D view belongs to MyLinkedDoc.
                ' Subtracting the link origin moves the origin into link coordinates. When no link
                ' instance matches, the offset is (0,0,0).
                myorig = New Autodesk.Revit.DB.XYZ(myorig.X - RayOrigin.X, myorig.Y - RayOrigin.Y, myorig.Z - RayOrigin.Z)

                'Get information from the space to the rest of the group
                Dim SpaceUsed As Autodesk.Revit.DB.Mechanical.Space = TryCast(X, Autodesk.Revit.DB.Mechanical.Space)

                'Add the found point to the array of vectors
                ReDim Preserve DirectionRays(RayArraySize)
                DirectionRays(RayArraySize).SourcePoint = myorig
                DirectionRays(RayArraySize).RayDirection = CurrentDirection
                DirectionRays(RayArraySize).IsPerimeterTrace = False
                DirectionRays(RayArraySize).SpaceUsed = SpaceUsed

                'Increment the counter
                RayArraySize += 1
            Next
        Next
        Return DirectionRays
    End Function

    ''' <summary>
    ''' For each space, a probe ray toward -Y finds a starting wall, and the nearest boundary
    ''' segment to that hit is located. The boundary is then walked from there, emitting one ray
    ''' toward the wall every Spacing feet along the perimeter. A Spacing of 0 becomes 1. The array
    ''' always has at least one slot, and with no rays it holds a default PointRayPair.
    ''' </summary>
    Private Function GetPerimeterRays(ByVal SpaceResult As Autodesk.Revit.DB.ElementSet, ByVal MyLinkedDoc As Autodesk.Revit.DB.Document, ByVal MyTransaction As Autodesk.Revit.DB.Transaction, ByVal My3Dview As Autodesk.Revit.DB.View3D, ByVal Spacing As Double, ByVal MinWallLength As Double, ByVal MinDevicesPerWall As Double, ByVal MinDistanceFromCorners As Double) As PointRayPair()
        'Get raycast origin points and directions in the model.
        Dim PerimeterRays() As PointRayPair = Nothing

        'Set default distance (requires error handling)
        If Spacing = 0 Then Spacing = 1

        'Initialize empty raycast array for placing direction information
        ReDim Preserve PerimeterRays(0)
        Dim RayArraySize As Integer = 0

        'Get vectors for perimeter placement
        Dim YAxisUp As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisY
        Dim YAxisDown As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisY
        Dim XAxisLeft As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisX
        Dim XAxisRight As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisX
        ' ZAxisDown holds -BasisY, which is horizontal. Every ±Z test on it below is therefore
        ' False. The probe origin always gets the mounting height and the link offset, only walls
        ' count as hits, and distances are measured in plan.
        Dim ZAxisDown As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisY

        'Set up progress bar
        ProgressBar1.Maximum = SpaceResult.Size
        ProgressBar1.Value = 0

        'Find ray origin as well as direction
        For Each X As Autodesk.Revit.DB.Element In SpaceResult
            'Advance Progress Bar
            ProgressBar1.Value = ProgressBar1.Value + 1
            Me.Refresh()

            'Check if the item is a space.
            If X.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_MEPSpaces Then
                MsgBox("current element: " & X.Name & " is not a space")
                Continue For
            End If

            'If the item does not have a location point, then skip it
            Dim TempLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(X.Location, Autodesk.Revit.DB.LocationPoint)
            If TempLocationPoint Is Nothing Then
                Continue For
            End If

            Dim OffsetX As Double = 0
            Dim OffsetY As Double = 0
            Dim OffsetZ As Double = 0
            Dim myorig As Autodesk.Revit.DB.XYZ
            ' Because of ZAxisDown's value this branch is never taken, so the offsets below are
            ' always read from the link.
            If ZAxisDown.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or ZAxisDown.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                myorig = New Autodesk.Revit.DB.XYZ(TempLocationPoint.Point.X, TempLocationPoint.Point.Y, TempLocationPoint.Point.Z + 1)
            Else
                Dim OffsetVector As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(MyLinkedDoc)
                OffsetX = OffsetVector.X  'newly created lines seem to rest on the document origin.
                OffsetY = OffsetVector.Y
                OffsetZ = OffsetVector.Z
                myorig = New Autodesk.Revit.DB.XYZ(TempLocationPoint.Point.X - OffsetX, TempLocationPoint.Point.Y - OffsetY, TempLocationPoint.Point.Z + MountingHeightBox.Text - OffsetZ)
            End If

            'Get casted point information
            Dim RayCollisionsCollection As IList
            Dim TempFamilyInstanceCast As Autodesk.Revit.DB.FamilyInstance = TryCast(X, Autodesk.Revit.DB.FamilyInstance)

            'Cast the ray from the point in the given direction
            Try
                Dim tempint As Autodesk.Revit.DB.ReferenceIntersector = New Autodesk.Revit.DB.ReferenceIntersector(My3Dview)
                RayCollisionsCollection = tempint.Find(myorig, ZAxisDown)  'The issuesd seem to be here with calling ReferenceIntersector.  Not especially different than the FindReferencesWithContextByDirection method.
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view for Ray Casting.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, , "Raytrace Element Creator")
                ' Returning Nothing here abandons every space, including those already processed.
                Return Nothing
            End Try

            'If no raycast results, continue with next space.
            If RayCollisionsCollection.Count <= 0 Then
                ' A space whose probe ray meets nothing is reported and skipped. It adds no rays.
                MsgBox("No bounding objects found at this space location (" & Math.Round(myorig.X, 2) & "," & Math.Round(myorig.Y, 2) & "," & Math.Round(myorig.Z, 2) & ") in the 3D View of the selected model. Check the extents of the analyzed 3D view.")
                Continue For
            End If

            'Typecast the first ReferenceWithContext as the closest result.  Reset and decide
            Dim ReferenceWithContextTemp As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(0), Autodesk.Revit.DB.ReferenceWithContext)
            Dim ClosestReference As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp.GetReference
            Dim PointOnElement As Autodesk.Revit.DB.XYZ = ClosestReference.GlobalPoint

            'Find the actual closest element containing walls.
            Dim NearestDistance As Double = 2000  '1000 meters should do
            Dim counter As Integer = 0
            Dim BestMatchHostElement As Autodesk.Revit.DB.Element = Nothing
            Dim startpointsaver As Autodesk.Revit.DB.XYZ
            ' The same nearest-hit rule as GetLocationInfoAtAtRayTrace applies: hits need a global
            ' point and a UV, and the smallest planar distance wins.
            For counter = 0 To RayCollisionsCollection.Count - 1

                'Typecast the current ReferenceWithContext.  Reset and decide
                Dim ReferenceWithContextTemp2 As Autodesk.Revit.DB.ReferenceWithContext = TryCast(RayCollisionsCollection(counter), Autodesk.Revit.DB.ReferenceWithContext)
                Dim ClosestReference2 As Autodesk.Revit.DB.Reference = ReferenceWithContextTemp2.GetReference
                Dim ClosestElement As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference2.ElementId)
                If ZAxisDown.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or ZAxisDown.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                    If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Ceilings And ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Floors Then
                        Continue For
                    End If
                Else
                    If ClosestElement.Category.Id.IntegerValue <> Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                        Continue For
                    End If
                End If
                Dim currentdistance As Double = 2000 '1000 meters should do

                Dim PointOnElement2 As Autodesk.Revit.DB.XYZ = ClosestReference2.GlobalPoint
                If PointOnElement2 Is Nothing Then
                    Continue For
                Else
                    startpointsaver = PointOnElement2
                End If
                If ZAxisDown.IsAlmostEqualTo(Autodesk.Revit.DB.XYZ.BasisZ) Or ZAxisDown.IsAlmostEqualTo(-Autodesk.Revit.DB.XYZ.BasisZ) Then
                    currentdistance = Math.Abs(myorig.Z - PointOnElement2.Z)
                Else
                    currentdistance = Math.Sqrt((myorig.X - PointOnElement2.X) * (myorig.X - PointOnElement2.X) + (myorig.Y - PointOnElement2.Y) * (myorig.Y - PointOnElement2.Y))
                End If
                Dim uvpoint2 As Autodesk.Revit.DB.UV = ClosestReference2.UVPoint
                If uvpoint2 Is Nothing Then
                    Continue For
                End If

                If currentdistance < NearestDistance Then
                    ClosestReference = ClosestReference2
                    BestMatchHostElement = MyLinkedDoc.GetElement(ClosestReference.ElementId)
                    PointOnElement = ClosestReference.GlobalPoint
                    NearestDistance = currentdistance
                End If
            Next
            ' PointOnElement starts as item 0's global point. startpointsaver, the last wall hit
            ' met in the loop, replaces it only when that point is Nothing.
            If PointOnElement Is Nothing Then
                PointOnElement = startpointsaver
            End If

            'Obtain geometry for element reference
            Dim ReferenceElement As Autodesk.Revit.DB.Element = MyLinkedDoc.GetElement(ClosestReference)
            Dim ReferenceGeometry As Autodesk.Revit.DB.GeometryObject = ReferenceElement.GetGeometryObjectFromReference(ClosestReference)
            If ReferenceGeometry Is Nothing Then
                MsgBox("Unable to find geometry to analyze for current element:" & X.Name, , "Geometry Missing")
                Continue For
            End If

            'Get UV location
            Dim ReferenceUV As Autodesk.Revit.DB.UV = ClosestReference.UVPoint

            ' Boundary segments use default SpatialElementBoundaryOptions. Each inner list is one
            ' closed loop of the space.
            Dim sw As Autodesk.Revit.DB.Mechanical.Space = TryCast(X, Autodesk.Revit.DB.Mechanical.Space)
            Dim sw_opt As New Autodesk.Revit.DB.SpatialElementBoundaryOptions
            Dim my_loops As IList(Of IList(Of Autodesk.Revit.DB.BoundarySegment)) = sw.GetBoundarySegments(sw_opt)

            'Next, iterate through the found bounding segments to find the boundary closest to the hit point
            Dim myclosestdistance As Double = 2000
            Dim myclosestwallsegment As Autodesk.Revit.DB.BoundarySegment = Nothing
            For Each tempwallsegmentlist As IList(Of Autodesk.Revit.DB.BoundarySegment) In my_loops
                For Each SubTempWallSegment As Autodesk.Revit.DB.BoundarySegment In tempwallsegmentlist
                    ' Boundary curves come from the space in the host document. Subtracting the
                    ' link offset puts them in the same coordinates as PointOnElement, which comes
                    ' from the linked view.
                    Dim LocalXYZStartPointtree As New Autodesk.Revit.DB.XYZ(SubTempWallSegment.GetCurve.GetEndPoint(0).X - OffsetX, SubTempWallSegment.GetCurve.GetEndPoint(0).Y - OffsetY, SubTempWallSegment.GetCurve.GetEndPoint(0).Z - OffsetZ)
                    Dim LocalXYZEndPointTree As New Autodesk.Revit.DB.XYZ(SubTempWallSegment.GetCurve.GetEndPoint(1).X - OffsetX, SubTempWallSegment.GetCurve.GetEndPoint(1).Y - OffsetY, SubTempWallSegment.GetCurve.GetEndPoint(1).Z - OffsetZ)
                    Dim InsertProjectDistance As Double = DistanceFromPointToLineSegment(PointOnElement, LocalXYZStartPointtree, LocalXYZEndPointTree)
                    ' The second test makes sure the first segment is taken even when it lies 2000
                    ' ft or more from the hit.
                    If InsertProjectDistance < myclosestdistance Or myclosestdistance = 2000 Then
                        myclosestdistance = InsertProjectDistance
                        myclosestwallsegment = SubTempWallSegment
                    End If
                Next
            Next
            If myclosestwallsegment Is Nothing Then
                MsgBox("Unable to find the boundaries of space " & X.Name & ".  Verify that the space is enclosed.", , "Space Not Enclosed")
                Continue For
            End If

            ' Only X and Y of this vector are used below. Its Z is the start Z, not a difference.
            Dim ZModWallVectorSegment As New Autodesk.Revit.DB.XYZ(myclosestwallsegment.GetCurve.GetEndPoint(1).X - myclosestwallsegment.GetCurve.GetEndPoint(0).X, myclosestwallsegment.GetCurve.GetEndPoint(1).Y - myclosestwallsegment.GetCurve.GetEndPoint(0).Y, myclosestwallsegment.GetCurve.GetEndPoint(0).Z)
            'Sort the elements from the starting corner to the ending corner means flipping start/end points in some cases.
            Dim StartPoint As Autodesk.Revit.DB.XYZ
            Dim EndPoint As Autodesk.Revit.DB.XYZ
            ' -ZAxisDown is +Y, whose angle is π/2, so tempdifference is π/2 minus the segment's
            ' plan angle. Its sign fixes the walking sense. A segment drawn along +X gives π/2 and
            ' is kept. One drawn along -X gives -π/2 and is reversed. Either way the starting wall
            ' is walked toward +X. Values above π are folded to their 2π complement and stay
            ' positive, so those segments keep their drawn order.
            Dim tempdifference As Double = Math.Atan2(-ZAxisDown.Y, -ZAxisDown.X) - Math.Atan2(ZModWallVectorSegment.Y, ZModWallVectorSegment.X)
            If tempdifference > Math.PI Then
                tempdifference = Math.Abs(tempdifference - 2 * Math.PI)
            End If
            If tempdifference < -Math.PI Then
                tempdifference = Math.Abs(tempdifference + 2 * Math.PI)
            End If
            If tempdifference < 0 Then
                StartPoint = myclosestwallsegment.GetCurve.GetEndPoint(1)
                EndPoint = myclosestwallsegment.GetCurve.GetEndPoint(0)
            Else
                StartPoint = myclosestwallsegment.GetCurve.GetEndPoint(0)
                EndPoint = myclosestwallsegment.GetCurve.GetEndPoint(1)
            End If

            'Walk around the boundary, segment by segment, until the starting corner is reached again.
            Dim CurrentWallSegment As Autodesk.Revit.DB.BoundarySegment = myclosestwallsegment
            ' FirstStartPoint is the corner where the walk began. The Do loop ends once a segment
            ' starting there is reached again.
            Dim FirstStartPoint As Autodesk.Revit.DB.XYZ = StartPoint
            Dim RemainingSpacing As Double = 0
            Do
                Dim mycumulativespacing As Double = 0
                ' WallDirection is flattened to Z = 0 and normalized, so every step and corner
                ' distance below is a plan distance in feet.
                Dim WallDirection As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(EndPoint.X - StartPoint.X, EndPoint.Y - StartPoint.Y, 0).Normalize()
                Dim LastPointMeasure As Autodesk.Revit.DB.XYZ = StartPoint
                Dim stepwasoverwritten As Boolean = False
                ' A point is taken only while the next step stays strictly short of the segment's
                ' approximate length, so no point lands on the far corner itself.
                While mycumulativespacing + (Spacing - RemainingSpacing) < CurrentWallSegment.GetCurve.ApproximateLength
                    If Not stepwasoverwritten Then
                        LastPointMeasure += (Spacing - RemainingSpacing) * WallDirection
                    Else
                        stepwasoverwritten = False
                    End If
                    mycumulativespacing = mycumulativespacing + Spacing - RemainingSpacing

                    'Cast toward the wall from a point just inside the boundary
                    Dim RayDirection As New Autodesk.Revit.DB.XYZ(WallDirection.Y, -WallDirection.X, WallDirection.Z)
                    ' WallDirection has Z = 0 and unit length, and the turn keeps that length, so
                    ' sources sit 1 ft inside the boundary. Example: boundary point (10,0,0)
                    ' walking +X, mounting height 1.5 and no link offset gives source (10,1,1.5),
                    ' ray (0,-1,0) and BoundaryPoint (10,0,1.5).
                    Dim RaySourcePoint As Autodesk.Revit.DB.XYZ = LastPointMeasure - RayDirection
                    RaySourcePoint = New Autodesk.Revit.DB.XYZ(RaySourcePoint.X - OffsetX, RaySourcePoint.Y - OffsetY, RaySourcePoint.Z + CDbl(MountingHeightBox.Text) - OffsetZ)
                    ' With the default MinDistanceFromCorners of 0, every point strictly inside
                    ' the segment passes. A point too close to either end is not recorded. It is
                    ' pushed forward by MinDistanceFromCorners, and the next pass tests that spot
                    ' again without taking the usual spacing step.
                    If LastPointMeasure.DistanceTo(StartPoint) > MinDistanceFromCorners And LastPointMeasure.DistanceTo(EndPoint) > MinDistanceFromCorners Then
                        RemainingSpacing = 0
                        ReDim Preserve PerimeterRays(RayArraySize)
                        PerimeterRays(RayArraySize).SourcePoint = RaySourcePoint
                        PerimeterRays(RayArraySize).RayDirection = RayDirection
                        PerimeterRays(RayArraySize).IsPerimeterTrace = True
                        ' BoundaryPoint is the boundary point itself, in link coordinates at
                        ' mounting height. GetLocationInfoAtAtRayTrace drops the ray when its hit
                        ' lands more than 0.5 ft from this point.
                        PerimeterRays(RayArraySize).BoundaryPoint = RaySourcePoint + RayDirection
                        PerimeterRays(RayArraySize).SpaceUsed = sw

                        'Increment the counter
                        RayArraySize += 1
                    Else
                        'Too close to a corner: move along the wall by the minimum corner distance
                        LastPointMeasure += MinDistanceFromCorners * WallDirection
                        mycumulativespacing += MinDistanceFromCorners
                        stepwasoverwritten = True
                    End If
                End While
                ' RemainingSpacing carries the distance walked since the last point across the
                ' corner, so spacing is measured along the perimeter and not per segment. Example:
                ' spacing 6 on a 10 ft segment places one point at 6. The leftover (0 + 4) Mod 6 =
                ' 4 puts the next segment's first point 2 ft past its corner.
                RemainingSpacing = (RemainingSpacing + LastPointMeasure.DistanceTo(EndPoint)) Mod Spacing

                'Find the next boundary segment that continues from the current end point
                For Each tempwallsegmentlist As IList(Of Autodesk.Revit.DB.BoundarySegment) In my_loops
                    For Each SubTempWallSegment As Autodesk.Revit.DB.BoundarySegment In tempwallsegmentlist
                        Dim CheckStartPoint As Autodesk.Revit.DB.XYZ = SubTempWallSegment.GetCurve.GetEndPoint(0)
                        Dim CheckEndPoint As Autodesk.Revit.DB.XYZ = SubTempWallSegment.GetCurve.GetEndPoint(1)

                        If CheckStartPoint.IsAlmostEqualTo(EndPoint, 0.000001) And Not CheckEndPoint.IsAlmostEqualTo(StartPoint, 0.000001) Then
                            CurrentWallSegment = SubTempWallSegment
                            StartPoint = CheckStartPoint
                            EndPoint = CheckEndPoint
                            Exit For
                        End If
                        If CheckEndPoint.IsAlmostEqualTo(EndPoint, 0.000001) And Not CheckStartPoint.IsAlmostEqualTo(StartPoint, 0.000001) Then
                            CurrentWallSegment = SubTempWallSegment
                            StartPoint = CheckEndPoint
                            EndPoint = CheckStartPoint
                            Exit For
                        End If
                    Next
                Next
            Loop While Not StartPoint.IsAlmostEqualTo(FirstStartPoint, 0.000001)
        Next

        Return PerimeterRays
    End Function

    'Helper Functions
    Private Function GetLinkTransformXYZ(ByVal MyLink As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.XYZ
        ' Returns the origin of the first link instance whose type name occurs anywhere in
        ' MyLink.PathName, or (0,0,0) when none does. Only translation is returned. Callers add it
        ' to go from link to host coordinates and subtract it for the reverse.
        GetLinkTransformXYZ = New Autodesk.Revit.DB.XYZ(0, 0, 0)
        Dim DocCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim filter2 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_RvtLinks)
        Dim IDSet As ICollection(Of Autodesk.Revit.DB.Element) = DocCollector.WherePasses(filter2).ToElements
        For Each checkinstance As Autodesk.Revit.DB.Element In IDSet
            Dim tempinstance As Autodesk.Revit.DB.Instance = TryCast(checkinstance, Autodesk.Revit.DB.Instance)
            If tempinstance IsNot Nothing Then
                Dim LinkType As Autodesk.Revit.DB.Element = MyDoc.GetElement(tempinstance.GetTypeId)
                Dim tempname As String = LinkType.Name
                If MyLink.PathName.Contains(tempname) Then
                    Dim t2d As Autodesk.Revit.DB.Transform = tempinstance.GetTransform
                    GetLinkTransformXYZ = New Autodesk.Revit.DB.XYZ(t2d.Origin.X, t2d.Origin.Y, t2d.Origin.Z)
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Plan distance from myPoint to the segment from LineStart to LineEnd, with Z ignored.
    ''' Example: segment (0,0)-(4,0) and point (2,3) give param 0.5 and distance 3. Point (6,3)
    ''' gives param 1.5, so the distance to (4,0) is used instead, √13 ≈ 3.61.
    ''' </summary>
    Public Shared Function DistanceFromPointToLineSegment(ByVal myPoint As Autodesk.Revit.DB.XYZ, ByVal LineStart As Autodesk.Revit.DB.XYZ, ByVal LineEnd As Autodesk.Revit.DB.XYZ) As Double

        Dim A As Double = LineStart.X
        Dim B As Double = LineStart.Y
        Dim C As Double = LineEnd.X
        Dim D As Double = LineEnd.Y

        Dim x As Double = myPoint.X
        Dim y As Double = myPoint.Y

        Dim dist As Double
        Dim param As Double
        Dim xx As Double
        Dim yy As Double

        Dim dot As Double = (x - A) * (C - A) + (y - B) * (D - B)
        Dim len_sq As Double = (C - A) * (C - A) + (D - B) * (D - B)
        ' A zero-length segment gives 0/0, so param is NaN. NaN fails the range test, which makes
        ' the result fall back to the distance from the segment's single point.
        param = dot / len_sq

        'xx, yy is closest point

        xx = A + param * (C - A)
        yy = B + param * (D - B)

        ' dist is the cross product divided by len_sq. Multiplying its absolute value by the
        ' square root of len_sq gives cross product over length, the perpendicular distance.
        dist = ((B - y) * (C - A) - (A - x) * (D - B)) / len_sq
        DistanceFromPointToLineSegment = Math.Abs(dist) * Math.Sqrt(len_sq)

        Dim xx2 As Double = xx
        Dim yy2 As Double = yy
        If (param >= 0 AndAlso param <= 1) Then
            'The closest point lies on the segment
        Else
            'Use the nearer line end instead
            Dim dist1 As Double = ((x - A) * (x - A) + (y - B) * (y - B))
            Dim dist2 As Double = ((x - C) * (x - C) + (y - D) * (y - D))
            If dist1 < dist2 Then
                xx2 = A
                yy2 = B
                DistanceFromPointToLineSegment = Math.Sqrt(dist1)
            Else
                xx2 = C
                yy2 = D
                DistanceFromPointToLineSegment = Math.Sqrt(dist2)
            End If
        End If
    End Function

    ''' <summary>
    ''' Refills the family type list with every ElementType of the chosen category. Categories with
    ''' no types, such as placeholders and line styles, leave the list empty and the text blank.
    ''' </summary>
    Private Sub FilterFamilyTypeList()
        'Populate the family type list with only the types of the given category, then set the selected item.
        FamilyTypeComboBox.Items.Clear()

        'Get category from the category string
        Dim GivenCategory As Autodesk.Revit.DB.Category = GetCategoryFromString(CategoriesComboBox.Text)

        'Generate a filtered element collector whose elements are types of the given category
        Dim TempFEC As Autodesk.Revit.DB.FilteredElementCollector
        Dim TempElements As ICollection(Of Autodesk.Revit.DB.Element)
        Try
            TempFEC = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim CategoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(GivenCategory.Id)
            Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            Dim combinedFilter As New Autodesk.Revit.DB.LogicalAndFilter(CategoryFilter, ClassFilter)
            TempElements = TempFEC.WherePasses(combinedFilter).ToElements()
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
            FamilyTypeComboBox.Text = ""
            Exit Sub
        End Try

        'For every element: cast, get and send the name to a string array
        Dim TempFamilyNames() As String
        Dim TempCounter As Integer = 0
        For Each TempElement In TempElements
            Dim TypeElementCast As Autodesk.Revit.DB.FamilySymbol = TryCast(TempElement, Autodesk.Revit.DB.FamilySymbol)
            If TypeElementCast IsNot Nothing Then
                'Redim preserve and grow by one, then fill in with data.
                ReDim Preserve TempFamilyNames(TempCounter)
                ' The "[Family]Type" text must stay in step with the comparisons in
                ' HostClosestWall, which find the type by this exact string.
                TempFamilyNames(TempCounter) = "[" & TypeElementCast.Family.Name & "]" & TypeElementCast.Name
                TempCounter += 1
                Continue For
            End If
            Dim LinearElementCast As Autodesk.Revit.DB.ElementType = TryCast(TempElement, Autodesk.Revit.DB.ElementType)
            If LinearElementCast IsNot Nothing Then
                'Redim preserve and grow by one, then fill in with data.
                ReDim Preserve TempFamilyNames(TempCounter)
                TempFamilyNames(TempCounter) = "[" & LinearElementCast.FamilyName & "]" & LinearElementCast.Name
                TempCounter += 1
                Continue For
            End If
        Next

        'If the list is empty, then set the combobox list to blank, and show an empty content...
        If TempFamilyNames Is Nothing Then
            FamilyTypeComboBox.Text = ""
        Else
            FamilyTypeComboBox.Items.AddRange(TempFamilyNames)
            FamilyTypeComboBox.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Inverse of GetListofCategoriesAndSubcategories. It searches all open documents in order and
    ''' returns the first category or "Parent: Sub" subcategory whose text matches exactly, or
    ''' Nothing.
    ''' </summary>
    Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Autodesk.Revit.DB.Category
        ' F4. Let's start with categories
        GetCategoryFromString = Nothing
        Dim tempdb As Autodesk.Revit.DB.Document
        For Each tempdb In MyApp.Application.Documents
            Dim catlist As Autodesk.Revit.DB.CategoryNameMap = tempdb.Settings.Categories
            Dim cat As Autodesk.Revit.DB.Category
            For Each cat In catlist
                Try
                    If cat.Name = CurrentCategory Then
                        GetCategoryFromString = cat
                        Exit Function
                    End If
                    For Each subcat As Autodesk.Revit.DB.Category In cat.SubCategories
                        Try
                            If (cat.Name & ": " & subcat.Name) = CurrentCategory Then
                                GetCategoryFromString = subcat
                                Exit Function
                            End If
                        Catch ex As Exception
                            Dim StringBuilder As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim StringBuilder As String = ""
                End Try
            Next
        Next
    End Function


    Private Sub DefaultCategoryRadioButton_Click(sender As Object, e As EventArgs)
        FilterFamilyTypeList()
    End Sub

    Private Sub SelectCategoryRadioButton_Click(sender As Object, e As EventArgs)
        FilterFamilyTypeList()
    End Sub

    Private Sub CategoriesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoriesComboBox.SelectedIndexChanged
        FilterFamilyTypeList()
    End Sub

#End Region

    ''' <summary>
    ''' This handler already runs inside InitializeComponent when the designer checks
    ''' RadioButtonPerimeter, so the directions box starts disabled.
    ''' </summary>
    Private Sub RadioButtonPerimeter_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPerimeter.CheckedChanged
        If RadioButtonPerimeter.Checked Then
            GroupBoxDirections.Enabled = False
            GroupBoxPerimeter.Enabled = True
        End If
    End Sub

    Private Sub RadioButtonDirection_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDirection.CheckedChanged
        If RadioButtonDirection.Checked Then
            GroupBoxDirections.Enabled = True
            GroupBoxPerimeter.Enabled = False
        End If

    End Sub
End Class
