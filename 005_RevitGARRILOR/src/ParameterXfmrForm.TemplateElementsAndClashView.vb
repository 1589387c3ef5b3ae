' Turns an element list from a file into the Revit selection. It also finds elements in a view
' whose solids intersect solids of chosen categories in the host model and its linked documents,
' and paints the clashing faces red as analysis results. UseTemplateElementsButton_Click reads ids
' through GetElementIDsFromFile, which parses either a CSV file or an Excel workbook, and passes
' them to the selection and the form's item list. ClashViewAndActivateTempViewTemplate takes each
' element's solid from GetSolidFromElement, narrows candidates in each document first by bounding
' box and then by exact solid intersection, and collects host ids and raised copies of the
' clashing solids. Both paths share the form's MyDoc, progress bar, cancel button and HasCancelled
' flag.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.Windows.Controls
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Visual
Imports DBNull = System.DBNull
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Math
Imports System.Security.AccessControl.FileSystemRights
Imports System.Collections
Imports System.ComponentModel

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Makes the ids listed in the template file the current Revit selection and switches the form
    ''' to show selected items only. Every id read goes into the selection, but only ids that
    ''' resolve to an element in MyDoc are added to ElementsToModifyList. The closing message
    ''' appears even when no template path was given.
    ''' </summary>
    Private Sub UseTemplateElementsButton_Click(sender As Object, e As EventArgs) Handles UseTemplateElementsButton.Click
        Dim CentralPath As String
        ' For a workshared model the central model's path is preferred, and the local path is used
        ' when there is none. The path is read from MyDoc as it stood before the reassignment
        ' below.
        If MyDoc.IsWorkshared Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                CentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        If CentralPath = Nothing Then
            CentralPath = MyDoc.PathName
        End If
        LinkedElementsToModify.Clear()

        MyApp = RevitData.Application
        Dim UIDoc As UIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        UIDoc = MyApp.ActiveUIDocument

        Dim MyElementsList As ICollection(Of ElementId) = New List(Of ElementId)

        ' The selection change runs inside a transaction named Set Selection, which is committed
        ' whether or not a template path was given.
        Dim t As New Autodesk.Revit.DB.Transaction(MyDoc, "Set Selection")
        t.Start()

        Dim RowCounter As Integer = 0
        Dim csvRowData(10000) As String 'temporary variable that holds data from file.  
        Dim innerRowCount As Integer = 0  'just counts function to give numbers to rows like 2, 3 etc.

        Dim myFilteredElements As List(Of ElementId)
        Dim tempEl As Integer
        If TemplatePathTextBox.Text <> "" Then

            myFilteredElements = GetElementIDsFromFile(TemplatePathTextBox.Text)
            ' GetElementIDsFromFile returns Nothing when its header or workbook check fails. In
            ' that case ElementsToModifyList keeps its old contents and the selection is set to
            ' the empty MyElementsList.
            If Not myFilteredElements Is Nothing Then
                ElementsToModifyList.Clear()
                For Each Element As ElementId In myFilteredElements
                    Dim TempElement = MyDoc.GetElement(Element)
                    If TempElement IsNot Nothing Then
                        ElementsToModifyList.Add(TempElement)
                    End If
                    MyElementsList.Add(Element)
                Next
            End If
            UIDoc.Selection.SetElementIds(MyElementsList)
            ' DontRunRefresh stays True across these three control changes and is reset before the
            ' single RefreshItemList call after the commit.
            DontRunRefresh = True
            RadioButton_selecteditemsonly.Checked = True
            PresetsRadioButton.Checked = True
            PresetsComboBox.Text = "All Items"

            DontRunRefresh = False
        Else
            MsgBox("Select a template", , "Select Template")
        End If
        t.Commit()

        RefreshItemList()

        MsgBox("Done setting selection.", , "Use Scheduled Elements as Selection Set")

    End Sub
    ''' <summary>
    ''' Reads element ids from the first column of a CSV file or from column A of an Excel workbook.
    ''' A missing file yields an empty list. A failed header or workbook check jumps past Return, so
    ''' the function returns Nothing. Cells that do not convert with CInt are skipped silently, so
    ''' text or blank rows never stop the read.
    ''' </summary>
    Private Function GetElementIDsFromFile(FileToSearch) As List(Of Autodesk.Revit.DB.ElementId)
        Dim myFilteredElements As New List(Of ElementId)

        If System.IO.File.Exists(FileToSearch) Then
            If FileToSearch.ToLower.EndsWith(".csv") Then
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(CStr(FileToSearch))
                    MyReader.TextFieldType = FileIO.FieldType.Delimited
                    MyReader.Delimiters = New String() {","}
                    MyReader.HasFieldsEnclosedInQuotes = True
                    Dim FirstRow As Boolean = True

                    While Not MyReader.EndOfData
                        Try
                            Dim currentRow As String() = MyReader.ReadFields()
                            ' The header row must start with ElementID in any letter case. A row
                            ' with no fields leaves FirstRow set, so the next row is checked as
                            ' the header instead.
                            If FirstRow Then
                                If currentRow.Count > 0 Then
                                    ' The header cell is kept in the form's ParameterNameToMatch1
                                    ' field.
                                    ParameterNameToMatch1 = currentRow(0)
                                    If ParameterNameToMatch1.ToLower <> "elementid" Then
                                        MsgBox("ElementID column missing from .csv.  Please select a valid .csv file for import.", , "Invalid .csv file")
                                        ExcelCancelButton.Visible = False
                                        ProgressBar1.Visible = False
                                        ProgressBar1.Value = 0
                                        Refresh()
                                        GoTo ExitFunction
                                    Else
                                        FirstRow = False
                                    End If
                                End If
                            Else
                                Try
                                    Dim strLastPartOfFullfilename As String
                                    strLastPartOfFullfilename = currentRow(0)

                                    Try
                                        Dim myid As Integer
                                        ' For example, a row 12345,Wall becomes ElementId 12345,
                                        ' while a row abc,Wall fails CInt and is dropped by the
                                        ' empty Catch.
                                        myid = CInt(strLastPartOfFullfilename)
                                        Dim myElementId As New ElementId(myid)
                                        myFilteredElements.Add(myElementId)
                                    Catch ex As Exception
                                    End Try
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            End If

                        Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                            ' A line the parser cannot split is skipped, and reading goes on with
                            ' the next line.
                            Dim mystring As String = ""
                        End Try
                    End While

                End Using
            Else  'it's not a csv file
                ' Any path not ending in .csv is treated as a workbook and opened minimised. The
                ' form's mExcel fields are used from here on, and mExcelWorksheet being Nothing
                ' afterwards is taken as a failed start.
                InitializeExcel(FileToSearch, True, Excel.XlWindowState.xlMinimized, False)

                Try
                    mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
                Catch ex As Exception
                    Dim mystring As String = ""

                End Try

                If mExcelWorksheet Is Nothing Then
                    MsgBox("Process Cancelled.", , "Excel Initialization Failed")
                    GoTo ExitFunction
                End If


                Dim currentRowNum As Integer = 0
                Dim currentIdValue As String
                Dim numColumns As Integer = 7
                Try
                    ' Reading starts at row 7 of column A, because the row number is currentRowNum
                    ' + 7, and it stops at the first empty cell. Ids in A7 to A20 with A21 blank
                    ' give 14 reads.
                    While ConvertToString(mExcelWorksheet.Range("A" & currentRowNum + numColumns).Value) <> ""

                        currentIdValue = ConvertToString(mExcelWorksheet.Range("A" & currentRowNum + numColumns).Value)
                        Try
                            Dim myElementId As New ElementId(CInt(currentIdValue))
                            myFilteredElements.Add(myElementId)
                        Catch ex As Exception
                        End Try

                        currentRowNum = currentRowNum + 1
                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' Before the workbook is closed, its window and screen updating are restored. If
                ' the first window cannot be shown, every window is tried, and any errors are
                ' ignored.
                Try
                    mExcelWorkbook.Windows(1).Visible = True
                Catch ex As Exception
                    Try
                        For Each Window As microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                            Window.Visible = True
                        Next
                    Catch ex2 As Exception

                    End Try
                End Try

                Try
                    mExcelApplication.ScreenUpdating = True
                Catch ex As Exception
                    Dim mystring As String
                    mystring = ""
                End Try

                ' The workbook is saved and closed. Excel quits only when it holds no other open
                ' workbook, and ReleaseExcel runs in either case.
                mExcelWorkbook.Save()
                mExcelWorkbook.Close()

                If mExcelApplication.Workbooks.Count = 0 Then
                    mExcelApplication.Quit()
                End If

                ReleaseExcel()
            End If 'If FileToSearch.ToLower.EndsWith(".csv") Then
        Else

        End If
        Return myFilteredElements
ExitFunction:
    End Function

    Private Sub ClashViewButton_Click(sender As Object, e As EventArgs) Handles ClashViewButton.Click
        ClashViewAndActivateTempViewTemplate(MyDoc.ActiveView)

    End Sub
    ''' <summary>
    ''' Finds clashes for elements visible in ViewToClash, shows them as analysis results in that
    ''' view, and selects the clashing host elements. The user picks the categories to test against;
    ''' when none are picked, only a message appears. Each element's solid is tested against every
    ''' document in ListOfAllDocuments, with the linked documents first and MyDoc last.
    ''' </summary>
    Private Sub ClashViewAndActivateTempViewTemplate(ViewToClash As DB.View)
        Dim collector As New FilteredElementCollector(MyDoc, ViewToClash.Id)
        ' Only model elements of the host document visible in the view are tested. Element types
        ' and view-specific elements are left out.
        Dim elements As ICollection(Of Element) = collector.WhereElementIsViewIndependent.WhereElementIsNotElementType.ToElements()

        Dim CategoryIDs As New List(Of ElementId)
        Dim CategorySelectorForm2 As New CategorySelector2(RevitData)
        ' ShowDialog blocks until the selector closes, and its SelectedCategories decide which
        ' categories count as clash partners.
        CategorySelectorForm2.ShowDialog()

        For Each SelectedCategory As Autodesk.Revit.DB.Category In CategorySelectorForm2.SelectedCategories
            CategoryIDs.Add(SelectedCategory.Id)
        Next

        If CategoryIDs.Count = 0 Then
            MsgBox("Select one or more categories to clash against.", , "No Categories Selected")
        Else
            Dim multiCategoryFilter = New ElementMulticategoryFilter(CategoryIDs)


            Dim ListOfAllDocuments As List(Of Document) = New List(Of Document)
            For Each DocumentItem As Document In ListOfLinkedDocs
                ListOfAllDocuments.Add(DocumentItem)
            Next
            ListOfAllDocuments.Add(MyDoc)

            ' The bar counts elements of the view, not element and document pairs.
            ProgressBar1.Maximum = elements.Count
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ExcelCancelButton.Visible = True
            HasCancelled = False
            Dim RowCounter As Integer = 0
            Refresh()

            Dim FinalListOfIntersectingElementIDs As ICollection(Of ElementId) = New List(Of ElementId)
            Dim FinalListOfSolids As List(Of Solid) = New List(Of Solid)
            Dim geoOptions As Options
            geoOptions = MyDoc.Application.Create.NewGeometryOptions()
            geoOptions.ComputeReferences = True
            geoOptions.DetailLevel = Autodesk.Revit.DB.ViewDetailLevel.Fine
            geoOptions.IncludeNonVisibleObjects = False

            For Each CurrentElement As Autodesk.Revit.DB.Element In elements 'iterate over current document first

                If HasCancelled Then
                    MsgBox("User Cancelled.", , "User Cancelled")
                    HasCancelled = False
                    ProgressBar1.Visible = False
                    ExcelCancelButton.Visible = False
                    ProgressBar1.Value = 0
                    Refresh()
                    Exit For
                End If
                RowCounter += 1
                ProgressBar1.Value = RowCounter
                ' Every 10 elements the bar is repainted, and DoEvents lets queued clicks run, so
                ' a click on the cancel button can be handled while this loop runs. HasCancelled
                ' is checked at the top of each pass.
                If RowCounter Mod 10 = 0 Then
                    ProgressBar1.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                End If


                Dim DocTransform As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.Identity

                Dim CurrentElementSolid As Autodesk.Revit.DB.Solid = Nothing
                CurrentElementSolid = GetSolidFromElement(CurrentElement, geoOptions)

                ' Elements for which GetSolidFromElement finds no solid are skipped, but they
                ' still advance the progress bar.
                If CurrentElementSolid Is Nothing Then
                    Continue For
                Else
                    Dim GeomTrans As Autodesk.Revit.DB.Transform
                    ' An element from another document is moved into host coordinates by its link
                    ' transform, while elements from MyDoc keep their coordinates.
                    If CurrentElement.Document.PathName <> MyDoc.PathName Then
                        GeomTrans = GetLinkTransform(CurrentElement.Document)
                        CurrentElementSolid = SolidUtils.CreateTransformed(CurrentElementSolid, GeomTrans)
                    End If


                End If

                Dim CurrentElementOutline As DB.Outline
                Dim CurrentElementBBox As DB.BoundingBoxXYZ = CurrentElementSolid.GetBoundingBox
                If CurrentElementBBox Is Nothing Then
                    Continue For
                Else
                    ' The solid's box is given in its own frame, so adding Transform.Origin moves
                    ' Min and Max into model coordinates. For example, Min (0,0,0) with origin
                    ' (10,5,0) gives (10,5,0).
                    Dim MinPoint As XYZ = cleanPoint(CurrentElementBBox.Min + CurrentElementBBox.Transform.Origin)
                    Dim MaxPoint As XYZ = cleanPoint(CurrentElementBBox.Max + CurrentElementBBox.Transform.Origin)

                    CurrentElementOutline = New Outline(MinPoint, MaxPoint)


                End If

                ' This quick box pre-check is built once per element for the host document; each
                ' linked document gets its own filter below.
                Dim bbFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(CurrentElementOutline)
                'iterate over documents

                Dim modifiedFilteredElementCollector As FilteredElementCollector

                For Each myDocument In ListOfAllDocuments 'From the list of documents submitted, filter for and list intersecting elements

                    ' A linked document is searched in its own coordinates, so the solid and its
                    ' box are first taken back through the link's transform.
                    DocTransform = Autodesk.Revit.DB.Transform.Identity
                    Dim DocSolid As Solid = CurrentElementSolid
                    Dim DocBBFilter As BoundingBoxIntersectsFilter = bbFilter
                    If myDocument.PathName <> MyDoc.PathName Then
                        DocTransform = GetLinkTransform(myDocument)
                        DocSolid = SolidUtils.CreateTransformed(CurrentElementSolid, DocTransform.Inverse)
                        Dim DocBBox As DB.BoundingBoxXYZ = DocSolid.GetBoundingBox
                        DocBBFilter = New BoundingBoxIntersectsFilter(New Outline(cleanPoint(DocBBox.Min + DocBBox.Transform.Origin), cleanPoint(DocBBox.Max + DocBBox.Transform.Origin)))
                    End If
                    Dim innerElementFilter As ElementFilter = New ElementIntersectsSolidFilter(DocSolid)
                    ' The category and box filters run before ElementIntersectsSolidFilter, so the
                    ' slower exact solid test only sees elements whose box already overlaps.
                    modifiedFilteredElementCollector = (New FilteredElementCollector(myDocument)).WhereElementIsNotElementType.WherePasses(multiCategoryFilter).WherePasses(DocBBFilter).WherePasses(innerElementFilter)
                    Dim SecondarySolid As Solid
                    For Each innerElement7 As Element In modifiedFilteredElementCollector

                        ' An element always intersects its own solid. Without this skip, every
                        ' element would report itself as a clash. A linked element with the same
                        ' id number is another element and is not skipped.
                        If innerElement7.Id = CurrentElement.Id AndAlso innerElement7.Document.Equals(CurrentElement.Document) Then
                            'segments do clash sometimes
                            Continue For
                        End If

                        SecondarySolid = GetSolidFromElement(innerElement7, geoOptions)

                        ' Only ids from MyDoc are collected, so a linked partner contributes its
                        ' solid but no id. The Contains check keeps each id once when an element
                        ' clashes with several partners.
                        If innerElement7.Document.PathName = MyDoc.PathName Then
                            If FinalListOfIntersectingElementIDs.Contains(innerElement7.Id) = False Then
                                FinalListOfIntersectingElementIDs.Add(innerElement7.Id)
                            End If
                        Else 'it is a linked element that clashes
                        End If

                        ' The tested element is added only after at least one partner is found, so
                        ' elements without clashes are never selected.
                        If CurrentElement.Document.PathName = MyDoc.PathName Then
                            If FinalListOfIntersectingElementIDs.Contains(CurrentElement.Id) = False Then
                                FinalListOfIntersectingElementIDs.Add(CurrentElement.Id)
                            End If
                        End If
                        ' Each clashing solid is lifted 0.01 feet, a linked one after being moved
                        ' to where its link stands. CurrentElementSolid is lifted again for every
                        ' partner found, so three partners raise it 0.03 and add three copies to
                        ' FinalListOfSolids.
                        Dim MyTransform As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(New XYZ(0, 0, 0.01))

                        If SecondarySolid IsNot Nothing Then
                            SecondarySolid = SolidUtils.CreateTransformed(SecondarySolid, MyTransform.Multiply(DocTransform))
                            FinalListOfSolids.Add(SecondarySolid)
                        End If

                        If CurrentElementSolid IsNot Nothing Then
                            CurrentElementSolid = SolidUtils.CreateTransformed(CurrentElementSolid, MyTransform)
                            FinalListOfSolids.Add(CurrentElementSolid)
                        End If

                    Next

                Next
            Next
            ExcelCancelButton.Visible = False
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
            ' With no host ids, the view is left untouched and no transaction is opened.
            If FinalListOfIntersectingElementIDs.Count <> 0 Then

                Dim SolidOverrideGraphicSettings As Autodesk.Revit.DB.OverrideGraphicSettings = New Autodesk.Revit.DB.OverrideGraphicSettings
                Dim MyRedColor As Autodesk.Revit.DB.Color
                MyRedColor = New DB.Color(255, 0, 0)
                SolidOverrideGraphicSettings.SetProjectionLineColor(MyRedColor)
                SolidOverrideGraphicSettings.SetProjectionLineWeight(4)

                Dim SolidFillPatternElement As Element

                Try
                    ' A fill pattern whose name contains Solid is preferred. When none exists,
                    ' First throws and the first fill pattern of any name is taken instead.
                    SolidFillPatternElement = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.FillPatternElement)).Where(Function(q) q.Name.Contains("Solid")).First
                Catch ex As Exception
                    SolidFillPatternElement = (New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.FillPatternElement))).First
                End Try

                SolidOverrideGraphicSettings.SetHalftone(False)
                SolidOverrideGraphicSettings.SetSurfaceTransparency(0)


                Dim RedColor As DB.Color = New DB.Color(122, 0, 0)

                SolidOverrideGraphicSettings.SetSurfaceForegroundPatternId(SolidFillPatternElement.Id)
                SolidOverrideGraphicSettings.SetSurfaceForegroundPatternColor(RedColor)
                SolidOverrideGraphicSettings.SetCutForegroundPatternId(SolidFillPatternElement.Id)

                SolidOverrideGraphicSettings.SetCutForegroundPatternColor(RedColor)

                Dim uidoc As UIDocument = MyApp.ActiveUIDocument
                ' An exception on the way rolls the transaction back before it is passed on, so no
                ' transaction is left open.
                Dim t As Transaction = New Transaction(MyDoc, "Show Clashes In View")
                t.Start()
                Try


                ' The view's spatial field manager holds the analysis results. One is created with
                ' a single value per point when the view has none, and Clear drops results from an
                ' earlier run, so only the current clashes show.
                Dim rcManager As DB.Analysis.SpatialFieldManager = DB.Analysis.SpatialFieldManager.GetSpatialFieldManager(ViewToClash)
                If rcManager Is Nothing Then
                    rcManager = DB.Analysis.SpatialFieldManager.CreateSpatialFieldManager(ViewToClash, 1)
                End If
                rcManager.Clear()

                rcManager.ResultsVisibleInView = True


                ' A result schema named RF Clashes is reused when it is already registered.
                ' Otherwise a new schema is registered and its index kept for the face colouring
                ' below.
                Dim myList As List(Of Integer) = rcManager.GetRegisteredResults
                Dim resultSchemaIndex As Integer = -1
                For Each rsi As Integer In myList
                    Dim ars As DB.Analysis.AnalysisResultSchema = rcManager.GetResultSchema(rsi)
                    If ars.Name = "RF Clashes" Then
                        resultSchemaIndex = rsi
                    End If
                Next

                If resultSchemaIndex <> -1 Then
                    Dim myIndexList As New List(Of Integer)
                    myIndexList = rcManager.GetRegisteredResults
                    If Not myIndexList.Contains(resultSchemaIndex) Then
                        resultSchemaIndex = -1
                    End If
                End If
                If resultSchemaIndex = -1 Then
                    Dim schema As New Autodesk.Revit.DB.Analysis.AnalysisResultSchema("RF Clashes", "RF Clashes")

                    resultSchemaIndex = rcManager.RegisterResult(schema)
                End If

                ' The display style is applied through the view's analysis display style
                ' parameter; views without that parameter keep their current style.
                Dim CategoryParam = ViewToClash.Parameter(BuiltInParameter.VIS_GRAPHICS_ANALYSIS_DISPLAY_STYLE)

                If CategoryParam IsNot Nothing Then
                    ' A style named RFClashDisplay is reused when it is found with a positive id.
                    ' Otherwise one is created with the same solid red for min and max colour, no
                    ' grid lines and no legend, so every result face shows as one flat red.
                    Dim MyAnalysisDisplayStyleElementId As ElementId = DB.Analysis.AnalysisDisplayStyle.FindByName(ViewToClash.Document, "RFClashDisplay")
                    Dim AnalysisDisplayStyleElementIdAlreadySet As Boolean = False
                    If MyAnalysisDisplayStyleElementId IsNot Nothing Then
                        If MyAnalysisDisplayStyleElementId.IntegerValue > 0 Then
                            CategoryParam.Set(MyAnalysisDisplayStyleElementId)
                            AnalysisDisplayStyleElementIdAlreadySet = True
                        End If
                    End If

                    If Not AnalysisDisplayStyleElementIdAlreadySet Then
                        Dim AnalysisDisplayColoredSurfaceSettings As New Autodesk.Revit.DB.Analysis.AnalysisDisplayColoredSurfaceSettings()
                        AnalysisDisplayColoredSurfaceSettings.ShowGridLines = False
                        AnalysisDisplayColoredSurfaceSettings.GridColor = New DB.Color(0, 255, 0) 'Green color

                        Dim AnalysisDisplayColorSettings As New Autodesk.Revit.DB.Analysis.AnalysisDisplayColorSettings
                        AnalysisDisplayColorSettings.ColorSettingsType = Autodesk.Revit.DB.Analysis.AnalysisDisplayStyleColorSettingsType.SolidColorRanges
                        AnalysisDisplayColorSettings.MinColor = New DB.Color(&HFF, &H0, &H0)
                        AnalysisDisplayColorSettings.MaxColor = New DB.Color(&HFF, &H0, &H0)

                        Dim AnalysisDisplayLegendSettings As New Autodesk.Revit.DB.Analysis.AnalysisDisplayLegendSettings
                        AnalysisDisplayLegendSettings.NumberOfSteps = 1
                        AnalysisDisplayLegendSettings.ShowLegend = False

                        Dim AnalysisDisplayStyle As DB.Analysis.AnalysisDisplayStyle = DB.Analysis.AnalysisDisplayStyle.CreateAnalysisDisplayStyle(ViewToClash.Document, "RFClashDisplay", AnalysisDisplayColoredSurfaceSettings, AnalysisDisplayColorSettings, AnalysisDisplayLegendSettings)
                        CategoryParam.set(AnalysisDisplayStyle.Id)
                    End If

                End If

                ' Every face of each collected solid, including the repeated copies of a tested
                ' element, is passed to ColorElementFace with the value 100 and the schema index
                ' found above.
                For Each mysolid As Solid In FinalListOfSolids
                    Dim myFaces As DB.FaceArray = mysolid.Faces

                    For Each hostingFace As DB.Face In myFaces
                        ColorElementFace(MyDoc, hostingFace, 100, ViewToClash, rcManager, resultSchemaIndex)
                    Next
                Next

                ' FinishedInitializing is set True on the first run that reaches this point.
                If FinishedInitializing = False Then
                    FinishedInitializing = True
                End If


                ' The clashing host elements become the selection inside the same transaction,
                ' before Commit.
                uidoc.Selection.SetElementIds(FinalListOfIntersectingElementIDs)

                Catch
                    t.RollBack()
                    t.Dispose()
                    Throw
                End Try
                t.Commit()
            Else
                MsgBox("0 Clashing Elements Found in Current Model to Highlight.", , "No Elements to Highlight")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns one solid from the element's geometry, or Nothing when it has none. A top-level
    ''' solid with edges ends the search at once, while a solid without edges is only kept until
    ''' another solid is found. Solids inside a GeometryInstance are read from GetInstanceGeometry,
    ''' which gives them in model coordinates. Exit For there leaves only the inner loop, so a later
    ''' top-level object can still replace the chosen solid. An element made of several solids
    ''' brings only one of them to the clash test.
    ''' </summary>
    Private Function GetSolidFromElement(ByVal CurrentElement As Autodesk.Revit.DB.Element, ByVal m_geoOptions As Options) As Autodesk.Revit.DB.Solid
        Dim SolidToReturn As Autodesk.Revit.DB.Solid = Nothing
        Dim elemGeom As Autodesk.Revit.DB.GeometryElement = CurrentElement.Geometry(m_geoOptions)

        If elemGeom IsNot Nothing Then
            For Each geomObj As Autodesk.Revit.DB.GeometryObject In elemGeom
                Dim geomSolid As Autodesk.Revit.DB.Solid = TryCast(geomObj, Autodesk.Revit.DB.Solid)
                If (geomSolid IsNot Nothing) Then
                    SolidToReturn = geomSolid
                    If Not SolidToReturn.Edges.IsEmpty Then
                        Exit For
                    End If
                End If
                Dim geomInstance As Autodesk.Revit.DB.GeometryInstance = TryCast(geomObj, Autodesk.Revit.DB.GeometryInstance)
                If (geomInstance IsNot Nothing) Then
                    Dim GeomElement As Autodesk.Revit.DB.GeometryElement = geomInstance.GetInstanceGeometry()
                    If (GeomElement IsNot Nothing) Then

                        For Each geomObj2 As Autodesk.Revit.DB.GeometryObject In GeomElement
                            Dim geomsolid2 As Autodesk.Revit.DB.Solid = TryCast(geomObj2, Autodesk.Revit.DB.Solid)
                            If (geomsolid2 IsNot Nothing) Then
                                SolidToReturn = geomsolid2
                                If Not SolidToReturn.Edges.IsEmpty Then
                                    Exit For
                                End If
                            End If

                        Next

                    End If
                End If
            Next
        End If
        Return SolidToReturn
    End Function

End Class
