' Handles three actions of the parameter form: finding clashes between the working element list
' and chosen categories, writing a CSV of parameter values, and exporting every sheet to a
' combined PDF. The clash search tests each element in ElementsToModifyList against candidates
' from the document picked in a selector. It then adds linked clash partners back to that list,
' isolates host clashes through CoordinateIn3DView, selects them and rebuilds the item list. The
' CSV export turns the same list into a parameter array with TransferElementSetToParameterArray,
' then writes a quoted header and rows and opens the result. Long loops share ProgressBar1,
' ExcelCancelButton and the HasCancelled flag, and LastUsedExportFilePath carries the folder and
' name from one export to the next.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The two Declare overloads differ only in the handle parameter type, so the argument type at
    ''' the call site decides which one binds.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    ''' <summary>
    ''' Solid-intersection clash search: a solid taken from each working element filters elements of
    ''' the selected categories in the selected document, and the results drive a 3D view, the Revit
    ''' selection and the item list.
    ''' </summary>
    Private Sub FindClashes3DView()
        Dim AllowedCategoryList As New List(Of ElementId)
        Dim MyCategorySelector As New CategorySelector2(RevitData)
        ' ShowDialog blocks until the selector closes; if no categories come back, the list stays
        ' empty and the method returns just below.
        MyCategorySelector.ShowDialog()

        For Each myCat As Category In MyCategorySelector.SelectedCategories
            AllowedCategoryList.Add(myCat.Id)
        Next

        If AllowedCategoryList.Count = 0 Then
            MsgBox("Select one or more categories to clash against.", vbOKOnly, "No Categories Selected")
            Exit Sub
        End If
        ' Clash candidates come from the document chosen in the selector, which need not be MyDoc.
        Dim _3dViewDoc As Document = MyCategorySelector.SelectedDocument
        ' Built once and reused in every element's collector.
        Dim SelectedCategoriesFilter As New ElementMulticategoryFilter(AllowedCategoryList)

        'Get list of all Link Instance elements in Project
        ' Retrieve linked instances
        Dim collector As New FilteredElementCollector(MyDoc)
        Dim LinkedInstances As IList(Of Element)
        LinkedInstances = collector.OfCategory(BuiltInCategory.OST_RvtLinks) _
                                   .OfClass(GetType(RevitLinkInstance)) _
                                   .ToElements()

        ' The maximum is the element count before the loop; linked elements are only appended
        ' after the loop finishes, so the bar never overruns.
        ProgressBar1.Maximum = ElementsToModifyList.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False
        Dim ProgCurrent = 0
        ' Repaints so the progress bar and cancel button show before the long loop starts.
        Me.Refresh()


        ' Set up geometry options to include linked model geometry
        Dim geomOptions As Options = MyDoc.Application.Create.NewGeometryOptions()
        ' Fine detail gives the fullest solids for the intersection test, and invisible geometry
        ' is left out so hidden helper solids do not create clashes.
        geomOptions.ComputeReferences = True
        geomOptions.DetailLevel = ViewDetailLevel.Fine
        geomOptions.IncludeNonVisibleObjects = False

        ' Initialize a list to hold all clashing elements
        Dim allClashElements As ICollection(Of ElementId) = New List(Of ElementId)
        ' Linked clash partners are held as Element objects because their ids belong to another
        ' document; they are appended to ElementsToModifyList only after the For Each over that
        ' list ends, since changing a collection during its own For Each throws.
        Dim AllLinkedClashElements As New List(Of Element)
        AllLinkedClashElements.Clear()
        ' Iterate through each selected element
        For Each element As Element In ElementsToModifyList
            ' Cancellation is checked once per element; after Exit For, the clashes found so far
            ' are still selected and shown.
            If HasCancelled Then
                MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If
            ProgCurrent += 1
            ProgressBar1.Value = ProgCurrent
            ' Pumping messages every tenth element lets a cancel click set HasCancelled; 250
            ' elements give 25 pumps.
            If ProgCurrent Mod 10 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            ' Stays identity unless the element comes from another document.
            Dim MyTransform As Transform = Transform.Identity
            Dim elementSolid As Solid
            elementSolid = Nothing

            ' Only for selected instances
            Dim elementGeometry As GeometryElement = element.get_Geometry(geomOptions)

            ' Find a valid solid geometry object
            If elementGeometry IsNot Nothing Then
                ' The first solid that has edges ends the search, and a solid without edges is
                ' only kept as a fallback while searching goes on.
                For Each geomObject As GeometryObject In elementGeometry
                    ' Check for a solid geometry object
                    Dim solider As Solid = TryCast(geomObject, Solid)
                    If solider IsNot Nothing Then
                        elementSolid = solider
                        ' Edgeless solids, such as empty ones, make the element-intersects filter
                        ' useless, so the search continues past them.
                        If Not elementSolid.Edges.IsEmpty Then
                            Exit For ' Found a valid solid
                        End If
                    End If

                    ' If it's a GeometryInstance, get its instance geometry
                    Dim instance As GeometryInstance = TryCast(geomObject, GeometryInstance)
                    If instance IsNot Nothing Then
                        ' Instance geometry is already placed at the instance's position, so no
                        ' extra transform is applied here.
                        Dim instanceGeometry As GeometryElement = instance.GetInstanceGeometry()
                        If instanceGeometry IsNot Nothing Then
                            ' Exit For inside this loop leaves only the symbol loop; the outer
                            ' loop continues and a later geometry object can still replace the
                            ' solid.
                            For Each symbolGeomObject As GeometryObject In instanceGeometry
                                Dim symbolSolid As Solid = TryCast(symbolGeomObject, Solid)
                                If symbolSolid IsNot Nothing Then
                                    elementSolid = symbolSolid
                                    If Not elementSolid.Edges.IsEmpty Then
                                        Exit For ' Found a valid solid in the instance geometry
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

            End If
            ' Elements with no solid at all take no part in the clash test.
            If elementSolid IsNot Nothing Then


                ' Documents are told apart by PathName; a solid from another document is moved by
                ' the transform GetLinkTransform returns, so it lines up with the candidate
                ' elements.
                If element.Document.PathName <> MyDoc.PathName Then
                    MyTransform = GetLinkTransform(element.Document)
                    elementSolid = SolidUtils.CreateTransformed(elementSolid, MyTransform)
                End If


                    ' The solid's box gives a cheap prefilter before the exact solid test.
                    Dim elementSolidBoundingBox As BoundingBoxXYZ = elementSolid.GetBoundingBox()
                    If elementSolidBoundingBox Is Nothing Then
                        Continue For ' Skip if bounding box is not available
                    End If

                    ' Both corners are shifted by the box transform's origin: Min (0,0,0), Max
                    ' (2,1,3) and origin (10,5,0) give the outline (10,5,0) to (12,6,3).
                    Dim SelectedElementOutline As New Outline(elementSolidBoundingBox.Min + elementSolidBoundingBox.Transform.Origin, elementSolidBoundingBox.Max + elementSolidBoundingBox.Transform.Origin)
                    'Create bounding box filter for bounding box around Selected element.  Only find objects in Filtered Element Collector within box
                    Dim eBBfilter As New BoundingBoxIntersectsFilter(SelectedElementOutline)
                    Dim eSolidfilter As New ElementIntersectsSolidFilter(elementSolid)
                    ' Type elements are excluded, and each candidate must pass the category, box
                    ' and solid filters, so only instances whose geometry meets the solid remain.
                    Dim ClashElements As FilteredElementCollector = New FilteredElementCollector(_3dViewDoc).WhereElementIsNotElementType().WherePasses(SelectedCategoriesFilter).WherePasses(eBBfilter).WherePasses(eSolidfilter)

                    For Each ClashElement As Element In ClashElements
                        ' An element always intersects its own solid, so a match on its own Id is
                        ' skipped.
                        If ClashElement.Id = element.Id Then
                            Continue For
                        End If
                        ' Host clashes are kept as ids with duplicates removed by Contains; linked
                        ' clashes are kept as elements and can repeat when several source elements
                        ' hit the same one.
                        If ClashElement.Document.PathName = MyDoc.PathName Then
                            If Not allClashElements.Contains(ClashElement.Id) Then
                                allClashElements.Add(ClashElement.Id)
                            End If

                        Else
                            AllLinkedClashElements.Add(ClashElement)
                        End If
                        ' The source element is recorded only when it has at least one partner and
                        ' belongs to the host model, so wall A touching pipe B records both ids.
                        If element.Document.PathName = MyDoc.PathName Then
                            If Not allClashElements.Contains(element.Id) Then
                                allClashElements.Add(element.Id)
                            End If
                        End If
                    Next

            End If
        Next
        ' Linked partners join the working list here so the refreshed item list can show them even
        ' though they cannot be selected in the host.
        For Each MyLinkedElement As Element In AllLinkedClashElements
            ElementsToModifyList.Add(MyLinkedElement)
        Next
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        ' When every clash is in a linked model, nothing can be highlighted and the method stops,
        ' but the linked partners have already been added to the list.
        If allClashElements.Count = 0 Then
            MsgBox("0 Clashing Elements Found in Current Model to Highlight.", vbOKOnly, "No Elements to Highlight")
            Exit Sub
        End If
        ' Only host ids go to the 3D view step.
        Call CoordinateIn3DView(allClashElements)
        If Not FinishedInitializing Then
            FinishedInitializing = True
        End If

        'Get the active UI document.
        Dim uiDoc As Autodesk.Revit.UI.UIDocument = MyApp.ActiveUIDocument

        'Select new list of elements
        Dim t1 As Transaction
        ' The selection change is wrapped in its own transaction on MyDoc.
        t1 = New Transaction(MyDoc, "Set Clash Elements as Selection")
        t1.Start()
        uiDoc.Selection.SetElementIds(allClashElements)
        t1.Commit()
        ' DontRunRefresh holds off refreshes while the filter controls are reset, so the list is
        ' rebuilt once at the end from the final settings.
        DontRunRefresh = True
        IncludeLinkedFilesCheckBox.Checked = False
        RadioButton_selecteditemsonly.Checked = True
        PresetsRadioButton.Checked = True
        PresetsComboBox.Text = "All Items"
        DontRunRefresh = False
        Call RefreshItemList()

        Dim message As String =
    "Finished creating 3D view(s)." & vbCrLf & vbCrLf &
    "Check the Project Browser for newly created view(s)."
        ' Shown modeless, so Revit stays usable while the notice is open.
        Dim MyModelessMessage As New ModelessMessage(message, "Finished Creating 3D View(s)", 0.75, 4)
        MyModelessMessage.StartPosition = FormStartPosition.Manual

        Try
            ' Places the notice in the bottom-right corner of the working area: an area 1920 by
            ' 1040 and a form 400 by 150 give (1520, 890); on an exception it still shows at its
            ' default location.
            Dim workingArea As System.Drawing.Rectangle = Screen.GetWorkingArea(MyModelessMessage)
            MyModelessMessage.Location = New System.Drawing.Point(workingArea.Right - MyModelessMessage.Size.Width, workingArea.Bottom - MyModelessMessage.Size.Height)
        Catch ex As Exception
            Dim blah As String = ex.Message
        End Try


        MyModelessMessage.Show()

    End Sub
    ''' <summary>
    ''' Validates the inputs, picks a start folder and file name, asks for the path, gathers the
    ''' parameter names, builds the value array and writes it as quoted CSV, then opens the file.
    ''' </summary>
    Private Sub ExportToCSVButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToCSVButton.Click
        ' Stays True while the export runs and is cleared at the end or when the user gives up
        ' after a write failure.
        ExportingToCSV = True

        FinishedLabel.Visible = False

        DebugID = "RFT1"

        ' Several selected schedules are handed off entirely to the multi-schedule export.
        If RadioButtonScheduledParams.Checked And ListBoxSchedules.SelectedItems.Count > 1 Then
            ExportMultipleSchedulesToCSV()
            Exit Sub
        End If

        If (RadioButtonSelectedParams.Checked) And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No parameters selected for export.", vbOKOnly, "Select Parameters for Export")
            Exit Sub
        End If
        If RadioButtonScheduledParams.Checked And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No schedule selected for parameter export.", vbOKOnly, "Select Scheduled Parameters for Export")
            Exit Sub
        End If

        If ElementsToModifyList.Count = 0 Then
            MsgBox("No elements selected for export." & vbCrLf & vbCrLf &
                   "Select elements in Revit or use the 'Filter' tab to create a selection set.", vbOKOnly, "Select Elements for Export")
            Exit Sub
        End If

        ExcelCancelButton.Visible = True
        HasCancelled = False
        ProgressBar1.Visible = True
        Dim saveFileDialog1 As New SaveFileDialog()

        ' Personal resolves to the user's Documents folder.
        Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim SaveInitialDirectory As String = UserProfilePath & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(SaveInitialDirectory)
        Dim SaveInitialDirectoryPart As String

        ' The start folder is the folder of the central model, or of the local file when no
        ' central path is known, plus an Excel Exports subfolder.
        If UseProjectPathCheckBox.Checked Then
            ' Get path of current project then get central location and put in "Excel Exports" folder under that path.

            Dim ProjectCentralFilePath As String = Nothing
            If MyDoc.IsWorkshared Then
                ' If central is nothing, the document is not workshared.
                ' Or it could be workshared and never be synced with central.
                If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
                    ProjectCentralFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
                End If
            End If

            Dim ProjectFilePath As String = MyDoc.PathName

            Dim CentralPathToUse As String
            ' In Visual Basic a string compared with Nothing is treated as empty, so this tests
            ' for a non-empty central path.
            If ProjectCentralFilePath <> Nothing Then
                CentralPathToUse = ProjectCentralFilePath
            Else
                CentralPathToUse = ProjectFilePath
            End If

            Dim sLen As Integer
            sLen = Len(CentralPathToUse)
            Dim CharCounter As Integer
            Dim FolderEnd As Integer
            ' Finds the last slash or backslash, counted from 1: "C:\Proj\A.rvt" gives FolderEnd 8
            ' and the folder "C:\Proj\".
            For CharCounter = 1 To sLen
                If Mid(CentralPathToUse, CharCounter, 1) = "\" Or Mid(CentralPathToUse, CharCounter, 1) = "/" Then
                    FolderEnd = CharCounter
                End If
            Next
            SaveInitialDirectoryPart = ""
            Dim DirectoryToUse As String = ""
            ' An unsaved document has an empty PathName, so FolderEnd stays 0 and the default
            ' BradeRia folder is used.
            If FolderEnd > 0 Then
                SaveInitialDirectoryPart = Mid(CentralPathToUse, 1, FolderEnd)

            Else
                SaveInitialDirectoryPart = SaveInitialDirectory
            End If
            DirectoryToUse = SaveInitialDirectoryPart & "Excel Exports\"
            ' A failed folder creation is swallowed; the Exists check then falls back to the
            ' parent folder.
            Try
                My.Computer.FileSystem.CreateDirectory(DirectoryToUse)
            Catch ex As Exception
                Dim CentralFolder As String = ""
            End Try


            If IO.Directory.Exists(DirectoryToUse) Then
                SaveInitialDirectoryPart = DirectoryToUse
            End If

        Else
            'Initial directory = last used folder or, if none, the default folder.
            If LastUsedExportFilePath <> "" Then
                ' Reuses the folder of the previous export.
                SaveInitialDirectoryPart = ExtractFolderFromPath(LastUsedExportFilePath)
            Else
                SaveInitialDirectoryPart = SaveInitialDirectory
            End If


        End If

        ' The default name is the selected schedule's name, otherwise the last export's name with
        ' .xlsx switched to .csv, otherwise a fixed name.
        If RadioButtonScheduledParams.Checked And Not (ListBoxSchedules.SelectedItem Is Nothing) Then
            saveFileDialog1.FileName = ListBoxSchedules.SelectedItem.ToString & ".csv"
        Else
            If LastUsedExportFilePath <> "" Then
                saveFileDialog1.FileName = ExtractFilename(LastUsedExportFilePath.Replace(".xlsx", ".csv"))
            Else
                saveFileDialog1.FileName = "ParameterTransformerExport.csv"
            End If
        End If

        saveFileDialog1.InitialDirectory = SaveInitialDirectoryPart
        saveFileDialog1.Filter = "CSV (Comma Delimited)|*.csv|All files (*.*)|*.*"

        Dim result As DialogResult = saveFileDialog1.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then

            ' The chosen path is kept for the next export's folder and name.
            MyFilePath = saveFileDialog1.FileName

            LastUsedExportFilePath = saveFileDialog1.FileName

            Dim ReadModelFromFile As Boolean

            ReadModelFromFile = False
            'Get list of parameters to copy
            Try

                ParameterNameToMatch1 = "ElementID"
                ParameterNameToMatch2 = ""

                'Get Parameter Names.
                Dim ParamNamesList As New List(Of String)
                ' Parameter names come from the header of the chosen file, which is overwritten
                ' later; the first two columns are skipped because they match the fixed ElementID
                ' and Linked Model Path columns written below.
                If RadioButtonExistingFile.Checked Then
                    'Read Parameters to Export from an Existing File

                    Using Reader As New FileIO.TextFieldParser(MyFilePath)
                        Reader.TextFieldType = FileIO.FieldType.Delimited
                        Reader.Delimiters = New String() {","}
                        Reader.HasFieldsEnclosedInQuotes = True
                        Dim FirstLine As Boolean = True
                        While Not Reader.EndOfData
                            Try
                                Dim MyStringLine As String()
                                MyStringLine = Reader.ReadFields
                                If FirstLine Then
                                    If MyStringLine.Count > 0 Then
                                        If MyStringLine.Count > 2 Then
                                            For ColCounter = 2 To MyStringLine.Count - 1
                                                ParamNamesList.Add(MyStringLine(ColCounter))
                                            Next
                                        End If
                                        FirstLine = False
                                        ' Only the first line that parses is read; a malformed
                                        ' line is skipped and the next one is tried.
                                        Exit While
                                    End If
                                End If


                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                Dim blah As String = ""
                            End Try
                        End While
                    End Using

                Else
                    If ListBoxParamsToExport.Items.Count > 0 Then
                        Try
                            For Each item As String In ListBoxParamsToExport.Items
                                ParamNamesList.Add(item)
                            Next
                        Catch ex As Exception
                            Dim myerror As String = ""
                        End Try
                    End If
                End If

                Dim ParamCount As Integer = 0
                For Each Lstr As String In ParamNamesList
                    ' Grows the array by one slot per name so it mirrors ParamNamesList in the
                    ' same order.
                    ReDim Preserve ParameterNamesToWrite(ParamCount)
                    ParameterNamesToWrite(ParamCount) = Lstr
                    ParamCount += 1
                Next

                ProgressBar1.Maximum = ElementsToModifyList.Count
                ProgressBar1.Value = 0
                ProgressBar1.Refresh()

                Dim MyCollector As New FilteredElementCollector(MyDoc)
                ' The inverted class filter excludes type elements, so the result holds sheet
                ' instances only.
                Dim catfilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                Dim classfilter As New ElementClassFilter(GetType(ElementType), True)
                Dim myLogicFilter As New LogicalAndFilter(catfilter, classfilter)
                GlobalSheetElementResult = MyCollector.WherePasses(myLogicFilter).ToElements()

                ' One row per element and two more columns than parameters, for the ElementID and
                ' linked path: 3 parameters give columns 0 to 4.
                ReDim MyTransferArray(0 To ElementsToModifyList.Count - 1, 0 To ParamNamesList.Count + 1)
                MyTransferArray = TransferElementSetToParameterArray(ElementsToModifyList)
                Dim ElementArrayCount As Integer = 0
                ' In one-per-type mode the rows are filled from the top, so counting until the
                ' first empty ElementID cell gives the rows to write: 100 elements of 7 types give
                ' 7.
                If ExportOneInstancePerTypeCheckBox.Checked Then
                    For row0 As Integer = 0 To MyTransferArray.GetLength(0) - 1
                        If MyTransferArray(row0, 0) Is Nothing Then
                            Exit For
                        End If
                        ElementArrayCount += 1
                    Next
                Else
                    ElementArrayCount = ElementsToModifyList.Count
                End If

' Retrying after a write failure runs the whole write again from the header.
TryAgain:
                Try
                    Dim TextStr As String = ""
                    ' Opening the writer overwrites any existing file at the path.
                    Using writer As New StreamWriter(MyFilePath)

                    ' Generate the header row
                    Dim headerRow As String = """ElementID"",""Linked Model Path"""
                    For Each colName As String In ParamNamesList
                        headerRow &= ",""" & colName & """"
                    Next
                    writer.WriteLine(headerRow)

                    ' Rows past ElementArrayCount are never written.
                    For row0 As Integer = MyTransferArray.GetLowerBound(0) To MyTransferArray.GetLowerBound(0) + ElementArrayCount - 1
                        For col0 As Integer = MyTransferArray.GetLowerBound(1) To MyTransferArray.GetUpperBound(1)
                            Dim textData As String = ""
                            If MyTransferArray(row0, col0) IsNot Nothing Then
                                textData = MyTransferArray(row0, col0).ToString()
                            End If
                            ' Every field is quoted and inner quotes are doubled, so 12" Pipe
                            ' becomes "12"" Pipe"; empty cells become "".
                            TextStr &= """" & textData.Replace("""", """""") & ""","
                        Next
                        ' Drops the trailing comma left by the last field.
                        writer.WriteLine(TextStr.Substring(0, TextStr.Length - 1))
                        TextStr = ""
                    Next
                    writer.Flush()
                    writer.Close()
                    End Using
                Catch ex As Exception
                    ' Ask user to close file
                    Dim result10 = MessageBox.Show("Unable to write to .csv file.  Verify that the file is closed and in a folder you have write access to then click OK to continue." + vbNewLine + vbNewLine + "Error result: " & ex.Message, "File Not Accessible", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If result10 = System.Windows.Forms.DialogResult.OK Then
                        GoTo TryAgain
                    End If
                    ExportingToCSV = False
                    ProgressBar1.Visible = False
                    ExcelCancelButton.Visible = False
                    ProgressBar1.Value = 0
                    ProgCurrent = 0
                    Me.Refresh()
                    Exit Sub
                End Try
                Try
                    Dim MyStartInfo As New System.Diagnostics.ProcessStartInfo
                    ' Shell execution opens the CSV in whatever program the system has linked to
                    ' .csv files.
                    MyStartInfo.UseShellExecute = True
                    MyStartInfo.FileName = MyFilePath
                    System.Diagnostics.Process.Start(MyStartInfo)
                Catch ex As Exception
                    MsgBox("Cannot load File: " + MyFilePath + vbCrLf + "Error: " & ex.ToString + vbCrLf + vbCrLf + "Try running the tool again while the file is not busy.")
                End Try

                ' A cancel during the array build is only reported here, after the file has been
                ' written and opened.
                If HasCancelled Then
                    MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                    HasCancelled = False
                    ProgressBar1.Visible = False
                    ExcelCancelButton.Visible = False
                    ProgressBar1.Value = 0
                    Me.Refresh()
                End If

                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                ProgCurrent = 0
                Me.Refresh()

                Try
                    ' Errors collected during the array build are listed in a modal viewer.
                    If InstanceErrorsList.Count > 0 Then
                        Dim ErrorList As New ErrorViewer
                        For Each ErrString As String In InstanceErrorsList
                            ErrorList.CircuitsListBox.Items.Add(ErrString)
                        Next
                        ErrorList.ShowDialog()
                    End If
                Catch ex As Exception
                    MsgBox("Unable to display list of errors.")
                End Try

                FinishedLabel.Visible = True
                Dim MyFile = New FileInfo(MyFilePath)
                ' Brings the program that opened the file to the front by finding its window
                ' through the file name in the title.
                SetForegroundWindow(FindWindowByTitle(MyFile.Name))

            Catch ex As Exception
                MsgBox("Failed to write to file: " + MyFilePath + vbCrLf + "Error: " & ex.ToString)
            End Try


        End If
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
        Me.Refresh()
        ExportingToCSV = False

    End Sub

    ''' <summary>
    ''' Export all sheets of the model to PDF with preset settings
    ''' </summary>
    Private Sub ModelExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelExportButton.Click
        ' Collects every sheet and exports them with fixed settings as one combined PDF in an
        ' RFPDFExport folder under Documents.
        Try
            'Export to the RFPDFExport folder under the user's Documents folder
            Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim MainPDFExportFileLocation As String = UserProfilePath & "\RFPDFExport\"
            My.Computer.FileSystem.CreateDirectory(MainPDFExportFileLocation)

            'Gather sheets to include
            Dim ViewIdCollection As New List(Of ElementId)
            Dim SheetElements As ICollection(Of Element)
            Dim MyViewCollector As New FilteredElementCollector(MyDoc)
            ' A non-inverted ViewSheet class filter keeps sheet instances only.
            Dim SheetFilter As New ElementClassFilter(GetType(ViewSheet), False)
            SheetElements = MyViewCollector.WherePasses(SheetFilter).ToElements()
            For Each SheetElement As Element In SheetElements
                ViewIdCollection.Add(SheetElement.Id)
            Next

            Dim MyPDFOptions As New PDFExportOptions
            With MyPDFOptions
                ' Export carries on past sheets that fail, instead of stopping.
                .StopOnError = False
                .AlwaysUseRaster = False
                .ColorDepth = ColorDepthType.BlackLine
                ' With Combine set, all sheets go into one PDF named by FileName.
                .Combine = True
                .ExportQuality = PDFExportQualityType.DPI600
                .FileName = "MyPDFFilename"
                .HideCropBoundaries = True
                .HideReferencePlane = True
                .HideScopeBoxes = True
                .HideUnreferencedViewTags = True
                .MaskCoincidentLines = False
                .OriginOffsetX = 0.00
                .OriginOffsetY = 0.00
                .PaperFormat = ExportPaperFormat.Default
                .PaperOrientation = PageOrientationType.Auto
                .PaperPlacement = PaperPlacementType.Center
                .RasterQuality = RasterQualityType.High
                .ReplaceHalftoneWithThinLines = False
                .ViewLinksInBlue = False
                .ZoomPercentage = 100
                .ZoomType = ZoomType.Zoom
            End With

            ' Export the sheets
            MyDoc.Export(MainPDFExportFileLocation, ViewIdCollection, MyPDFOptions)
            MsgBox("Finished Exporting PDFs", vbOKOnly, "Finished PDF Export")
        Catch ex As Exception
            MsgBox("Error Exporting PDFs: " + ex.Message, vbOKOnly, "PDF Export Error")
        End Try

    End Sub
    Private Sub UseNewCreationParametersRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles UseNewCreationParametersRadioButton.CheckedChanged
        ' CheckedChanged fires both when the button is checked and when it is unchecked, so the
        ' refresh runs only on the checked side.
        If UseNewCreationParametersRadioButton.Checked Then

            Call RunRadioRefresh()
        End If
    End Sub
End Class
