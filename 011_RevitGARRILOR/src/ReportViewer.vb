' Builds an HTML model-review report for the active Revit document and shows it in a browser
' control on this form, or shows a finished page passed in by the caller. The constructor stores
' the Revit handles and fills the model combo box with the host entry and the central-file names
' of linked documents that are open. When the form is shown, the command text "QAQC" runs
' GetQAQCReportString, which returns an ordered list of HTML fragments; the fragments that report
' issues are joined and passed to WriteHTML. Each fragment carries a flag saying whether its check
' found anything, so the checkbox can rebuild the page from the cached list without re-running the
' checks. Picking another model in the combo box re-runs every check, with that model as the
' source of mechanical elements.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical

''' <summary>
''' Keeps the report's state between form events: the Revit handles taken once in the constructor,
''' the text last shown, the flag that gates the two change handlers, and the fragment list from the
''' last review. The checks read MyDoc, and some also read whichever document the combo box names,
''' so the report reflects the document that was active when the form was opened, not one activated
''' later.
''' </summary>
Public Class ReportViewer

    ''' <summary>
    ''' ReceivedString is either the literal "QAQC", which asks the Shown handler to build the
    ''' review, or finished HTML that Shown writes to the browser unchanged. The Revit application,
    ''' UI document and document are read from ReceivedRevitData here and reused by every later
    ''' call, so the fields below must be set before any report method runs.
    ''' </summary>
    Public Sub New(ByVal ReceivedString As String, ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData)
        InitializeComponent()
        ' The UIApplication supplies both the active UI document and, through its Application
        ' property, the set of open documents that GetLinkedDocuments and
        ' GetDocumentFromDocumentName search.
        MyApp = ReceivedRevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        ' Linked documents are gathered before the combo box is filled because each entry after
        ' the first is the name of one of them.
        ListOfLinkedDocs = GetLinkedDocuments(MyDoc)
        ' The first entry is a fixed label that GetQAQCReportString recognises by its text and
        ' maps straight to the host document instead of searching for it by name.
        MechModelComboBox.Items.Add("<Current Model>")
        MechModelComboBox.Text = "<Current Model>"
        ' Entries come from GetDocCentralName, the same routine GetDocumentFromDocumentName uses
        ' to turn the chosen text back into a document, so both must keep producing names the same
        ' way or a selection stops resolving.
        For Each CurrentLinkDoc As Document In ListOfLinkedDocs
            Dim ItemIndex As Integer = 0
            ' Only a bare file name is produced, e.g. a central model stored as
            ' ...\Mech_Central.rvt gives Mech_Central.rvt, so two linked models with the same file
            ' name in different folders produce identical entries.
            Dim CentralName As String = GetDocCentralName(CurrentLinkDoc)
            MechModelComboBox.Items.Add(CentralName)
        Next
        ' From here on the checkbox and combo box handlers act; any change events raised above
        ' while the combo box was being filled are ignored by their DoneInitializing test.
        DoneInitializing = True
        ' RevitData and StringToWrite are read by the Shown handler, which fires only after
        ' construction has finished.
        RevitData = ReceivedRevitData
        StringToWrite = ReceivedString
    End Sub

    ''' <summary>
    ''' Handed to GetQAQCReportString by the Shown and combo box handlers; the checks themselves
    ''' collect elements through MyDoc and MyApp.
    ''' </summary>
    Private RevitData As Autodesk.Revit.UI.ExternalCommandData
    ''' <summary>
    ''' Holds the command text until the form is shown, and afterwards the HTML most recently sent
    ''' to the browser.
    ''' </summary>
    Private StringToWrite As String
    ''' <summary>
    ''' Gate for the combo box and checkbox handlers; it stays False until the constructor has
    ''' filled the combo box.
    ''' </summary>
    Private DoneInitializing As Boolean = False
    ''' <summary>
    ''' Open documents matched to the host's link types; the initial empty set is replaced in the
    ''' constructor.
    ''' </summary>
    Private ListOfLinkedDocs As Autodesk.Revit.DB.DocumentSet = New Autodesk.Revit.DB.DocumentSet
    ''' <summary>
    ''' MyApp, MyUIDoc and MyDoc are assigned once in the constructor; MyDoc is the host document
    ''' from which the electrical, sheet, annotation and damper checks collect.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Result of the last review, one entry per report section in page order; the checkbox handler
    ''' filters this cached list instead of collecting elements again.
    ''' </summary>
    Private ListOFIssueStrings As New List(Of IssueStringPair)

    ''' <summary>
    ''' Returns the open documents that correspond to Revit link types in the given document. A link
    ''' type matches an open document when the link type's name starts with the document's title,
    ''' e.g. a link type named "Mech.rvt" matches an open document titled "Mech". A link whose
    ''' document is not among the application's open documents adds nothing, and a host without
    ''' links yields an empty set.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        Dim DocSet As New DocumentSet()
        Dim filteredLinkTypes As FilteredElementCollector
        Dim linkTypes As IList(Of Element)
        filteredLinkTypes = New FilteredElementCollector(MyCurrentDocument)
        ' Filtering by both the link category and the RevitLinkType class keeps the link types and
        ' leaves out the placed link instances, which share the category.
        linkTypes = _
        filteredLinkTypes.OfCategory(BuiltInCategory.OST_RvtLinks) _
        .OfClass(GetType(RevitLinkType)).ToElements()

        ' The Try sits inside the loop, so an exception on one link type skips only that link type
        ' and the rest are still matched.
        For Each link As Element In linkTypes
            Try
                ' TryCast yields Nothing for an element that is not a RevitLinkType; reading Name
                ' on Nothing then throws and the Catch skips that element.
                Dim linkType As RevitLinkType = TryCast(link, _
                RevitLinkType)
                ' Every open document is compared, the host included, and a document matching more
                ' than one link type is inserted once per match into the DocumentSet.
                For Each d As Document In MyApp.Application.Documents
                    If linkType.Name.StartsWith(d.Title) Then
                        DocSet.Insert(d)
                    End If
                Next
            Catch ex As Exception
                Dim tst As String
                tst = ""
            End Try
        Next
        Return DocSet
    End Function
    ''' <summary>
    ''' Produces the bare file name used as a combo box entry. For a workshared document that has a
    ''' central model, the name comes from the central path converted to the user-visible form;
    ''' otherwise it comes from the document's own PathName. In both cases only the part after the
    ''' last folder separator is kept, e.g. a local copy named Mech_local.rvt whose central is
    ''' Mech_Central.rvt is shown as Mech_Central.rvt.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        Dim ReturnPath As String
        ' The central path is used for workshared documents so that a local copy and its central
        ' resolve to the same name.
        If CurrentDoc.IsWorkshared Then
            If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then
                ReturnPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
            End If
        End If
        ' ReturnPath starts as Nothing, and in VB a string compared with = Nothing is also true
        ' when it is empty, so a non-workshared document, or a workshared one without a central
        ' path, falls back to PathName here.
        If ReturnPath = Nothing Then ReturnPath = CurrentDoc.PathName
        ' A document that was never saved has an empty PathName; the guard skips GetFileName and
        ' that empty value is returned as the name.
        If Not ReturnPath = Nothing Then
            ReturnPath = System.IO.Path.GetFileName(ReturnPath)
        End If

        ' The value returned is what the combo box displays and what GetDocumentFromDocumentName
        ' compares against, so any change to the format must be applied to both callers'
        ' expectations.
        Return ReturnPath
    End Function
    ''' <summary>
    ''' Reverses GetDocCentralName: returns the first open document whose central file name equals
    ''' DocName, ignoring case. When DocName is Nothing, or when no open document matches, the host
    ''' document is returned, so a caller always receives a document. Two open documents sharing a
    ''' file name cannot be told apart; whichever the application enumerates first wins.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        If DocName Is Nothing Then
            Return MyDoc
        Else
            ' The search covers every document open in the Revit session, not only those matched
            ' as links by GetLinkedDocuments.
            Dim CurrentDocSet As Autodesk.Revit.DB.DocumentSet = MyApp.Application.Documents
            For Each CompareDoc As Document In CurrentDocSet
                Dim DocCentralName As String = GetDocCentralName(CompareDoc)
                ' Lower-casing both sides makes "MECH.rvt" and "mech.rvt" equal.
                If DocCentralName.ToLower = DocName.ToLower Then
                    Return CompareDoc
                End If
            Next
        End If
        ' Falling through to the host means a stale combo entry, for example a link that was
        ' closed, quietly checks the host model instead.
        Return MyDoc
    End Function
    ''' <summary>
    ''' Encodes characters such as &lt;, &gt; and &amp; so that text read from the model, like a
    ''' panel or sheet name containing "&lt;", is shown literally instead of being parsed as markup.
    ''' The fixed labels and element ids in the report are concatenated without it.
    ''' </summary>
    Private Function HtmlText(ByVal Value As String) As String
        Return System.Net.WebUtility.HtmlEncode(Value)
    End Function
    ''' <summary>
    ''' Replaces the whole page in WebBrowser1 with ReceivedString. The control is hidden while it
    ''' navigates to about:blank and the new page is written, then shown again, so the old and new
    ''' content are not drawn together.
    ''' </summary>
    Private Sub WriteHTML(ByVal ReceivedString As String)
        WebBrowser1.Hide()
        WebBrowser1.Navigate("about:blank")
        ' Without a browser engine (Mono) Document stays Nothing: the page is then only set as DocumentText.
        WebBrowser1.Document?.OpenNew(True)
        WebBrowser1.Document?.Write(ReceivedString)
        WebBrowser1.DocumentText = ReceivedString
        WebBrowser1.Show()
    End Sub
    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        ' Without a browser engine (Mono: no Document, and no print dialogs) there is no page to print.
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.ShowPrintDialog()
    End Sub
    ''' <summary>
    ''' Preview uses the same guard as printing: without a loaded Document there is nothing to
    ''' preview.
    ''' </summary>
    Private Sub PrintPreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewButton.Click
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.ShowPrintPreviewDialog()
    End Sub

    ''' <summary>
    ''' One report fragment. IssueString is raw HTML, either table rows for a check or wrapper tags
    ''' and group titles, and HasIssues tells the display code whether to keep it when non-issues
    ''' are hidden. Wrapper fragments are stored with HasIssues True so a filtered page still opens
    ''' and closes every tag.
    ''' </summary>
    Public Structure IssueStringPair
        ''' <summary>
        ''' HTML text of one fragment; fragments are only meaningful when concatenated in list
        ''' order, because the opening tags of the first one are closed by the last.
        ''' </summary>
        Dim IssueString As String
        ''' <summary>
        ''' True when the check wrote at least one issue row, and for every structural fragment;
        ''' False only for a check that wrote its "No Issues Found." placeholder.
        ''' </summary>
        Dim HasIssues As Boolean
    End Structure
    ''' <summary>
    ''' Runs sixteen checks and returns them as an ordered list of HTML fragments that,
    ''' concatenated, form one page: the opening header, then per check a title row and a nested
    ''' table, with group titles for ELECTRICAL, MEP COORDINATION, MECHANICAL, PRODUCTION and LIFE
    ''' SAFETY in between, then a closing fragment. Electrical equipment, equipment connections,
    ''' schedules, sheets, annotations and dampers are collected from the host document; mechanical
    ''' equipment and duct terminals come from the document chosen in the combo box. The progress
    ''' bar advances once per check.
    ''' </summary>
    Private Function GetQAQCReportString(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData) As List(Of IssueStringPair)

        ' CurrentIssueStringPair is a Structure, so each Add stores a copy; reusing the one
        ' variable for every section leaves the entries already in the list unchanged.
        Dim IssueStringList As New List(Of IssueStringPair)
        Dim CurrentIssueStringPair As New IssueStringPair
        ' The label and bar are refreshed at once because the checks run on the UI thread, and
        ' without Refresh they would not be painted until the method returned.
        Label1.Text = "Performing Model Review..."
        ' Disabling the combo box keeps its SelectedIndexChanged handler from starting a second
        ' run while the DoEvents calls below process queued input.
        MechModelComboBox.Enabled = False
        ' Sixteen equals the number of checks that each add one to the bar; group titles add
        ' nothing. A new check needs this maximum raised, because setting Value above Maximum
        ' throws an ArgumentOutOfRangeException.
        ProgressBar1.Maximum = 16
        ProgressBar1.Value = 0
        Label1.Visible = True
        Label1.Refresh()
        ProgressBar1.Visible = True
        ProgressBar1.Refresh()

        ' GeneralTools provides the family-name, type-name and parameter-or-property lookups
        ' called throughout the checks; one instance serves the whole run.
        Dim RTObj As New GeneralTools
        ' Names passed to LookupParameter and to GetParameterOrPropertyValue. LookupParameter
        ' matches the exact parameter name and returns Nothing when an element has none by that
        ' name, which the checks below treat in different ways.
        Dim ElecAmpage As String = "Main Amps |G|"
        Dim ElecType As String = "Main Type |G|"
        Dim ElecTag As String = "Tag |G|"
        Dim ElecTagNumber As String = "Tag Number |G|"
        Dim ElecBreakerSize As String = "Breaker Size |G|"
        Dim MechAirFlow As String = "Air Terminal Air Flow |G|"
        Dim MechHeaterFlow As String = "Heating Coil Airflow |G|"
        Dim PhaseTag As String = "Phase Tag |G|"
        ' Built-in parameter names are fetched through LabelUtils, so lookups use the label text
        ' of the running Revit language instead of a fixed English word.
        Dim ElecPanelName As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_PANEL_NAME)
        Dim ValueMLO As String = "MLO"
        Dim ValueMCB As String = "MCB"
        Dim ElecFeeder As String = "Feeder |G|"
        Dim ElecFLA As String = "FLA Override"
        Dim ElecApparentLoad As String = "Apparent Load Override"
        ' Text of the green placeholder row written by any check that lists nothing.
        Dim TextForNothingFound As String = "No Issues Found."
        ' Reset before every check and set as soon as that check writes a row; its final value
        ' becomes the fragment's HasIssues flag.
        Dim HasPrintedAnIssue As Boolean = False
        ' Type Mark, Mark and the schedule-only level label, also fetched through LabelUtils,
        ' identify mechanical equipment, air terminals and dampers in their rows.
        Dim FamilyTypeMark As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_TYPE_MARK)
        Dim FamilyMark As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_MARK)
        Dim FamilyLevel As String = LabelUtils.GetLabelFor(BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM)
        Dim MechDocument As Document
        ' The fixed first combo entry selects the host directly; any other entry is resolved by
        ' its central file name, and an unresolved name also falls back to the host.
        If MechModelComboBox.Text = "<Current Model>" Then
            MechDocument = MyDoc
        Else
            MechDocument = GetDocumentFromDocumentName(MechModelComboBox.Text)
        End If
        'ELECTRICAL ISSUES
        '***********************************************************************************************
        '************   Electrical Equipment
        '***********************************************************************************************
        'List of Electrical Equipment that has a power connector
        Dim ElecEquipCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' WhereElementIsNotElementType keeps placed instances and leaves out family types of the
        ' same category.
        Dim ElecEquipOfCategoryCollector As IList(Of Element) = ElecEquipCollector.OfCategory(BuiltInCategory.OST_ElectricalEquipment).WhereElementIsNotElementType.ToElements
        Dim FilteredElecEquips As New List(Of Element)
        ' Builds FilteredElecEquips: electrical equipment of the host that has at least one
        ' electrical connector of a power system type. Elements that are not family instances,
        ' that have no MEP model, or whose connector manager cannot be read are left out. Five of
        ' the electrical checks below iterate this list, so equipment without a power connector is
        ' not reviewed by them.
        For Each ThisElement As Element In ElecEquipOfCategoryCollector
            Dim EquipmentFamil As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not EquipmentFamil Is Nothing Then
                Dim MepEquipmentModel As MEPModel = EquipmentFamil.MEPModel
                If Not MepEquipmentModel Is Nothing Then
                    Dim ElecSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = MepEquipmentModel.GetElectricalSystems
                    Dim ThisMEPConnector As Autodesk.Revit.DB.ConnectorManager
                    ' If reading ConnectorManager throws, the element is dropped from the list and
                    ' the review continues with the next one.
                    Try
                        ThisMEPConnector = MepEquipmentModel.ConnectorManager()
                    Catch ex As Exception
                        Continue For 'We can not manage a family without a Mepmodel
                    End Try
                    ' ThisMEPSet stays Nothing when the manager is missing or reading its
                    ' connectors throws, which leaves IsConnected False and drops the element.
                    Dim ThisMEPSet As Autodesk.Revit.DB.ConnectorSet = Nothing
                    If Not ThisMEPConnector Is Nothing Then
                        Try
                            ThisMEPSet = ThisMEPConnector.Connectors 'Grabs Connector set
                        Catch ex As Exception
                            Dim Test As String = ""

                        End Try
                    End If
                    Dim IsConnected As Boolean = False
                    If Not ThisMEPSet Is Nothing Then
                        ' The loop stops at the first qualifying connector; duct, pipe and other
                        ' non-electrical connectors are passed over.
                        For Each aConnector As Autodesk.Revit.DB.Connector In ThisMEPSet
                            If aConnector.Domain = Domain.DomainElectrical Then
                                ' Balanced, unbalanced and circuit power connectors qualify; other
                                ' electrical system types such as data do not.
                                If ((aConnector.ElectricalSystemType = ElectricalSystemType.PowerBalanced) Or (aConnector.ElectricalSystemType = ElectricalSystemType.PowerCircuit) Or (aConnector.ElectricalSystemType = ElectricalSystemType.PowerUnBalanced)) Then
                                    IsConnected = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If IsConnected = True Then
                        FilteredElecEquips.Add(ThisElement)
                    End If
                End If
            End If
        Next
        '***********MECHANICAL EQUIPMENT COLLECTOR
        Dim MechEquipCollector As New Autodesk.Revit.DB.FilteredElementCollector(MechDocument)
        ' Mechanical equipment is collected from the chosen mechanical document, so selecting a
        ' linked model reviews that link's units instead of the host's.
        Dim MechEquipOfCategoryCollector As IList(Of Element) = MechEquipCollector.OfCategory(BuiltInCategory.OST_MechanicalEquipment).WhereElementIsNotElementType.ToElements
        '*******************
        '***** DIFFUSER COLLECTOR
        Dim DiffuserCollector As New Autodesk.Revit.DB.FilteredElementCollector(MechDocument)
        ' Duct terminals from the chosen mechanical document supply the diffusers for the
        ' zero-airflow check in the mechanical group.
        Dim DiffuserOfCategoryCollector As IList(Of Element) = DiffuserCollector.OfCategory(BuiltInCategory.OST_DuctTerminal).WhereElementIsNotElementType.ToElements
        '*******************
        '***** PANEL SCHEDULES PLACED ON SHEETS COLLECTOR
        Dim PanelSchedGraphicsCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Panel schedule graphics are the schedule instances placed on sheets; their names are
        ' compared with the schedule views below to find schedules that were never placed, and
        ' their owner views are used by the empty-sheet check.
        Dim PanelSchedGraphicsOfCategoryCollector As IList(Of Element) = PanelSchedGraphicsCollector.OfCategory(BuiltInCategory.OST_PanelScheduleGraphics).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************   PANEL SCHEDULES
        '***********************************************************************************************
        Dim filter As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
        Dim PanelSchedCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' The PanelScheduleView elements include schedule templates, which both panel schedule
        ' checks skip by testing IsPanelScheduleTemplate.
        Dim PanelSchedOfClassCollector As IList(Of Autodesk.Revit.DB.Element) = PanelSchedCollector.OfClass(GetType(PanelScheduleView)).ToElements()
        '*******************

        '***********************************************************************************************
        '************   EQUIPMENT CONNECTIONS
        '***********************************************************************************************
        Dim EquipConnCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Electrical fixtures of the host are the pool from which equipment connections are picked
        ' by family name.
        Dim EquipConnOfCategoryCollector As IList(Of Element) = EquipConnCollector.OfCategory(BuiltInCategory.OST_ElectricalFixtures).WhereElementIsNotElementType.ToElements
        Dim EquipmentConnectionList As New List(Of Element)
        ' A fixture counts as an equipment connection when its family name contains both
        ' "equipment" and "connection", ignoring case; e.g. "Equipment Connection - 3 Phase"
        ' qualifies and "Junction Box" does not. Four of the checks iterate this list.
        For Each ThisElement As Element In EquipConnOfCategoryCollector
            Dim ThisFamilyName As String = RTObj.GetFamilyStringFromElement(ThisElement, MyDoc)
            If (ThisFamilyName.ToLower.Contains("equipment") And ThisFamilyName.ToLower.Contains("connection")) Then
                EquipmentConnectionList.Add(ThisElement)
            End If
        Next
        '*******************

        'Create List of Mechanical Equipment that has an electrical power connector
        Dim MechEquipsWithElecConnector As New List(Of Element)
        ' Applies the same power-connector test used for electrical equipment to mechanical
        ' equipment of the chosen document; the result feeds the check for mechanical units
        ' without a matching equipment connection.
        For Each ThisElement As Element In MechEquipOfCategoryCollector
            Dim EquipmentFamil As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not EquipmentFamil Is Nothing Then
                Dim MepEquipmentModel As MEPModel = EquipmentFamil.MEPModel
                If Not MepEquipmentModel Is Nothing Then
                    Dim ElecSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = MepEquipmentModel.GetElectricalSystems
                    Dim ThisMEPConnector As Autodesk.Revit.DB.ConnectorManager
                    Try
                        ThisMEPConnector = MepEquipmentModel.ConnectorManager()
                    Catch ex As Exception
                        Continue For 'We can not manage a family without a Mepmodel
                    End Try
                    Dim ThisMEPSet As Autodesk.Revit.DB.ConnectorSet = Nothing
                    If Not ThisMEPConnector Is Nothing Then
                        Try
                            ThisMEPSet = ThisMEPConnector.Connectors 'Grabs Connector set
                        Catch ex As Exception
                            Dim Test As String = ""

                        End Try
                    End If
                    Dim IsConnected As Boolean = False
                    If Not ThisMEPSet Is Nothing Then
                        For Each aConnector As Autodesk.Revit.DB.Connector In ThisMEPSet
                            If aConnector.Domain = Domain.DomainElectrical Then
                                If ((aConnector.ElectricalSystemType = ElectricalSystemType.PowerBalanced) Or (aConnector.ElectricalSystemType = ElectricalSystemType.PowerCircuit) Or (aConnector.ElectricalSystemType = ElectricalSystemType.PowerUnBalanced)) Then
                                    IsConnected = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If IsConnected = True Then
                        MechEquipsWithElecConnector.Add(ThisElement)
                    End If
                End If
            End If
        Next

        '***********************************************************************************************
        '************    SHEETS
        '***********************************************************************************************
        Dim SheetsCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Sheets of the host are read by both production checks, which skip sheets whose scheduled
        ' parameter is 0.
        Dim SheetsOfCategoryCollector As IList(Of Element) = SheetsCollector.OfCategory(BuiltInCategory.OST_Sheets).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************    VIEWS
        '***********************************************************************************************
        Dim ImageViewsCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim ImageViewsOfCategoryCollector As IList(Of Element) = ImageViewsCollector.OfCategory(BuiltInCategory.OST_Views).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************    GENERIC ANNOTATIONS
        '***********************************************************************************************
        Dim GenAnnoCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Generic annotations are scanned later by family name for north arrows and scales; each
        ' one found contributes the id of the view that owns it.
        Dim GenAnnoOfCategoryCollector As IList(Of Element) = GenAnnoCollector.OfCategory(BuiltInCategory.OST_GenericAnnotation).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************    ScheduleSheetInstances
        '***********************************************************************************************
        Dim ScheduleSheetInstancesCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Schedule instances on sheets let the empty-sheet check tell real schedules from
        ' titleblock revision schedules.
        Dim ScheduleSheetInstancesOfCategoryCollector As IList(Of Element) = ScheduleSheetInstancesCollector.OfCategory(BuiltInCategory.OST_ScheduleGraphics).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************    RASTER IMAGES
        '***********************************************************************************************
        Dim RasterImagesCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Raster images are used by the empty-sheet check; a sheet that owns an image is not
        ' reported as empty.
        Dim RasterImagesOfCategoryCollector As IList(Of Element) = RasterImagesCollector.OfCategory(BuiltInCategory.OST_RasterImages).WhereElementIsNotElementType.ToElements
        '*******************

        '***********************************************************************************************
        '************   DAMPERS
        '***********************************************************************************************
        Dim DampersCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Duct accessories of the host supply the fire/smoke damper check in the life safety
        ' group.
        Dim DampersOfCategoryCollector As IList(Of Element) = DampersCollector.OfCategory(BuiltInCategory.OST_DuctAccessory).WhereElementIsNotElementType.ToElements
        '*******************


        '******************************************************************************
        Dim ActiveFilePath As String = MyDoc.PathName
        Dim OutputString As String
        '***********************************************************************************************************
        'The following code is to print the text into the HTML File
        '***********************************************************************************************************
        OutputString = "<HTML>"
        ' The utf-8 declaration lets non-ASCII text from the model and the mark characters written
        ' in the sheet check display as written.
        OutputString &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        OutputString &= "<TITLE>MEP Model QA/QC Report</TITLE></head><BODY bgcolor=""#ffffff"">"
        OutputString &= "<div align=""center""><table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<h1 align=""center"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>MEP Model QA/QC Report</b><BR><span style="" font-size:8pt; "">" & HtmlText(ActiveFilePath) & "<BR>Please also reference the <b>Parameter Linker</b> and the electrical <b>Power Suite</b> reports for additional coordination items.</span></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The ELECTRICAL group title shares the opening fragment, so it stays on the page even
        ' when every electrical check is hidden.
        OutputString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>ELECTRICAL</b><hr></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        ' After each fragment is stored OutputString is reset to empty, so every later section
        ' starts from a blank string.
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""

        ' TextSize is used as the left padding of each cell paragraph in pixels, not as a font
        ' size. TableCellWidth is the percentage width of each nested-table column, and five
        ' columns at 20 make 100.
        Dim TextSize As Integer
        Dim TableCellWidth As Integer
        TextSize = 10
        TableCellWidth = 20


        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL EQUIPMENT ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u>Electrical Equipment <b>Not Connected</b></u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"

        OutputString &= "<tr>"
        ' Header cells are TableCellWidth percent wide with a solid border; four labelled columns
        ' plus one borderless cell give 5 × 20 = 100 percent.
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Level</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Family and Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        ' A borderless empty cell fills out the fifth 20 percent column.
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"

        HasPrintedAnIssue = False
        ' TempList4 collects the filtered equipment that no circuit from another piece of
        ' equipment feeds.
        Dim TempList4 As New List(Of Element)
        ' Equipment counts as connected when one of its electrical systems has a base equipment
        ' other than itself, i.e. it is a load on another element. Systems whose base equipment is
        ' the element itself, or has none, do not count. An exception while reading a system is
        ' swallowed, so that system is treated as not feeding the element.
        For Each ThisElement As Element In FilteredElecEquips
            Dim FoundIssue As Boolean = False
            Dim FindEquipmentFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not FindEquipmentFamily Is Nothing Then
                Dim FindEquipmentModel As MEPModel = FindEquipmentFamily.MEPModel
                Dim FindEquipmentSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = FindEquipmentModel.GetElectricalSystems
                If Not FindEquipmentSystems Is Nothing Then
                    For Each EquipmentCircuit As Autodesk.Revit.DB.Electrical.ElectricalSystem In FindEquipmentSystems
                        Try
                            ' BaseEquipment is the element a circuit starts from; when it equals
                            ' the equipment itself, the circuit is one the equipment feeds rather
                            ' than one feeding it.
                            If Not EquipmentCircuit.BaseEquipment Is Nothing Then
                                If EquipmentCircuit.BaseEquipment.Id <> FindEquipmentFamily.Id Then
                                    FoundIssue = True
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
                ' Only equipment that is a family instance can be added; elements failing the
                ' TryCast are neither listed nor counted.
                If FoundIssue = False Then TempList4.Add(ThisElement)
            End If
        Next
        ' Each unconnected element becomes one row. Its Name cell shows the panel-name parameter,
        ' prefixed by the phase tag when one is set, e.g. panel "LP-1" with phase tag "NEW" gives
        ' "NEW: LP-1".
        For Each ThisIssue As Element In TempList4
            HasPrintedAnIssue = True
            Dim PanelNamePhaseTag As String
            ' The panel name is read by its localized label; an element without that parameter
            ' leaves PanelNamePhaseTag as Nothing, which then concatenates as an empty string.
            Dim TagParam As Parameter = ThisIssue.LookupParameter(ElecPanelName)
            If Not TagParam Is Nothing Then
                PanelNamePhaseTag = TagParam.AsString
            End If
            Dim PhaseParam As Parameter = ThisIssue.LookupParameter(PhaseTag)
            If Not PhaseParam Is Nothing Then
                Dim PhaseString As String = PhaseParam.AsString
                ' An empty or missing phase tag leaves the name unchanged, since in VB a Nothing
                ' string also equals "".
                If Not PhaseString = "" Then
                    PanelNamePhaseTag = PhaseString & ": " & PanelNamePhaseTag
                End If
            End If
            ' Level and "Family and Type" are read through GeneralTools by name, with the host
            ' passed as the document argument.
            Dim ElecLevel As String = RTObj.GetParameterOrPropertyValue(ThisIssue, FamilyLevel, MyDoc, "Either", MyDoc)
            Dim ElecFamType As String = RTObj.GetParameterOrPropertyValue(ThisIssue, "Family and Type", MyDoc, "Either", MyDoc)
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
            OutputString &= HtmlText(PanelNamePhaseTag) & "</p>"
            OutputString &= "</td>"

            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
            OutputString &= HtmlText(ElecLevel) & "</p>"
            OutputString &= "</td>"

            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
            OutputString &= HtmlText(ElecFamType) & "</p>"
            OutputString &= "</td>"

            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
            ' Element ids are inserted without HtmlText because they are numeric text.
            OutputString &= ThisIssue.Id.ToString() & "</p>"
            OutputString &= "</td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
            OutputString &= "</tr>"
        Next
        ' With no issue rows, a single green placeholder row keeps the nested table from being
        ' empty, and HasPrintedAnIssue stays False so the fragment can be hidden.
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            ' The placeholder row has four bordered cells, one under each labelled header column.
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' First of the sixteen progress steps; each later check ends the same way.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        ' DoEvents lets the window paint the bar and handle queued input while the checks run.
        ' That input includes the checkbox, so its handler can run before this method returns;
        ' the model combo stays disabled until the run ends.
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL CIRCUIT RATING VS. AMPERAGE ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        ' ElecAmpage appears in both the title and the lookups, so changing that string renames
        ' the section and the parameter searched for at once.
        OutputString &= "<u><BR>Electrical Equipment <b>" & ElecAmpage & "</b> Different Than Circuit Rating</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>" & ElecAmpage & "</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Main Type |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Circuit Rating</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"

        OutputString &= "</tr>"

        HasPrintedAnIssue = False
        ' MainAmpsCircuit receives the equipment's own parameter value and MainAmpsFamily the
        ' feeding circuit's rating; they start at 0 and -1 so that any case where one side is not
        ' found still differs. E.g. Main Amps 225 on equipment fed by a 225 circuit passes, 225
        ' against a 200 circuit is listed, and equipment with no parameter keeps 0 against -1 and
        ' is listed with an empty rating column.
        For Each ThisElement As Element In FilteredElecEquips
            Dim FoundIssue As Boolean = False
            Dim FindEquipmentFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not FindEquipmentFamily Is Nothing Then
                Dim MainAmpsCircuit As Double = 0
                Dim MainAmpsFamily As Double = -1
                Dim AmpParam As Parameter = FindEquipmentFamily.LookupParameter(ElecAmpage)
                ' The parameter is looked up on the instance first and then on its type, so it may
                ' be defined at either level.
                If AmpParam Is Nothing Then AmpParam = FindEquipmentFamily.Symbol.LookupParameter(ElecAmpage)
                If Not AmpParam Is Nothing Then
                    ' The circuit is searched only when the parameter exists; without it the
                    ' values stay 0 and -1.
                    MainAmpsCircuit = AmpParam.AsDouble
                    Dim FindEquipmentModel As MEPModel = FindEquipmentFamily.MEPModel
                    Dim FindEquipmentSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = FindEquipmentModel.GetElectricalSystems
                    If Not FindEquipmentSystems Is Nothing Then
                        For Each EquipmentCircuit As Autodesk.Revit.DB.Electrical.ElectricalSystem In FindEquipmentSystems
                            Try
                                If Not EquipmentCircuit.BaseEquipment Is Nothing Then
                                    If EquipmentCircuit.BaseEquipment.Id <> FindEquipmentFamily.Id Then
                                        ' Only the first circuit that feeds the equipment from
                                        ' elsewhere is compared; Exit For ends the search there.
                                        MainAmpsFamily = EquipmentCircuit.Rating
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
                ' The comparison is exact equality of two doubles, so values must agree to the
                ' last digit to pass.
                If MainAmpsCircuit <> MainAmpsFamily Then
                    ' The row cells are re-read as strings through GeneralTools, separately from
                    ' the double used in the comparison.
                    Dim ElecName As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecPanelName, MyDoc, "Either", MyDoc)
                    Dim ElecAmpDetail As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecAmpage, MyDoc, "Either", MyDoc)
                    Dim DeviceTypeMain As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecType, MyDoc, "Either", MyDoc)
                    Dim DeviceCircuitRating As String
                    ' -1 marks that no feeding circuit was found and is shown as an empty cell
                    ' rather than as "-1".
                    If MainAmpsFamily = -1 Then
                        DeviceCircuitRating = ""
                    Else
                        DeviceCircuitRating = CStr(MainAmpsFamily)
                    End If
                    ' The phase tag, when set, is put in front of the panel name in the form "TAG:
                    ' name".
                    Dim TagDataParam As Parameter = ThisElement.LookupParameter(PhaseTag)
                    If Not TagDataParam Is Nothing Then
                        Dim TagDataString As String = TagDataParam.AsString
                        If Not TagDataString = "" Then
                            ElecName = TagDataString & ": " & ElecName
                        End If
                    End If
                    HasPrintedAnIssue = True
                    OutputString &= "<tr>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ElecName) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ElecAmpDetail) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(DeviceTypeMain) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= DeviceCircuitRating & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= ThisElement.Id.ToString() & "</p>"
                    OutputString &= "</td>"
                    OutputString &= "</tr>"
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            ' The placeholder row here has five bordered cells, one for each labelled header
            ' column of this table.
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If

        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Second progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()


        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL PANEL SCHEDULE NOT ON SHEETS
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR><b>Panel Schedule</b> Not On Sheets</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        ' The first column header is the localized panel-name label rather than a fixed word.
        OutputString &= "<b>" & ElecPanelName & "</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Schedule Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Names of schedule instances placed on sheets; a panel schedule view counts as placed
        ' when its own name appears in this list, so placement is decided by name, not by id.
        Dim ICollectorList As New List(Of String)
        For Each ThisSchedule As Element In PanelSchedGraphicsOfCategoryCollector
            ICollectorList.Add(ThisSchedule.Name)
        Next
        ' Each element is assigned to a PanelScheduleView directly; the collector was filtered by
        ' that class, so the conversion holds for every element it returns.
        For Each ThisElement As Element In PanelSchedOfClassCollector
            Dim ThisPanelSched As PanelScheduleView = ThisElement
            If ThisPanelSched.IsPanelScheduleTemplate = True Then 'Check to ensure it is not a PanelSchedule Template
                Continue For
            Else
                ' E.g. a schedule view named "LP-1" with an instance named "LP-1" on any sheet is
                ' skipped; a view with no same-named instance is listed.
                If ICollectorList.Contains(ThisPanelSched.Name) = True Then
                    Continue For
                Else
                    OutputString &= "<tr>"
                    ' GetPanel gives the id of the panel the schedule belongs to; a panel that
                    ' cannot be found leaves the Panel Name cell empty.
                    Dim ThisPanelId As ElementId = ThisPanelSched.GetPanel
                    Dim PanelNameText As String = ""
                    Dim PanelElement As Element = Nothing
                    If Not ThisPanelId Is Nothing Then
                        PanelElement = MyDoc.GetElement(ThisPanelId)
                        If Not PanelElement Is Nothing Then PanelNameText = PanelElement.Name
                    End If
                    ' The phase-tag prefix is read from the panel element, so it is added only
                    ' when the panel was found.
                    If Not PanelElement Is Nothing Then
                        Dim PhaseParam As Parameter = PanelElement.LookupParameter(PhaseTag)
                        If Not PhaseParam Is Nothing Then
                            Dim PhaseString As String = PhaseParam.AsString
                            If Not PhaseString = "" Then
                                PanelNameText = PhaseString & ": " & PanelNameText
                            End If
                        End If
                    End If
                    HasPrintedAnIssue = True
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(PanelNameText) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ThisPanelSched.Name) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                    OutputString &= "</tr>"
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            ' Two placeholder cells match the two labelled columns; the borderless padding cells
            ' of the header are not repeated.
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Third progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()


        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL PANEL WITH LOAD BUT NO SCHEDULE ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Panel with Load But <b>Missing Panel Schedule</b></u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"

        HasPrintedAnIssue = False
        ' Ids of the panels that have a non-template schedule view; equipment whose id is in this
        ' list is skipped below.
        Dim ListOfPanelScheduleElementIds As New List(Of ElementId)
        ' The loop variable is typed PanelScheduleView, so each element of the collector is
        ' converted as it is read.
        For Each ThisPanelSched As PanelScheduleView In PanelSchedOfClassCollector
            If ThisPanelSched.IsPanelScheduleTemplate = True Then
                Continue For 'If this is a template then Ignore
            Else
                Dim PanelId As ElementId = ThisPanelSched.GetPanel
                ListOfPanelScheduleElementIds.Add(PanelId)
            End If
        Next
        For Each ThisElement As Element In FilteredElecEquips
            Dim PanelFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not PanelFamily Is Nothing Then
                ' The family part type is read from the equipment's family, and only the value 14
                ' is examined in this check; equipment of any other part type is passed over.
                Dim PanelParam As Parameter = PanelFamily.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                If Not PanelParam Is Nothing Then
                    Dim PanelType As Integer = PanelParam.AsInteger
                    Dim PanelTypeString As String = PanelParam.AsValueString
                    If PanelType = 14 Then
                        ' A panel with a schedule view, even one not placed on a sheet, passes
                        ' this check; the previous check covers placement.
                        If ListOfPanelScheduleElementIds.Contains(ThisElement.Id) Then
                            Continue For
                        Else
                            ' RBS_ELEC_PANEL_TOTALLOAD_PARAM is read as a raw double; a missing
                            ' parameter or a total load of exactly 0 skips the panel.
                            Dim LoadParam As Parameter = ThisElement.Parameter(BuiltInParameter.RBS_ELEC_PANEL_TOTALLOAD_PARAM)
                            If Not LoadParam Is Nothing Then
                                Dim LoadValue As Double = LoadParam.AsDouble
                                If LoadValue = 0 Then
                                    Continue For
                                Else
                                    Dim PanelNamePhaseTag As String
                                    ' Here the row label is the element's Name, prefixed by its
                                    ' phase tag when set, not the panel-name parameter used in the
                                    ' first check.
                                    PanelNamePhaseTag = ThisElement.Name
                                    Dim TagDataParam As Parameter = ThisElement.LookupParameter(PhaseTag)
                                    If Not TagDataParam Is Nothing Then
                                        Dim TagDataString As String = TagDataParam.AsString
                                        If Not TagDataString = "" Then
                                            PanelNamePhaseTag = TagDataString & ": " & PanelNamePhaseTag
                                        End If
                                    End If
                                    ' Only panels of part type 14, without a schedule view and
                                    ' with a nonzero total load, reach this row.
                                    HasPrintedAnIssue = True
                                    OutputString &= "<tr>"
                                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                    OutputString &= HtmlText(PanelNamePhaseTag) & "</p>"
                                    OutputString &= "</td>"

                                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                    OutputString &= ThisElement.Id.ToString & "</p>"
                                    OutputString &= "</td>"

                                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                                    OutputString &= "</tr>"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Fourth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()


        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL EQUIPMENT CIRCUIT LOADNAME ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Electrical Equipment Circuit <b>Load Name</b> Does Not Contain the Panel Name</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Circuit Load Name</b></p>"
        OutputString &= "</td>"


        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Panel</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Circuit Number</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"

        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' For each equipment the first circuit feeding it from other equipment is tested: its
        ' LoadName must contain the equipment's Name, ignoring case. E.g. Name "LP-1" passes with
        ' load name "PANEL LP-1" and is listed with "SPARE". Equipment with no feeding circuit
        ' writes no row.
        For Each ThisElement As Element In FilteredElecEquips
            Dim FoundIssue As Boolean = False
            Dim FindEquipmentFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not FindEquipmentFamily Is Nothing Then
                Dim FindEquipmentModel As MEPModel = FindEquipmentFamily.MEPModel
                ' The equipment passed the MEP model test when the filtered list was built, so
                ' GetElectricalSystems is called without a Nothing check here.
                Dim FindEquipmentSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = FindEquipmentModel.GetElectricalSystems
                If Not FindEquipmentSystems Is Nothing Then
                    For Each EquipmentCircuit As Autodesk.Revit.DB.Electrical.ElectricalSystem In FindEquipmentSystems
                        Try
                            If Not EquipmentCircuit.BaseEquipment Is Nothing Then
                                If EquipmentCircuit.BaseEquipment.Id <> FindEquipmentFamily.Id Then
                                    ' Any exception while reading the circuit falls to the empty
                                    ' Catch and the next system is tried.
                                    Dim CircuitLoadName As String = EquipmentCircuit.LoadName()
                                    If Not CircuitLoadName.ToLower.Contains(FindEquipmentFamily.Name.ToLower) Then
                                        ' The Name column shows the panel-name parameter, while
                                        ' the comparison used the element's Name property.
                                        Dim ElecName As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecPanelName, MyDoc, "Either", MyDoc)
                                        Dim ElecSwitchID As String = CircuitLoadName
                                        ' Panel and circuit number come from the feeding circuit
                                        ' itself, so the row points to where the load name can be
                                        ' edited.
                                        Dim ElecPanelBoardName As String = EquipmentCircuit.PanelName
                                        Dim ElecCircuitNumber As String = EquipmentCircuit.CircuitNumber
                                        HasPrintedAnIssue = True
                                        OutputString &= "<tr>"
                                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                        OutputString &= HtmlText(ElecName) & "</p>"
                                        OutputString &= "</td>"

                                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                        OutputString &= HtmlText(ElecSwitchID) & "</p>"
                                        OutputString &= "</td>"

                                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                        OutputString &= HtmlText(ElecPanelBoardName) & "</p>"
                                        OutputString &= "</td>"

                                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                        OutputString &= HtmlText(ElecCircuitNumber) & "</p>"
                                        OutputString &= "</td>"

                                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                        OutputString &= ThisElement.Id.ToString() & "</p>"
                                        OutputString &= "</td>"
                                        OutputString &= "</tr>"
                                    End If
                                    ' Exit For follows the test whether or not the name matched,
                                    ' so each equipment is judged on its first feeding circuit and
                                    ' yields at most one row.
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Fifth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()


        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL EQUIPMENT MAIN TYPE ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Electrical Equipment <b>Main Type |G|</b> Does Not Match Default</u><br>"
        OutputString &= "<span style="" font-size:8pt; "">Rule: Panelboards fed from a transformer should be set to " & ValueMCB & "</span></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Fed From</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Main Type |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Default Main Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' The expected value starts as MLO and switches to MCB only when the first circuit feeding
        ' the equipment comes from an element whose family part type is 15. The equipment is
        ' listed when its Main Type text does not contain the expected value, ignoring case: "MLO
        ' 225A" passes when MLO is expected, and "MCB" is listed.
        For Each ThisElement As Element In FilteredElecEquips
            Dim PanelFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not PanelFamily Is Nothing Then
                Dim PanelParam As Parameter = PanelFamily.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                If Not PanelParam Is Nothing Then
                    Dim PanelType As Integer = PanelParam.AsInteger
                    Dim PanelTypeString As String = PanelParam.AsValueString
                    If PanelType = 14 Then
                        Dim DeviceMainType As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecType, MyDoc, "Either", MyDoc)
                        ' ValueMLO and ValueMCB are the only two values DefaultType can take.
                        Dim DefaultType As String = ValueMLO
                        Dim UpStreamDeviceName As String = ""
                        ' MEPModel is read without a Nothing test; equipment in the filtered list
                        ' has one, since the list was built from elements with an MEP model.
                        Dim ElectricalSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = PanelFamily.MEPModel.GetElectricalSystems
                        If Not ElectricalSystems Is Nothing Then
                            For Each MEPSystem As Autodesk.Revit.DB.Electrical.ElectricalSystem In ElectricalSystems
                                Try
                                    If Not MEPSystem.BaseEquipment Is Nothing Then
                                        If MEPSystem.BaseEquipment.Id <> PanelFamily.Id Then
                                            ' The upstream element is fetched from the host
                                            ' document, and its panel-name parameter fills the Fed
                                            ' From column.
                                            Dim UpStreamPanel As Element = MyDoc.GetElement(MEPSystem.BaseEquipment.Id)
                                            If Not UpStreamPanel Is Nothing Then
                                                UpStreamDeviceName = RTObj.GetParameterOrPropertyValue(UpStreamPanel, ElecPanelName, MyDoc, "Either", MyDoc)
                                                Dim UpStreamPanelFam As FamilyInstance = TryCast(UpStreamPanel, FamilyInstance)
                                                ' If the upstream element is not a family instance
                                                ' the cast yields Nothing, the property access
                                                ' throws, and the Catch leaves DefaultType at MLO.
                                                Dim UpStreamPanelParam As Parameter = UpStreamPanelFam.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                                                If Not UpStreamPanelParam Is Nothing Then
                                                    Dim UpStreamPanelType As Integer = UpStreamPanelParam.AsInteger
                                                    Dim UpStreamPanelTypeString As String = UpStreamPanelParam.AsValueString
                                                    If UpStreamPanelType = 15 Then DefaultType = ValueMCB
                                                End If
                                            End If
                                            ' Only the first feeding circuit decides the default;
                                            ' Exit For stops the search even when the upstream
                                            ' part type is not 15.
                                            Exit For
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                        'If DefaultType does not match the actual Main Type then print issue
                        If DeviceMainType Is Nothing Then DeviceMainType = ""
                        If Not DeviceMainType.ToLower.Contains(DefaultType.ToLower) Then
                            'Put Phase in front of the Device Name
                            Dim ElecLoadName As String = ThisElement.Name
                            Dim PhaseParam As Parameter = ThisElement.LookupParameter(PhaseTag)
                            If Not PhaseParam Is Nothing Then
                                Dim PhaseString As String = PhaseParam.AsString
                                If Not PhaseString = "" Then
                                    ElecLoadName = PhaseString & ": " & ElecLoadName
                                End If
                            End If
                            HasPrintedAnIssue = True
                            OutputString &= "<tr>"
                            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                            OutputString &= HtmlText(ElecLoadName) & "</p>"
                            OutputString &= "</td>"

                            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                            OutputString &= HtmlText(UpStreamDeviceName) & "</p>"
                            OutputString &= "</td>"

                            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                            OutputString &= HtmlText(DeviceMainType) & "</p>"
                            OutputString &= "</td>"

                            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                            ' DefaultType is one of the two constants, so it is written without
                            ' escaping.
                            OutputString &= DefaultType & "</p>"
                            OutputString &= "</td>"

                            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                            OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                            OutputString &= ThisElement.Id.ToString() & "</p>"
                            OutputString &= "</td>"
                            OutputString &= "</tr>"

                        End If
                    End If
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Sixth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK FOR EQUIPMENT CONNECTIONS THAT POTENTIALLY MISUSE THE MOTOR FEEDER
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Equipment Connection Potentially <b>Misusing a Motor Feeder</b></u><br>"
        OutputString &= "<span style="" font-size:8pt; "">Rule: Equipment Connection with overridden FLA or Apparent Load may indicate that non-motor loads are present and not eligible to use a motor-specific feeder ending in 'M'</span></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Tag-Tag Number |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Feeder</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Possible Correction</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' A connection is listed only when it has a Tag value, its Feeder value ends in "M" in any
        ' case, and either override parses to a nonzero number. The suggested correction is the
        ' feeder with its last character removed, e.g. feeder "20AM" suggests "20A".
        For Each ThisElement As Element In EquipmentConnectionList
            Dim FoundIssue As Boolean = False
            Dim CircuitFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not CircuitFamily Is Nothing Then

                ' The tag is also the first half of the row label, joined to the tag number with a
                ' hyphen.
                Dim ElecTagLineOne As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecTag, MyDoc, "Either", MyDoc)
                ' A Nothing tag skips every later test, so such a connection is not listed here.
                If ElecTagLineOne Is Nothing Then
                    ElecTagLineOne = ""
                Else
                    Dim ElecFeederValue As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecFeeder, MyDoc, "Either", MyDoc)
                    ' In VB this comparison is also true for Nothing, so a missing feeder value
                    ' skips the connection too.
                    If ElecFeederValue = "" Then
                        Continue For
                    Else
                        ' ToUpper makes "m" and "M" equivalent.
                        If Not ElecFeederValue.ToUpper.EndsWith("M") Then
                            Continue For
                        End If
                    End If
                    'Get the overridden parameter at the equipment connection level
                    Dim ElecFLAParamText As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecFLA, MyDoc, "Either", MyDoc)
                    Dim ElecFLAValue As Double = 0
                    If Not ElecFLAParamText = "" Then
                        Try
                            ElecFLAValue = CDbl(ElecFLAParamText)
                        Catch ex As Exception
                            Dim tst As String = ""
                        End Try
                    End If
                    Dim ElecApparentLoadParamText As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecApparentLoad, MyDoc, "Either", MyDoc)
                    Dim ElecApparentLoadValue As Double = 0
                    If Not ElecApparentLoadParamText = "" Then
                        Try
                            ElecApparentLoadValue = CDbl(ElecApparentLoadParamText)
                        Catch ex As Exception
                            Dim tst As String = ""
                        End Try
                    End If
                    ' Either override alone is enough, e.g. FLA 12.5 with apparent load 0 is
                    ' listed.
                    If (Not ElecFLAValue = 0) Or (Not ElecApparentLoadValue = 0) Then
                        ' Tag and tag number form the row label, e.g. tag "EC" and number "4" give
                        ' "EC-4".
                        Dim ConnectionNumber As String = ElecTagLineOne & "-" & RTObj.GetParameterOrPropertyValue(ThisElement, ElecTagNumber, MyDoc, "Either", MyDoc)
                        HasPrintedAnIssue = True
                        OutputString &= "<tr>"
                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= HtmlText(ConnectionNumber) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= HtmlText(ElecFeederValue) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        ' Substring takes the length minus one, which is at least zero because the
                        ' value is known to end in "M".
                        OutputString &= HtmlText(ElecFeederValue.Substring(0, ElecFeederValue.Length - 1)) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= ThisElement.Id.ToString() & "</p>"
                        OutputString &= "</td>"
                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                        OutputString &= "</tr>"
                    End If
                End If

            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Seventh progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK COORDINATION ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><br><br><b>MEP COORDINATION</b><hr></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""

        '***********************************************************************************************************
        '************   CHECK FOR EQUIPMENT CONNECTION BREAKER SIZE ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u>Equipment Connection <b>Breaker Size |G|</b> Does Not Match Circuit Rating</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Tag-Tag Number |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Breaker Size |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Panel-Circuit Number</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Circuit Rating</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Mirrors the Main Amps check, applied to equipment connections and their Breaker Size
        ' parameter. E.g. breaker 20 on a 20 circuit passes, 20 on a 30 circuit is listed, and a
        ' connection without the parameter keeps 0 against -1 and is listed with empty circuit
        ' cells.
        For Each ThisElement As Element In EquipmentConnectionList
            Dim FoundIssue As Boolean = False
            Dim FindEquipmentFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not FindEquipmentFamily Is Nothing Then
                Dim MainAmpsCircuit As Double = 0
                Dim MainAmpsFamily As Double = -1
                Dim ConnectionBreakerSize As String = ""
                Dim AmpParam As Parameter = FindEquipmentFamily.LookupParameter(ElecBreakerSize)
                ' The instance parameter is preferred; the type parameter is used when the
                ' instance has none.
                If AmpParam Is Nothing Then AmpParam = FindEquipmentFamily.Symbol.LookupParameter(ElecBreakerSize)
                If Not AmpParam Is Nothing Then
                    MainAmpsCircuit = AmpParam.AsDouble
                    Dim FindEquipmentModel As MEPModel = FindEquipmentFamily.MEPModel
                    Dim FindEquipmentSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = FindEquipmentModel.GetElectricalSystems
                    If Not FindEquipmentSystems Is Nothing Then
                        For Each EquipmentCircuit As Autodesk.Revit.DB.Electrical.ElectricalSystem In FindEquipmentSystems
                            Try
                                If Not EquipmentCircuit.BaseEquipment Is Nothing Then
                                    If EquipmentCircuit.BaseEquipment.Id <> FindEquipmentFamily.Id Then
                                        MainAmpsFamily = EquipmentCircuit.Rating
                                        ' The Panel-Circuit Number cell joins panel name and
                                        ' circuit number with a hyphen, e.g. "LP-1" and "12" give
                                        ' "LP-1-12".
                                        ConnectionBreakerSize = EquipmentCircuit.PanelName & "-" & EquipmentCircuit.CircuitNumber
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
                ' Exact double comparison, as in the Main Amps check.
                If MainAmpsCircuit <> MainAmpsFamily Then
                    ' GeneralTools results are concatenated with "&", which treats Nothing as
                    ' empty, so a connection missing both values shows just "-".
                    Dim ElecName As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecTag, MyDoc, "Either", MyDoc) & "-" & RTObj.GetParameterOrPropertyValue(ThisElement, ElecTagNumber, MyDoc, "Either", MyDoc)
                    Dim ElecAmpDetail As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecBreakerSize, MyDoc, "Either", MyDoc)
                    Dim DeviceCircuitRating As String
                    If MainAmpsFamily = -1 Then
                        DeviceCircuitRating = ""
                    Else
                        DeviceCircuitRating = CStr(MainAmpsFamily)
                    End If
                    HasPrintedAnIssue = True
                    OutputString &= "<tr>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ElecName) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ElecAmpDetail) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ConnectionBreakerSize) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= DeviceCircuitRating & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= ThisElement.Id.ToString() & "</p>"
                    OutputString &= "</td>"
                    OutputString &= "</tr>"
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Eighth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK FOR MECHANICAL EQUIPMENT WITHOUT A MATCHING ELECTRICAL EQUIPMENT CONNECTION
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Mechanical Equipment with Electrical Connector but <b>No Matching Electrical Equipment Connection</b></u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Type Mark</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Mark</b></p>"
        OutputString &= "</td>"

        ' The Family and Type column is twice TableCellWidth, so 20 + 20 + 40 + 20 = 100 percent
        ' over four columns.
        OutputString &= "<td style=""width: " & TableCellWidth * 2 & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Family and Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' A unit matches when some equipment connection has Tag equal to the unit's Type Mark and
        ' Tag Number equal to its Mark, both compared ignoring case; e.g. Type Mark "AHU" and Mark
        ' "1" match a connection with tag "ahu" and tag number "1". Units in this list come from
        ' the chosen mechanical document, connections from the host.
        For Each ThisElement As Element In MechEquipsWithElecConnector
            Dim ThisMechFam As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            Dim MechTypeMark As String = ""
            ' Every element in this list passed the FamilyInstance test when the list was built,
            ' so the cast succeeds.
            Dim MechTypeMarkParam As Parameter = ThisMechFam.Symbol.LookupParameter(FamilyTypeMark)
            If Not MechTypeMarkParam Is Nothing Then MechTypeMark = MechTypeMarkParam.AsString
            Dim MechMark As String = ""
            Dim MechMarkParam As Parameter = ThisElement.LookupParameter(FamilyMark)
            If Not MechMarkParam Is Nothing Then MechMark = MechMarkParam.AsString
            ' Missing values become "", so a unit without marks matches a connection without tag
            ' values.
            If MechTypeMark Is Nothing Then MechTypeMark = ""
            If MechMark Is Nothing Then MechMark = ""
            Dim HasMatchedConnection As Boolean = False
            For Each ThisConnection As Element In EquipmentConnectionList 'Checks the equipment connections for a Tag and Tag Number matching the Type Mark and Mark
                Dim ConnectionFam As FamilyInstance = TryCast(ThisConnection, FamilyInstance)
                Dim ElecConnTag As String = ""
                ' Tag is read from the connection's type and Tag Number from the instance,
                ' mirroring Type Mark on the type and Mark on the instance of the unit.
                Dim ElecConnTagParam As Parameter = ConnectionFam.Symbol.LookupParameter(ElecTag)
                If Not ElecConnTagParam Is Nothing Then ElecConnTag = ElecConnTagParam.AsString
                Dim ElecConnTagNumber As String = ""
                Dim ElecConnTagNumberParam As Parameter = ThisConnection.LookupParameter(ElecTagNumber)
                If Not ElecConnTagNumberParam Is Nothing Then ElecConnTagNumber = ElecConnTagNumberParam.AsString
                If ElecConnTag Is Nothing Then ElecConnTag = ""
                If ElecConnTagNumber Is Nothing Then ElecConnTagNumber = ""
                If ((MechTypeMark.ToLower = ElecConnTag.ToLower) And (MechMark.ToLower = ElecConnTagNumber.ToLower)) Then
                    HasMatchedConnection = True
                    Exit For
                End If
            Next
            If HasMatchedConnection = False Then
                ' Family and Type is read through GeneralTools with the host passed as the
                ' document argument.
                Dim MechFamType As String = RTObj.GetParameterOrPropertyValue(ThisElement, "Family and Type", MyDoc, "Either", MyDoc)
                Dim PhaseTagParam As Parameter = ThisElement.LookupParameter(PhaseTag)
                If Not PhaseTagParam Is Nothing Then
                    Dim PhaseTagVal As String = PhaseTagParam.AsString
                    ' The phase tag goes in front of the Type Mark in the first column, e.g. "NEW:
                    ' AHU".
                    If Not PhaseTagVal = "" Then
                        MechTypeMark = PhaseTagVal & ": " & MechTypeMark
                    End If
                End If
                HasPrintedAnIssue = True
                OutputString &= "<tr>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= HtmlText(MechTypeMark) & "</p>"
                OutputString &= "</td>"

                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= HtmlText(MechMark) & "</p>"
                OutputString &= "</td>"

                OutputString &= "<td style=""width: " & TableCellWidth * 2 & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= HtmlText(MechFamType) & "</p>"
                OutputString &= "</td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= ThisElement.Id.ToString() & "</p>"
                OutputString &= "</td>"
                OutputString &= "</tr>"
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            ' The placeholder's third cell uses the same doubled width as the header.
            OutputString &= "<td style=""width: " & TableCellWidth * 2 & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Ninth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK FOR ELECTRICAL EQUIPMENT CONNECTIONS WITHOUT A MATCHING MECHANICAL EQUIPMENT
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Electrical Equipment Connection <b>Without a Matching Mechanical</b> Equipment</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Tag-Tag Number |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Each connection's tag and tag number are compared with the Type Mark and Mark of every
        ' mechanical unit in the chosen document, including units without a power connector, so a
        ' connection can match a unit the ninth check never examines.
        For Each ThisElement As Element In EquipmentConnectionList
            Dim ConnectionFam As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            Dim ElecConnTag As String = ""
            ' The connection is cast without a Nothing test; the equipment connection list was
            ' built from family-name matches on electrical fixtures.
            Dim ElecConnTagParam As Parameter = ConnectionFam.Symbol.LookupParameter(ElecTag)
            If Not ElecConnTagParam Is Nothing Then ElecConnTag = ElecConnTagParam.AsString
            Dim ElecConnTagNumber As String = ""
            Dim ElecConnTagNumberParam As Parameter = ThisElement.LookupParameter(ElecTagNumber)
            If Not ElecConnTagNumberParam Is Nothing Then ElecConnTagNumber = ElecConnTagNumberParam.AsString
            If ElecConnTag Is Nothing Then ElecConnTag = ""
            If ElecConnTagNumber Is Nothing Then ElecConnTagNumber = ""
            Dim HasMatchedMechEquip As Boolean = False
            For Each ThisMechEquip As Element In MechEquipOfCategoryCollector
                Dim ThisMechFam As FamilyInstance = TryCast(ThisMechEquip, FamilyInstance)
                Dim MechTypeMark As String = ""
                Dim MechTypeMarkParam As Parameter = ThisMechFam.Symbol.LookupParameter(FamilyTypeMark)
                If Not MechTypeMarkParam Is Nothing Then MechTypeMark = MechTypeMarkParam.AsString
                Dim MechMark As String = ""
                Dim MechMarkParam As Parameter = ThisMechEquip.LookupParameter(FamilyMark)
                If Not MechMarkParam Is Nothing Then MechMark = MechMarkParam.AsString
                If MechTypeMark Is Nothing Then MechTypeMark = ""
                If MechMark Is Nothing Then MechMark = ""
                If ((MechTypeMark.ToLower = ElecConnTag.ToLower) And (MechMark.ToLower = ElecConnTagNumber.ToLower)) Then 'Check whether the Tag and Tag Number of the Equipment Connection match the Type Mark and Mark of a Mechanical Equipment
                    HasMatchedMechEquip = True
                    Exit For
                End If
            Next
            ' A connection is listed once, however many units were tested; the first match ends
            ' the inner loop.
            If HasMatchedMechEquip = False Then
                HasPrintedAnIssue = True
                OutputString &= "<tr>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                ' Tag and number are joined with a hyphen before escaping, e.g. "EF" and "3" give
                ' "EF-3".
                OutputString &= HtmlText(ElecConnTag & "-" & ElecConnTagNumber) & "</p>"
                OutputString &= "</td>"

                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= ThisElement.Id.ToString() & "</p>"
                OutputString &= "</td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "</tr>"
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Tenth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   CHECK FOR EQUIPMENT CIRCUIT LOADNAME ISSUES
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Equipment Connection <b>Circuit Load Name</b> Does Not Contain Tag |G|</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Tag-Tag Number |G|</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Panel-Circuit Number</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Circuit Load Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Here CircuitLoadName receives the connection's Tag, and DeviceNumber below receives the
        ' feeding circuit's load name. The connection is listed when that load name does not
        ' contain the tag, ignoring case: tag "EF" passes with load name "EF-3" and is listed with
        ' "SPARE". A connection with no feeding circuit has an empty load name and is listed
        ' unless its tag is empty, since every string contains "".
        For Each ThisElement As Element In EquipmentConnectionList
            Dim FoundIssue As Boolean = False
            Dim CircuitFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not CircuitFamily Is Nothing Then
                Dim PanelCircuitNumber As String = ""
                ' A Nothing tag skips the whole test, so such connections are never listed here.
                Dim CircuitLoadName As String = RTObj.GetParameterOrPropertyValue(ThisElement, ElecTag, MyDoc, "Either", MyDoc)
                If CircuitLoadName Is Nothing Then
                    CircuitLoadName = ""
                Else
                    Dim DeviceNumber As String = ""
                    ' MEPModel is used without a Nothing test, and any exception it raises is not
                    ' caught in this method.
                    Dim ElectricalSystems As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = CircuitFamily.MEPModel.GetElectricalSystems
                    If Not ElectricalSystems Is Nothing Then
                        For Each MEPSystem As Autodesk.Revit.DB.Electrical.ElectricalSystem In ElectricalSystems
                            Try
                                If Not MEPSystem.BaseEquipment Is Nothing Then
                                    If MEPSystem.BaseEquipment.Id <> CircuitFamily.Id Then
                                        ' Only the first circuit that feeds the connection from
                                        ' elsewhere supplies the load name and the panel-circuit
                                        ' text.
                                        DeviceNumber = MEPSystem.LoadName()
                                        PanelCircuitNumber = MEPSystem.PanelName & "-" & MEPSystem.CircuitNumber
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                    ' A load name of Nothing becomes "", so the Contains test below runs instead
                    ' of throwing.
                    If DeviceNumber Is Nothing Then DeviceNumber = ""
                    If Not DeviceNumber.ToLower.Contains(CircuitLoadName.ToLower) Then
                        ' The row label joins the tag and tag number, e.g. "EF" and "3" give
                        ' "EF-3".
                        Dim ElecEquipConnNumber As String = CircuitLoadName & "-" & RTObj.GetParameterOrPropertyValue(ThisElement, ElecTagNumber, MyDoc, "Either", MyDoc)
                        HasPrintedAnIssue = True
                        OutputString &= "<tr>"
                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= HtmlText(ElecEquipConnNumber) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= HtmlText(PanelCircuitNumber) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= HtmlText(DeviceNumber) & "</p>"
                        OutputString &= "</td>"

                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                        OutputString &= ThisElement.Id.ToString() & "</p>"
                        OutputString &= "</td>"
                        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                        OutputString &= "</tr>"
                    End If
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Eleventh progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()
        '***********************************************************************************************
        '************   MECHANICAL ISSUES (ADD NEW ISSUES HERE)
        '***********************************************************************************************

        '***********************************************************************************************************
        '************   Title
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><br><br><b>MECHANICAL</b><hr></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""

        '***********************************************************************************************************
        '************   VAV WITH 0 CFM CONNECTOR CFM
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u>VAV with 0 CFM Inlet Connector Flow</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Type Mark-Mark</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Family and Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Level</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Connector Flow (CFM)</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Mechanical equipment whose family name contains "vav", ignoring case, is tested. The
        ' flow of an HVAC connector with direction In is converted from internal units to CFM, and
        ' a later inlet connector overwrites an earlier one. Units whose connector manager throws
        ' are skipped; units with no MEP model or no inlet HVAC connector stay at 0 and are
        ' listed.
        For Each ThisElement As Element In MechEquipOfCategoryCollector
            Dim ThisAirTerminalFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not ThisAirTerminalFamily Is Nothing Then
                Dim ThisAirTerminalTypeName As String = RTObj.GetFamilyStringFromElement(ThisElement, MyDoc)
                ' The empty Then branch lets VAV families through; every other family leaves by
                ' the Else branch.
                If ThisAirTerminalTypeName.ToLower.Contains("vav") Then
                Else
                    Continue For
                End If
                'Find the inlet CFM value. If this is 0 then no air is flowing through this VAV
                Dim CurrentCFM As Double = 0
                Dim ThisMepModel As MEPModel = ThisAirTerminalFamily.MEPModel
                If Not ThisMepModel Is Nothing Then
                    Dim ThisMEPConnector As Autodesk.Revit.DB.ConnectorManager
                    Try
                        ThisMEPConnector = ThisMepModel.ConnectorManager()
                    Catch ex As Exception
                        Continue For 'We can not manage a family without a Mepmodel
                    End Try
                    Dim ThisMEPSet As Autodesk.Revit.DB.ConnectorSet = Nothing
                    If Not ThisMEPConnector Is Nothing Then
                        Try
                            ThisMEPSet = ThisMEPConnector.Connectors 'Grabs Connector set
                        Catch ex As Exception
                            Dim Test As String = ""

                        End Try
                    End If
                    If Not ThisMEPSet Is Nothing Then
                        For Each aConnector As Autodesk.Revit.DB.Connector In ThisMEPSet
                            If aConnector.Domain = Domain.DomainHvac Then
                                ' Outlet and unassigned connectors are passed over; only direction
                                ' In feeds the value.
                                If aConnector.AssignedFlowDirection = FlowDirectionType.In Then
                                    CurrentCFM = aConnector.Flow 'Connector flow is in internal units
                                    CurrentCFM = UnitUtils.ConvertFromInternalUnits(CurrentCFM, UnitTypeId.CubicFeetPerMinute) 'Convert to CFM
                                End If
                            End If
                        Next
                    End If
                End If
                ' Exact zero is required; a unit reading 0.5 CFM after conversion is not listed.
                If CurrentCFM = 0 Then
                    Dim AirTerminalMark As String = ""
                    ' Type Mark from the type and Mark from the instance form the "Type Mark-Mark"
                    ' label, e.g. "VAV" and "2-14" give "VAV-2-14".
                    Dim AirTerminalModeParam As Parameter = ThisAirTerminalFamily.Symbol.LookupParameter(FamilyTypeMark)
                    If Not AirTerminalModeParam Is Nothing Then AirTerminalMark = AirTerminalModeParam.AsString
                    Dim AirTerminalTagNumberString As String = ""
                    Dim AirTerminalTagNumberParam As Parameter = ThisAirTerminalFamily.LookupParameter(FamilyMark)
                    If Not AirTerminalTagNumberParam Is Nothing Then AirTerminalTagNumberString = AirTerminalTagNumberParam.AsString
                    If AirTerminalMark Is Nothing Then AirTerminalMark = ""
                    If AirTerminalTagNumberString Is Nothing Then AirTerminalTagNumberString = ""
                    Dim FamilyTypeText As String = RTObj.GetParameterOrPropertyValue(ThisAirTerminalFamily, "Family and Type", MyDoc, "Either", MyDoc)
                    Dim LevelText As String = RTObj.GetParameterOrPropertyValue(ThisAirTerminalFamily, FamilyLevel, MyDoc, "Either", MyDoc)
                    HasPrintedAnIssue = True
                    OutputString &= "<tr>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(AirTerminalMark & "-" & AirTerminalTagNumberString) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(FamilyTypeText) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(LevelText) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    ' CurrentCFM is 0 in every row written here and is concatenated without
                    ' formatting.
                    OutputString &= CurrentCFM & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= ThisAirTerminalFamily.Id.ToString() & "</p>"
                    OutputString &= "</td>"
                    OutputString &= "</tr>"
                End If
            End If
        Next

        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Twelfth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   DIFFUSERS WITH 0 CFM Connector FLOW
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><br>Diffuser with 0 CFM Connector Flow</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Family and Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Level</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Connector Flow (CFM)</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Unlike the VAV check, no family-name filter applies and connector direction is ignored:
        ' every HVAC connector is read in turn, and the value kept is the flow of the last one
        ' enumerated, converted to CFM. A terminal whose connector manager throws is skipped; one
        ' without an MEP model keeps 0 and is listed.
        For Each ThisElement As Element In DiffuserOfCategoryCollector 'Diffusers Connectors
            Dim ThisdiffuserFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not ThisdiffuserFamily Is Nothing Then
                'Find the CFM value. If this is 0 then no air is flowing through this diffuser
                Dim CurrentCFM As Double = 0
                Dim ThisMepModel As MEPModel = ThisdiffuserFamily.MEPModel
                If Not ThisMepModel Is Nothing Then
                    Dim ThisMEPConnector As Autodesk.Revit.DB.ConnectorManager
                    Try
                        ThisMEPConnector = ThisMepModel.ConnectorManager()
                    Catch ex As Exception
                        Continue For 'We can not manage a family without a Mepmodel
                    End Try
                    Dim ThisMEPSet As Autodesk.Revit.DB.ConnectorSet = Nothing
                    If Not ThisMEPConnector Is Nothing Then
                        Try
                            ThisMEPSet = ThisMEPConnector.Connectors 'Grabs Connector set
                        Catch ex As Exception
                            Dim Test As String = ""

                        End Try
                    End If
                    If Not ThisMEPSet Is Nothing Then
                        For Each aConnector As Autodesk.Revit.DB.Connector In ThisMEPSet
                            If aConnector.Domain = Domain.DomainHvac Then
                                CurrentCFM = aConnector.Flow 'Connector flow is in internal units
                                CurrentCFM = UnitUtils.ConvertFromInternalUnits(CurrentCFM, UnitTypeId.CubicFeetPerMinute) 'Convert to CFM
                            End If
                        Next
                    End If
                End If
                ' Exact zero is required, as in the VAV check.
                If CurrentCFM = 0 Then
                    Dim FamilyTypeText As String = RTObj.GetParameterOrPropertyValue(ThisdiffuserFamily, "Family and Type", MyDoc, "Either", MyDoc)
                    Dim LevelText As String = RTObj.GetParameterOrPropertyValue(ThisdiffuserFamily, FamilyLevel, MyDoc, "Either", MyDoc)
                    HasPrintedAnIssue = True
                    OutputString &= "<tr>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(FamilyTypeText) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(LevelText) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= CurrentCFM & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= ThisdiffuserFamily.Id.ToString() & "</p>"
                    OutputString &= "</td>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                    OutputString &= "</tr>"
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Thirteenth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()


        '***********************************************************************************************************
        '************   Title
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><br><br><b>PRODUCTION</b><hr></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""

        '***********************************************************************************************************
        '************   Production Plan Sheets Missing Scale or North Arrow
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u>Plan Sheets <b>Missing Scale or North Arrow</b></u><br>"
        OutputString &= "<span style="" font-size:8pt; "">Rule: Generic Annotation name contains ""North"" or ""Scale""</span></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Sheet Number</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Sheet Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Scale</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>North Arrow</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False

        ' Owner view ids of generic annotations whose family name contains "north" or "scale",
        ' ignoring case. An annotation placed directly on a sheet has the sheet as its owner view,
        ' so these ids are compared with sheet ids below. A family name containing both words adds
        ' its id to both lists.
        Dim GenAnnoNorthViews As New List(Of ElementId)
        Dim GenAnnoScaleViews As New List(Of ElementId)
        For Each ThisAnnotation As Element In GenAnnoOfCategoryCollector
            Dim GenAnnoFamily As FamilyInstance = TryCast(ThisAnnotation, FamilyInstance)
            If Not GenAnnoFamily Is Nothing Then
                Dim ThisAnnoFamilyName As String = RTObj.GetFamilyStringFromElement(ThisAnnotation, MyDoc)
                If ThisAnnoFamilyName.ToLower.Contains("north") Then GenAnnoNorthViews.Add(GenAnnoFamily.OwnerViewId)
                If ThisAnnoFamilyName.ToLower.Contains("scale") Then GenAnnoScaleViews.Add(GenAnnoFamily.OwnerViewId)
            End If
        Next

        ' Sheet ids are compared with the annotation owner ids, so annotations placed inside a
        ' plan view on the sheet belong to that view, not to the sheet, and are not counted.
        For Each ThisSheet As Element In SheetsOfCategoryCollector
            Dim HasMatchedPlanView As Boolean = False
            Dim ThisSheetView As ViewSheet = TryCast(ThisSheet, ViewSheet)
            'Bypass if the sheet does not appear in the sheet list
            Dim LabelName As String = LabelUtils.GetLabelFor(BuiltInParameter.SHEET_SCHEDULED)
            Dim LabelParam As Parameter = ThisSheetView.LookupParameter(LabelName)
            If Not LabelParam Is Nothing Then
                If LabelParam.AsInteger = 0 Then Continue For
            End If
            'Check whether the Sheet has any Plan views
            Dim PlacedSheetInstances As ISet(Of ElementId) = ThisSheetView.GetAllPlacedViews()
            ' A sheet qualifies when at least one placed view is an area, ceiling, engineering or
            ' floor plan whose name contains neither "diagram" nor "riser", ignoring case; sheets
            ' holding only sections, schedules or diagrams are not reviewed.
            For Each SheetInstance As ElementId In PlacedSheetInstances
                ' Each placed view id is resolved in the host document and assigned to a View.
                Dim ThisView As View = MyDoc.GetElement(SheetInstance)
                If (ThisView.ViewType = ViewType.AreaPlan) Or (ThisView.ViewType = ViewType.CeilingPlan) Or (ThisView.ViewType = ViewType.EngineeringPlan) Or (ThisView.ViewType = ViewType.FloorPlan) Then
                    If ((Not ThisView.Name.ToLower.Contains("diagram")) And (Not ThisView.Name.ToLower.Contains("riser"))) Then
                        HasMatchedPlanView = True
                        Exit For
                    End If
                End If
            Next
            If HasMatchedPlanView = True Then
                'Check if sheet has a North Arrow and Scale
                Dim HasNorthArrow As Boolean = False
                Dim HasScale As Boolean = False
                If GenAnnoNorthViews.Contains(ThisSheet.Id) Then HasScale = True
                If GenAnnoScaleViews.Contains(ThisSheet.Id) Then HasNorthArrow = True

                'If North Arrow or Scale not on sheet, write issue
                If (HasNorthArrow = False Or HasScale = False) Then
                    HasPrintedAnIssue = True
                    Dim ScaleText As String = "<span style=""color:green;""><b>" & ChrW(10003) & "</b></span>"
                    If HasNorthArrow = False Then ScaleText = "<span style=""color:red;""><b>X</b></span>"
                    Dim NorthText As String = "<span style=""color:green;""><b>" & ChrW(10003) & "</b></span>"
                    If HasScale = False Then NorthText = "<span style=""color:red;""><b>X</b></span>"
                    OutputString &= "<tr>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ThisSheetView.SheetNumber) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= HtmlText(ThisSheetView.Name) & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= ScaleText & "</p>"
                    OutputString &= "</td>"

                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                    OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                    OutputString &= NorthText & "</p>"
                    OutputString &= "</td>"
                    OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"

                    OutputString &= "</tr>"


                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Fourteenth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   Production Empty Sheets
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><BR>Empty Sheets</u></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Sheet Number</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Sheet Name</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
        OutputString &= "</tr>"
        HasPrintedAnIssue = False

        ' A scheduled sheet is listed only when it has no placed views, no panel schedule, no
        ' schedule other than a titleblock revision schedule, and no raster image. Each test that
        ' finds something moves straight on to the next sheet, so the later tests run only for
        ' sheets that passed the earlier ones.
        For Each ThisSheet As Element In SheetsOfCategoryCollector
            Dim ThisSheetView As ViewSheet = TryCast(ThisSheet, ViewSheet)
            Dim PrintIssue As Boolean = False
            'Bypass if the sheet does not appear in the sheet list
            Dim LabelName As String = LabelUtils.GetLabelFor(BuiltInParameter.SHEET_SCHEDULED)
            Dim LabelParam As Parameter = ThisSheetView.LookupParameter(LabelName)
            If Not LabelParam Is Nothing Then
                If LabelParam.AsInteger = 0 Then Continue For
            End If
            'Check whether the Sheet has any views
            Dim PlacedSheetInstances As ISet(Of ElementId) = ThisSheetView.GetAllPlacedViews()
            ' Sheets with at least one placed view never reach PrintIssue and are not listed.
            If PlacedSheetInstances.Count = 0 Then
                'Check whether the sheet has panel schedules
                Dim HasGeneralSched As Boolean = False
                ' A panel schedule instance whose owner view is this sheet is enough to keep the
                ' sheet off the list.
                For Each ThisScheduleOccurence As Element In PanelSchedGraphicsOfCategoryCollector
                    If ThisScheduleOccurence.OwnerViewId = ThisSheet.Id Then
                        HasGeneralSched = True
                        Exit For
                    End If
                Next
                If HasGeneralSched = True Then
                    Continue For
                End If
                'Check whether the sheet has schedules other than titleblock revision schedules
                Dim HasTitleblockSched As Boolean = False
                ' Titleblock revision schedules are passed over with Continue For on this inner
                ' loop, so they alone do not keep a sheet off the list; any other schedule
                ' instance on the sheet sets HasTitleblockSched and ends the search.
                For Each ThisScheduleOccurence As Element In ScheduleSheetInstancesOfCategoryCollector
                    If ThisScheduleOccurence.OwnerViewId = ThisSheet.Id Then
                        Dim ThisScheduleGraphics As ScheduleSheetInstance = TryCast(ThisScheduleOccurence, ScheduleSheetInstance)
                        If Not ThisScheduleGraphics Is Nothing AndAlso ThisScheduleGraphics.IsTitleblockRevisionSchedule = True Then
                            Continue For
                        End If
                        HasTitleblockSched = True
                        Exit For
                    End If
                Next
                If HasTitleblockSched = True Then
                    Continue For
                End If
                'Check whether the sheet has an image
                Dim HasLegend As Boolean = False

                ' A raster image owned by the sheet also keeps it off the list.
                For Each ThisScheduleOccurence As Element In RasterImagesOfCategoryCollector
                    If ThisScheduleOccurence.OwnerViewId = ThisSheet.Id Then
                        HasLegend = True
                        Exit For
                    End If
                Next
                If HasLegend = True Then
                    Continue For
                End If
                ' Reached only when all four tests found nothing on the sheet.
                PrintIssue = True
            End If

            If PrintIssue = True Then
                HasPrintedAnIssue = True
                OutputString &= "<tr>"

                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= HtmlText(ThisSheetView.SheetNumber) & "</p>"
                OutputString &= "</td>"

                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                OutputString &= HtmlText(ThisSheetView.Name) & "</p>"
                OutputString &= "</td>"

                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                OutputString &= "</tr>"
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Fifteenth progress step.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************************
        '************   Title
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><br><br><b>LIFE SAFETY</b><hr></h1>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""


        '***********************************************************************************************************
        '************   CHECK FOR FIRE/SMOKE DAMPER WITHOUT ELEC CIRCUIT
        '***********************************************************************************************************
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:10pt;font-weight:normal"">"
        OutputString &= "<u><b>Fire/Smoke Damper</b> with No Electrical Circuit</u><br>"
        OutputString &= "<span style="" font-size:8pt; "">Rule: Duct Accessory Family Name contains ""Damper"" and Type Name contains ""Fire"" and ""Smoke""</span></p>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        OutputString &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        OutputString &= "<tbody>"
        OutputString &= "<tr>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Mark</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Family and Type</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Level</b></p>"
        OutputString &= "</td>"

        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
        OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
        OutputString &= "<b>Element ID</b></p>"
        OutputString &= "</td>"
        OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"

        OutputString &= "</tr>"
        HasPrintedAnIssue = False
        ' Duct accessories of the host whose family name contains "damper" and whose type name
        ' contains both "fire" and "smoke", ignoring case, are tested; e.g. type "Fire/Smoke
        ' 24x24" qualifies and "Fire Only" does not. A damper is listed when none of its
        ' electrical systems has a base equipment other than the damper itself.
        For Each ThisElement As Element In DampersOfCategoryCollector
            Dim DampersFamily As FamilyInstance = TryCast(ThisElement, FamilyInstance)
            If Not DampersFamily Is Nothing Then
                'Then check if It has Damper in the name
                Dim DamperFamilyName As String = RTObj.GetFamilyStringFromElement(ThisElement, MyDoc)
                If DamperFamilyName.ToLower.Contains("damper") Then
                    Dim DamperTypeName As String = RTObj.GetTypeStringFromElement(ThisElement, MyDoc)
                    ' A Nothing type name skips the damper rather than throwing on ToLower.
                    If Not DamperTypeName Is Nothing Then
                        If DamperTypeName.ToLower.Contains("fire") And DamperTypeName.ToLower.Contains("smoke") Then

                            'Then check if it is fed from a panel
                            Dim HasCircuit As Boolean = False
                            Dim DamperMepModel As MEPModel = DampersFamily.MEPModel
                            Dim DamperSystemsList As HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = DamperMepModel.GetElectricalSystems
                            If Not DamperSystemsList Is Nothing Then
                                ' Exceptions while reading a system are swallowed, so that system
                                ' counts as not feeding the damper.
                                For Each ThisSystem As Autodesk.Revit.DB.Electrical.ElectricalSystem In DamperSystemsList
                                    Try
                                        If Not ThisSystem.BaseEquipment Is Nothing Then
                                            If Not ThisSystem.BaseEquipment.Id = DampersFamily.Id Then
                                                HasCircuit = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                            If HasCircuit = False Then
                                HasPrintedAnIssue = True
                                Dim DamperMark As String = ""
                                ' The Mark cell stays empty when the instance has no Mark
                                ' parameter.
                                Dim DamperMarkParam As Parameter = DampersFamily.LookupParameter(FamilyMark)
                                If Not DamperMarkParam Is Nothing Then DamperMark = DamperMarkParam.AsString
                                Dim FamilyTypeText As String = RTObj.GetParameterOrPropertyValue(DampersFamily, "Family and Type", MyDoc, "Either", MyDoc)
                                Dim LevelText As String = RTObj.GetParameterOrPropertyValue(DampersFamily, FamilyLevel, MyDoc, "Either", MyDoc)

                                OutputString &= "<tr>"
                                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                OutputString &= HtmlText(DamperMark) & "</p>"
                                OutputString &= "</td>"

                                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                OutputString &= HtmlText(FamilyTypeText) & "</p>"
                                OutputString &= "</td>"

                                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                OutputString &= HtmlText(LevelText) & "</p>"
                                OutputString &= "</td>"

                                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;"">"
                                OutputString &= "<p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:9pt;font-weight:normal"">"
                                OutputString &= DampersFamily.Id.ToString() & "</p>"
                                OutputString &= "</td>"

                                OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 0px;""></td>"
                                OutputString &= "</tr>"
                            End If
                        End If
                    End If
                End If
            End If
        Next
        'IF THERE ARE NO ISSUES, WRITE "NO ISSUES FOUND."
        If HasPrintedAnIssue = False Then
            OutputString &= "<tr>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""><p style=""padding:0px 0px 0px " & TextSize & "px;font-family:Arial;font-size:8pt;font-weight:normal"">"
            OutputString &= "<span style=""color:green;"">" & TextForNothingFound & "</span></p></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "<td style=""width: " & TableCellWidth & "%; vertical-align: top; border: 1px solid black;""></td>"
            OutputString &= "</tr>"
        End If
        '*****************************
        OutputString &= "</tbody>"
        OutputString &= "</table>"
        OutputString &= "</td>"
        OutputString &= "</tr>"
        'NEXT ISSUE
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = HasPrintedAnIssue
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' Sixteenth and last progress step, bringing Value to the maximum of 16.
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        '***********************************************************************************************
        '************   Wrap Up
        '***********************************************************************************************
        MechModelComboBox.Enabled = True
        Label1.Visible = False
        ProgressBar1.Visible = False
        'Finish the Document
        OutputString &= "</tbody>"
        OutputString &= "</table></div>"
        OutputString &= "</BODY></HTML>"
        CurrentIssueStringPair.IssueString = OutputString
        CurrentIssueStringPair.HasIssues = True
        IssueStringList.Add(CurrentIssueStringPair)
        OutputString = ""
        ' The caller joins the fragments in list order; reordering the list would separate the
        ' opening and closing tags from the rows they wrap.
        Return IssueStringList
    End Function

    Private Sub ReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed, so the progress label and bar drawn by
    ''' GetQAQCReportString are visible while the checks run. For "QAQC" the first page keeps only
    ''' fragments with HasIssues True, whatever the checkbox state; any other text is written
    ''' unchanged as the page.
    ''' </summary>
    Private Sub ReportViewer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' StringToWrite still holds the constructor's command text at this point; it is
        ' overwritten below with the page built from the fragments.
        If StringToWrite = "QAQC" Then
            ListOFIssueStrings = GetQAQCReportString(RevitData)
            StringToWrite = ""
            For Each ThisPair As IssueStringPair In ListOFIssueStrings
                ' Fragments are joined here without separators, while the two handlers below put a
                ' newline between them; HTML treats both the same.
                If ThisPair.HasIssues = True Then StringToWrite &= ThisPair.IssueString
            Next
        End If
        WriteHTML(StringToWrite)
    End Sub

    ''' <summary>
    ''' Rebuilds the page from the cached fragments without re-running any check: when checked,
    ''' fragments with no issues are dropped; when unchecked, every fragment is kept. When the form
    ''' was opened with ready-made HTML the list is empty and the page becomes blank. During a run,
    ''' DoEvents can call this handler while the list still holds the previous run's fragments,
    ''' since it is replaced only when GetQAQCReportString returns.
    ''' </summary>
    Private Sub CheckBoxHideNonIssues_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxHideNonIssues.CheckedChanged
        If DoneInitializing = True Then
            StringToWrite = ""
            For Each ThisPair As IssueStringPair In ListOFIssueStrings
                If (ThisPair.HasIssues = True Or CheckBoxHideNonIssues.Checked = False) Then
                    ' The first kept fragment starts the string; each later one is appended after
                    ' vbNewLine.
                    If StringToWrite = "" Then
                        StringToWrite = ThisPair.IssueString
                    Else
                        StringToWrite &= vbNewLine & ThisPair.IssueString
                    End If
                End If
            Next
            WriteHTML(StringToWrite)
        End If
    End Sub

    ''' <summary>
    ''' Re-runs every check because the chosen mechanical document changed, then applies the current
    ''' checkbox state. Selecting the item that is already selected does not raise
    ''' SelectedIndexChanged, so it does not trigger a new run.
    ''' </summary>
    Private Sub MechModelComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MechModelComboBox.SelectedIndexChanged
        If DoneInitializing = True Then
            ' The new list replaces the cache that the checkbox handler filters, so later toggles
            ' show results for the newly chosen model.
            ListOFIssueStrings = GetQAQCReportString(RevitData)
            StringToWrite = ""
            For Each ThisPair As IssueStringPair In ListOFIssueStrings
                If (ThisPair.HasIssues = True Or CheckBoxHideNonIssues.Checked = False) Then
                    If StringToWrite = "" Then
                        StringToWrite = ThisPair.IssueString
                    Else
                        StringToWrite &= vbNewLine & ThisPair.IssueString
                    End If
                End If
            Next
            WriteHTML(StringToWrite)
        End If
    End Sub
End Class
