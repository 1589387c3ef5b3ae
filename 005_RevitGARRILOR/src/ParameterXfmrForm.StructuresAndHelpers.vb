Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports System.IO

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Structure LocationInformation
        Property LocationType As String
        Property StartPoint As XYZ
        Property Normal As XYZ
        Property EndPoint As XYZ
        Property Rotation As Double
        Property CenterPoint As XYZ
        Property StartTangent As XYZ
        Property EndTangent As XYZ
        Property CurvePointsList As IList(Of XYZ)
        Property SourceReference As Reference 'only for elements placed from a source element like Family symbols, Beam Systems, Adaptive Panel, Component ...
        Property SourceVectorDirection As XYZ
        Property SourceHostElement As Element
        Property NormalAtUV As XYZ
        Property CurrentLevel As Level
        Property Radius As String 'used for walls radius
        Property Length As String 'used for walls generated from room boundary
        Property RadiusX As String 'used for Elliptical Railings
        Property RadiusY As String 'used for Elliptical Railings
        Property SourceElementID As ElementId 'Id of the source element used to generate this element (parent)
        Property SourceElementGUID As String 'GUID of the source element used to generate this element (parent)
        Property SourceElementDocumentName As String
        Property StartConnectedElementGUIDs As List(Of String)
        Property EndConnectedElementGUIDs As List(Of String)
        Property SketchOutline As String 'curve loops of sketch based elements, as ListOfCurveLoopsToString writes them
        Property AlternateStartPoints As List(Of XYZ)
        Property AlternateEndPoints As List(Of XYZ)
        Property HostOrientation As String
        Property TextHorizontalAlignment As String
        Property TextVerticalAlignment As String
        Property TextWidth As String
        Property TextWrap As String
    End Structure

    ''' <summary>
    ''' A linear element created at a location, with the GUIDs of the source elements its ends were joined to.
    ''' </summary>
    Structure ElementToConnect
        Property SourceElementGUID As String
        Property ElementGettingConnected As Element
        Property StartConnectedElementGUIDs As List(Of String)
        Property EndConnectedElementGUIDs As List(Of String)
    End Structure

    ''' <summary>
    ''' The type to create an element from: family and type names as read, the type found, and whether it stands in
    ''' for a category that has no types of its own.
    ''' </summary>
    Structure ElementWithTypeInfo
        Property FamilyString As String
        Property TypeString As String
        Property SourceElementType As Element
        Property IsPlaceHolder As Boolean
    End Structure

    ''' <summary>
    ''' One row read from Excel: the two values that match an element and the values to write, "|" + vbTab separated.
    ''' </summary>
    Structure XLParameterInfo
        Dim Value1ToMatch As String
        Dim Value2ToMatch As String
        Dim ValuesToWrite As String
    End Structure

    ''' <summary>
    ''' The transform of the link instance that shows MyLink in the active model (identity for the model itself or
    ''' a document no instance shows).
    ''' </summary>
    Public Function GetLinkTransform(ByVal MyLink As Document) As Transform
        Return GetAllLinkTransforms(MyLink).First()
    End Function

    ''' <summary>
    ''' The transforms of every link instance of MyLink in the active model; identity alone when there is none.
    ''' </summary>
    Private Function GetAllLinkTransforms(ByVal MyLink As Document) As List(Of Transform)
        Dim ListOfTransforms As New List(Of Transform)
        Dim HostDoc As Document = RevitData.Application.ActiveUIDocument.Document
        For Each MyInstance As RevitLinkInstance In New FilteredElementCollector(HostDoc).OfClass(GetType(RevitLinkInstance))
            If MyInstance.GetLinkDocument() Is MyLink Then
                ListOfTransforms.Add(MyInstance.GetTotalTransform)
            End If
        Next
        If ListOfTransforms.Count = 0 Then ListOfTransforms.Add(Transform.Identity)
        Return ListOfTransforms
    End Function

    Private Function GetDistanceBetweenTwoPoints(ByVal FirstPoint As XYZ, ByVal SecondPoint As XYZ) As Double
        Return FirstPoint.DistanceTo(SecondPoint)
    End Function

    ''' <summary>
    ''' Where the lines through two segments meet (their closest points, when within a hundredth of a foot);
    ''' Nothing for parallel lines or lines that pass each other.
    ''' </summary>
    Private Function Get3DIntersectionFromTwoSegments(ByVal StartPoint1 As XYZ, ByVal EndPoint1 As XYZ, ByVal StartPoint2 As XYZ, ByVal EndPoint2 As XYZ) As XYZ
        Dim u As XYZ = EndPoint1 - StartPoint1
        Dim v As XYZ = EndPoint2 - StartPoint2
        Dim w As XYZ = StartPoint1 - StartPoint2
        Dim a As Double = u.DotProduct(u)
        Dim b As Double = u.DotProduct(v)
        Dim c As Double = v.DotProduct(v)
        Dim d As Double = u.DotProduct(w)
        Dim e As Double = v.DotProduct(w)
        Dim denom As Double = a * c - b * b
        If Math.Abs(denom) < 0.000000001 Then Return Nothing
        Dim Point1 As XYZ = StartPoint1 + ((b * e - c * d) / denom) * u
        Dim Point2 As XYZ = StartPoint2 + ((a * e - b * d) / denom) * v
        If Point1.DistanceTo(Point2) > 0.01 Then Return Nothing
        Return Point1
    End Function

    ''' <summary>Plan distance from myPoint to the segment from LineStart to LineEnd (RayTraceElementCreator's).</summary>
    Private Function DistanceFromPointToLineSegment(ByVal myPoint As XYZ, ByVal LineStart As XYZ, ByVal LineEnd As XYZ) As Double
        Return RayTraceElementCreator.DistanceFromPointToLineSegment(myPoint, LineStart, LineEnd)
    End Function

    Private Function GetSpaceFromXYZ(CurrentXYZ As XYZ) As Autodesk.Revit.DB.Mechanical.Space
        Return MyDoc.GetSpaceAtPoint(CurrentXYZ)
    End Function

    ''' <summary>
    ''' One ray per direction per location, from the location's start point moved into the coordinates of the
    ''' document being ray cast. Rays are grouped by direction.
    ''' </summary>
    Private Function GetDirectionRays(ByVal ReceivedListOfLocations As List(Of LocationInformation), ByVal DirectionsToCreate() As XYZ, ByVal MyLinkedDoc As Document) As PointRayPair()
        Dim DirectionRays(0) As PointRayPair
        Dim RayArraySize As Integer = 0
        Dim LinkOrigin As XYZ = GetLinkTransform(MyLinkedDoc).Origin
        For Each CurrentDirection As XYZ In DirectionsToCreate
            For Each CurrentLocation As LocationInformation In ReceivedListOfLocations
                If CurrentLocation.StartPoint Is Nothing Then Continue For
                ReDim Preserve DirectionRays(RayArraySize)
                DirectionRays(RayArraySize).SourcePoint = CurrentLocation.StartPoint - LinkOrigin
                DirectionRays(RayArraySize).RayDirection = CurrentDirection
                RayArraySize += 1
            Next
        Next
        Return DirectionRays
    End Function

    ''' <summary>
    ''' Shows ListOfLocationInformation in the locations grid, one row per location.
    ''' </summary>
    Private Sub FillLocationDataGridFromListOfLocations()
        FinishedInitializing = False
        DataGridViewLocations.Rows.Clear()
        For Each CurrentLocation As LocationInformation In ListOfLocationInformation
            Dim CurvePoints As String = ""
            If CurrentLocation.CurvePointsList IsNot Nothing Then CurvePoints = String.Join(";", CurrentLocation.CurvePointsList.Select(Function(p) p.ToString))
            DataGridViewLocations.Rows.Add(CurrentLocation.LocationType, If(CurrentLocation.SourceElementID Is Nothing, "", CurrentLocation.SourceElementID.ToString),
                                           CurrentLocation.StartPoint, CurrentLocation.EndPoint, CurrentLocation.Rotation, CurrentLocation.CenterPoint,
                                           CurrentLocation.StartTangent, CurrentLocation.EndTangent, CurvePoints, CurrentLocation.Radius,
                                           CurrentLocation.RadiusX, CurrentLocation.RadiusY, CurrentLocation.SourceElementDocumentName)
        Next
        DataGridViewLocations.Visible = ListOfLocationInformation.Count > 0
        FinishedInitializing = True
    End Sub

    ''' <summary>
    ''' Creates the element a "&lt;new&gt;" row asks for: its type from the Category/Family/Type columns and its place
    ''' from the location columns. Nothing when the row names no usable type or location.
    ''' </summary>
    Private Function CreateElementFromDataImport(ByVal CurrentParameterValuesFromExcel As XLParameterInfo, ByVal ParameterNamesToWrite() As String) As ElementId
        Dim CurrentElementToCreate As ElementWithTypeInfo = GetElementTypeFromParameterList(CurrentParameterValuesFromExcel, ParameterNamesToWrite)
        Dim CurrentLocationInfo As LocationInformation = GetLocationInfoFromParameterList(CurrentParameterValuesFromExcel, ParameterNamesToWrite)
        If CurrentElementToCreate.SourceElementType Is Nothing Or CurrentLocationInfo.LocationType Is Nothing Then
            Return Nothing
        End If
        Dim MyTypeElement As Element = CurrentElementToCreate.SourceElementType
        Select Case MyTypeElement.Category.Id.IntegerValue
            Case BuiltInCategory.OST_Rooms
                Return CreateRoomAtLocation(CurrentLocationInfo, MyDoc)
            Case BuiltInCategory.OST_MEPSpaces
                Return CreateSpaceAtLocation(CurrentLocationInfo, MyDoc)
            Case BuiltInCategory.OST_Floors
                Return CreateFloorAtLocation(CurrentLocationInfo, CurrentElementToCreate)
            Case BuiltInCategory.OST_RevisionClouds
                Return CreateRevisionCloudAtLocation(CurrentLocationInfo)
        End Select
        If TypeOf MyTypeElement Is FilledRegionType Then Return CreateFilledRegionAtLocation(CurrentLocationInfo, CurrentElementToCreate)
        If TypeOf MyTypeElement Is TextNoteType Then Return CreateTextAtLocation(CurrentLocationInfo, MyDoc, MyTypeElement)
        Dim MyFamilySymbol = TryCast(MyTypeElement, FamilySymbol)
        If MyFamilySymbol IsNot Nothing AndAlso CurrentLocationInfo.LocationType <> "LINE" Then
            Return CreateElementAtLocation(CurrentLocationInfo, MyDoc, MyFamilySymbol)
        End If
        Return CreateLinearElementAtLocation(CurrentLocationInfo, MyTypeElement, CurrentElementToCreate.IsPlaceHolder, CurrentElementToCreate.TypeString)
    End Function

    ''' <summary>
    ''' The point with each coordinate within a millionth of a foot of a whole value rounded to it.
    ''' </summary>
    Private Function cleanPoint(ByVal MyPoint As XYZ) As XYZ
        Dim Clean = Function(v As Double) If(Math.Abs(v - Math.Round(v)) < 0.000001, Math.Round(v), v)
        Return New XYZ(Clean(MyPoint.X), Clean(MyPoint.Y), Clean(MyPoint.Z))
    End Function

    ''' <summary>Colours the whole face with one value of the view's display style (QuickClashOptions').</summary>
    Private Sub ColorElementFace(ByVal ElementDoc As Document, ByVal FaceToColor As Face, ByVal ReceivedValue As Double, ByVal ViewToClash As View,
                                 ByVal MySpatialFieldManager As Analysis.SpatialFieldManager, ByVal AVFSchemaID As Integer)
        QuickClashOptions.ColorElementFace(ElementDoc, FaceToColor, ReceivedValue, ViewToClash, MySpatialFieldManager, AVFSchemaID)
    End Sub

#Region "Handlers"

    ''' <summary>
    ''' The tabs that create elements (EXCEL, TRANSFORM) place them on the model's levels. Opening the TRANSFORM tab
    ''' takes the working set's locations as the source of every recalculation, and offers the model's categories to
    ''' create and the open documents to ray cast in.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ListOfLevels = New GeneralTools().GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)
        If TabControl1.SelectedTab IsNot TabPage5 Then Exit Sub
        OriginalListOfLocationInformation.Clear()
        For Each SourceElement As Element In ElementsToModifyList
            Dim ThisLocation As LocationInformation = GetLocationInfoFromElement(MyDoc, SourceElement, SourceElement.Document, Nothing)
            If ThisLocation.StartPoint IsNot Nothing Then OriginalListOfLocationInformation.Add(ThisLocation)
        Next
        ListOfLocationInformation = OriginalListOfLocationInformation.ToList()
        FillLocationDataGridFromListOfLocations()
        If ComboBoxCategory.Items.Count = 0 Then ComboBoxCategory.Items.AddRange(AllProjectCategoriesList.ToArray)
        ComboBoxGeometryToUse.Items.Clear()
        For Each doc As Document In MyApp.Application.Documents
            ComboBoxGeometryToUse.Items.Add(Path.GetFileName(doc.PathName))
        Next
        If ComboBoxGeometryToUse.Text = "" Then ComboBoxGeometryToUse.Text = Path.GetFileName(MyDoc.PathName)
    End Sub

    ''' <summary>
    ''' Imports the values of a chosen .csv or workbook. A workbook's rows (read as ReadXLToArray reads them) go to the
    ''' import as a .csv of the same rows beside it in the temporary folder.
    ''' </summary>
    Private Sub WriteParamFromXLButton_Click(sender As Object, e As EventArgs) Handles WriteParamFromXLButton.Click
        Dim openFD As New OpenFileDialog With {.Title = "Select File to Import",
            .Filter = "Excel or CSV files|*.xls;*.xlsx;*.xlsm;*.csv|All files (*.*)|*.*"}
        If LastUsedExportFilePath <> "" Then openFD.InitialDirectory = ExtractFolderFromPath(LastUsedExportFilePath)
        If openFD.ShowDialog() <> DialogResult.OK Then Exit Sub
        MyFilePath = openFD.FileName
        If Not MyFilePath.ToLower.EndsWith(".csv") Then
            InitializeExcel(MyFilePath, False, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, True)
            If mExcelWorksheet Is Nothing Then
                MsgBox("Process Cancelled.", vbOKOnly, "Excel Initialization Failed")
                Exit Sub
            End If
            ParameterNamesToWrite = Nothing
            ReadXLToArray(True)
            ReleaseExcel()
            If ParameterNamesToWrite Is Nothing OrElse AllParametersFromExcel Is Nothing Then
                MsgBox("Excel file does not contain data to be imported.", vbOKOnly, "Missing Data")
                Exit Sub
            End If
            Dim Quote = Function(v As String) """" & If(v, "").Replace("""", """""") & """"
            Dim CsvLines As New List(Of String) From {String.Join(",", {ParameterNameToMatch1, ParameterNameToMatch2}.Concat(ParameterNamesToWrite).Select(Quote))}
            For Each Row As XLParameterInfo In AllParametersFromExcel
                If Row.Value1ToMatch Is Nothing Then Continue For
                Dim Values As New List(Of String) From {Row.Value1ToMatch, Row.Value2ToMatch}
                For j = 0 To ParameterNamesToWrite.Length - 1
                    Values.Add(GetSpecificValueFromString(Row.ValuesToWrite, j, "|" & vbTab))
                Next
                CsvLines.Add(String.Join(",", Values.Select(Quote)))
            Next
            MyFilePath = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(openFD.FileName) & ".csv")
            File.WriteAllLines(MyFilePath, CsvLines)
        End If
        WriteParamFromCSV()
    End Sub

#End Region

#Region "Excel templates"

    ''' <summary>
    ''' Writes a new workbook at MyFilePath laid out as ReadXLToArray reads it (row 5: the match parameter in A and
    ''' the parameters to export from C; row 6 the same as headers; values from row 7) and opens it.
    ''' </summary>
    Private Function SetupTemplateFromParameters(ByVal ScheduleName As String) As Boolean
        If ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No parameters selected for export.", vbOKOnly, "Select Parameters for Export")
            Return False
        End If
        Try
            Dim xlApp As New Microsoft.Office.Interop.Excel.Application
            Dim xlBook = xlApp.Workbooks.Add()
            Dim xlSheet = xlBook.Worksheets(1)
            If ScheduleName <> "" Then xlSheet.Range("A1").Value = ScheduleName
            For iRow As Integer = 5 To 6
                xlSheet.Range("A" & iRow).Value = "ElementID"
                For iParam As Integer = 0 To ListBoxParamsToExport.Items.Count - 1
                    xlSheet.Range(ColumnLetter(iParam + 3) & iRow).Value = ListBoxParamsToExport.Items(iParam).ToString
                Next
            Next
            xlBook.SaveAs(MyFilePath)
            xlBook.Close()
            xlApp.Quit()
        Catch ex As Exception
            MsgBox("Unable to create Excel file: " & MyFilePath & vbCrLf & ex.Message, vbOKOnly, "Excel Initialization Failed")
            Return False
        End Try
        InitializeExcel(MyFilePath, False, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized)
        Return mExcelWorksheet IsNot Nothing
    End Function

    ''' <summary>
    ''' Opens the chosen file in Excel to view or edit it.
    ''' </summary>
    Private Sub SetupTemplateExisting()
        If TemplatePathTextBox.Text = "" OrElse File.Exists(TemplatePathTextBox.Text) = False Then
            MsgBox("Select an existing Excel file first.", vbOKOnly, "Select Template")
            Exit Sub
        End If
        InitializeExcel(TemplatePathTextBox.Text, True, Microsoft.Office.Interop.Excel.XlWindowState.xlNormal)
    End Sub

    ''' <summary>
    ''' Lists the parameters the chosen file holds (its row 5 from column C, or a .csv's first line from its
    ''' third column).
    ''' </summary>
    Private Sub SetParamListByTemplate()
        If File.Exists(TemplatePathTextBox.Text) = False Then Exit Sub
        ListBoxParamsToExport.Items.Clear()
        If TemplatePathTextBox.Text.ToLower.EndsWith(".csv") Then
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(TemplatePathTextBox.Text)
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                If Not parser.EndOfData Then ListBoxParamsToExport.Items.AddRange(parser.ReadFields().Skip(2).ToArray)
            End Using
            Exit Sub
        End If
        InitializeExcel(TemplatePathTextBox.Text, False, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, True)
        If mExcelWorksheet IsNot Nothing Then
            ParameterNamesToWrite = Nothing
            ReadXLToArray(False)
            If ParameterNamesToWrite IsNot Nothing Then ListBoxParamsToExport.Items.AddRange(ParameterNamesToWrite)
        End If
        ReleaseExcel()
    End Sub

    ''' <summary>
    ''' Shows what the checked source offers: the list of parameters to export; the model's schedules and the use of
    ''' their elements; or the chosen file's parameters, its editing and the use of its elements.
    ''' </summary>
    Private Sub RunRadioRefresh()
        ListBoxParamsToExport.Visible = True
        ListBoxSchedules.Visible = RadioButtonScheduledParams.Checked
        UseScheduledElementsButton.Visible = RadioButtonScheduledParams.Checked
        EditExistingButton.Visible = RadioButtonExistingFile.Checked Or RadioButtonExistingTemplate.Checked
        UseTemplateElementsButton.Visible = RadioButtonExistingFile.Checked Or RadioButtonExistingTemplate.Checked
        If RadioButtonScheduledParams.Checked Then
            ListBoxSchedules.Items.Clear()
            For Each vs As ViewSchedule In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSchedule))
                If Not vs.IsTemplate Then ListBoxSchedules.Items.Add(vs.Name)
            Next
        ElseIf RadioButtonExistingFile.Checked Or RadioButtonExistingTemplate.Checked Then
            SetParamListByTemplate()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' One revision cloud as the sheets-with-revisions list shows it: the revision's values and the sheet (or view)
    ''' the cloud's workset names.
    ''' </summary>
    Structure RevisionInfo
        Dim RevisionType As String
        Dim RevisionNumber As String
        Dim RevisionDate As String
        Dim RevisionIssuedBy As String
        Dim RevisionIssuedTo As String
        Dim RevisionWorkset As String
        Dim RevisionSheetNumber As String
        Dim RevisionSheetName As String
        Dim RevisionSheetElementID As String
    End Structure

    Delegate Function TransferElementSetToParameterArrayDelegate(ByVal ElementsToModify As List(Of Element)) As Object(,)

End Class
