' Dialog that lists the electrical circuits found in the current Revit selection and moves the
' selected fixtures onto the circuit the user picks. The constructor reads the selection and fills
' CircuitsList with circuit id strings. It fills the list box with panel-circuit labels in the
' same order, so a list box index is also an index into CircuitsList. The merge button uses two
' transactions: the first pulls each selected fixture off every other circuit and disconnects its
' wires, and the second adds the remaining electrical fixtures to the chosen circuit. The panel
' button only records "PickPanel" in StatusCommand and closes the form.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Electrical

Public Class SelectedCircuits
    Private RevitData As ExternalCommandData
    ''' <summary>
    ''' Electrical system ids as decimal strings, filled in the same order as the CircuitsListBox
    ''' items; indices 0 to 100 give room for 101 entries.
    ''' </summary>
    Private CircuitsList(100) As String 'Maximum circuits selected
    ''' <summary>
    ''' Backing field of StatusCommand: empty after construction, "PickPanel" after
    ''' SelectPanelButton is clicked.
    ''' </summary>
    Private StatusCommandVariable As String

    Private Sub CktMergeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CktMergeButton.Click
        ' With nothing selected in the list box the index is -1, so there is no target circuit and
        ' the merge is not attempted.
        If CircuitsListBox.SelectedIndex() = -1 Then
            MsgBox("Select a circuit to merge to.")
        Else
            Dim uiapp As UIApplication = RevitData.Application
            Dim uidoc As UIDocument = uiapp.ActiveUIDocument
            Dim doc As Document = uiapp.ActiveUIDocument.Document
            Dim selectedElement As Element
            Dim selectedElementset As ElementSet
            ' The constructor's element set is local, so the set is rebuilt here from the
            ' selection ids as they are when the button is clicked.
            selectedElementset = New ElementSet
            For Each cableid As ElementId In uidoc.Selection.GetElementIds()
                selectedElementset.Insert(doc.GetElement(cableid)) 'Create elementset from element selection
            Next
            ' Because CircuitsList and the list box were filled together, this index picks the
            ' target circuit's id string; for example, index 1 is the second circuit the
            ' constructor found.
            Dim WhichSystem As Integer = CircuitsListBox.SelectedIndex
            Dim trans As New Transaction(doc, "Merge Circuits")

            ' First pass: detach every selected fixture from every circuit except the target, so
            ' that only the target remains for the add pass.
            trans.Start()
            For Each selectedElement In selectedElementset
                If TypeOf selectedElement Is FamilyInstance Then
                    Dim fi As FamilyInstance = TryCast(selectedElement, FamilyInstance)
                    Dim mep As MEPModel = fi.MEPModel
                    ' Elements without an MEP model have no circuits and are skipped.
                    Dim eSystems As HashSet(Of electricalsystem) = If(mep Is Nothing, Nothing, mep.GetElectricalSystems())
                    If eSystems Is Nothing Then
                        Continue For
                    End If
                    For Each eSystem As electricalsystem In eSystems
                        ' Ids are compared as strings because that is how CircuitsList stores
                        ' them.
                        If eSystem.Id.IntegerValue().ToString <> CircuitsList(WhichSystem) Then
                            Try
                                ' Only this fixture is taken off; the rest of the selection may not be on this circuit.
                                Dim fixtureSet As New ElementSet
                                fixtureSet.Insert(selectedElement)
                                eSystem.RemoveFromCircuit(fixtureSet)
                                'Now remove all wires from the circuit
                                'Filtered element collector for wires
                                Dim collector As New FilteredElementCollector(doc)
                                Dim wires As ICollection(Of Element)
                                Dim wireFilter As New ElementCategoryFilter(BuiltInCategory.OST_Wire)
                                ' All wires in the document are collected, and each one is checked
                                ' for a connector attached to this fixture.
                                wires = collector.WherePasses(wireFilter).ToElements
                                For Each wireElement As Element In wires
                                    Dim thisWire = TryCast(wireElement, Wire)
                                    Dim WireConnected As Boolean = False
                                    If thisWire IsNot Nothing Then
                                        'Get the connectors
                                        Dim wireConnectorManager As ConnectorManager = thisWire.ConnectorManager
                                        Dim wireConnectorSet As ConnectorSet = Nothing
                                        If wireConnectorManager IsNot Nothing Then
                                            ' If reading the connectors fails, the set stays
                                            ' Nothing and the wire is skipped.
                                            Try
                                                wireConnectorSet = wireConnectorManager.Connectors
                                            Catch
                                            End Try
                                        End If
                                        ' If the wire has connectors
                                        If wireConnectorSet IsNot Nothing Then
                                            ' Check each connector
                                            For Each wireConnector As Connector In wireConnectorSet
                                                ' Check if connected to another connector
                                                If wireConnector.IsConnected Then
                                                    ' Get the other connected connectors
                                                    Dim connectorRefs As ConnectorSet
                                                    connectorRefs = wireConnector.AllRefs
                                                    For Each connectorRef As Connector In connectorRefs
                                                        If connectorRef.IsConnected = True Then
                                                            ' Only a connection whose owner is this fixture is
                                                            ' broken; the wire's other connections stay in
                                                            ' place.
                                                            If connectorRef.Owner.Id = selectedElement.Id Then
                                                                WireConnected = True
                                                                wireConnector.DisconnectFrom(connectorRef)
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                    ' At most one connector per wire is disconnected
                                                    ' from this fixture; once a match is found, the
                                                    ' outer connector loop stops too.
                                                    If WireConnected Then
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            Catch
                                ' Any failure while removing or disconnecting is reported and the
                                ' loop moves on to the next circuit; the transaction is still
                                ' committed below.
                                MsgBox("Error removing stuff")
                            End Try
                        End If

                    Next

                End If
            Next
            ' The removals are committed before the add pass begins, and the same Transaction
            ' object is then started again for that pass.
            trans.Commit()
            Dim CircuitMerged As Boolean = False
            trans.Start()
            ' Second pass: find the first selected fixture that still reports the target circuit,
            ' and use that circuit object for the add.
            For Each selectedElement In selectedElementset
                If TypeOf selectedElement Is FamilyInstance Then
                    Dim fi As FamilyInstance = TryCast(selectedElement, FamilyInstance)
                    Dim mep As MEPModel = fi.MEPModel
                    Dim eSystems As HashSet(Of electricalsystem) = If(mep Is Nothing, Nothing, mep.GetElectricalSystems())
                    If eSystems Is Nothing Then
                        Continue For
                    End If
                    For Each eSystem As electricalsystem In eSystems
                        If eSystem.Id.IntegerValue().ToString = CircuitsList(WhichSystem) Then
                            For Each element2 As Element In selectedElementset.Cast(Of Element).ToList() ' a copy: the loop erases from the set
                                If TypeOf element2 Is FamilyInstance Then
                                    ' Elements already on the target circuit are dropped from the
                                    ' set, as are family instances with no electrical connector;
                                    ' anything that is not a FamilyInstance stays in the set.
                                    If eSystem.Elements.Contains(element2) Then
                                        selectedElementset.Erase(element2)
                                    Else
                                        Dim fi2 As FamilyInstance = TryCast(element2, FamilyInstance)
                                        Dim FixtureHasElectricalConnector As Boolean = HasElectricalConnector(fi2)
                                        If FixtureHasElectricalConnector = False Then
                                            selectedElementset.Erase(element2)
                                        End If
                                    End If
                                End If
                            Next
                            ' For example, if every selected fixture is already on the circuit,
                            ' the set ends up empty and nothing is added.
                            If selectedElementset.IsEmpty Then
                                MsgBox("No electrical elements to add.")
                            Else
                                Try
                                    Dim retval As Boolean
                                    ' A False return and a thrown exception are reported with
                                    ' different messages.
                                    retval = eSystem.AddToCircuit(selectedElementset)
                                    If retval = False Then
                                        MsgBox("Tried unsuccessfully to add elements.  You may have selected a light fixture connected to a switch system.  This is a known limitation in the Revit API.  Also, connector poles must be compatible")
                                    Else
                                        MsgBox("Successfully added elements!")
                                    End If
                                Catch
                                    MsgBox("Could not add all elements to circuit.  Verify connector voltage and poles match.")
                                End Try
                            End If
                            ' This is set even when nothing was added, so only one circuit is
                            ' processed; if no selected fixture is on the target circuit, no
                            ' message appears and nothing is added.
                            CircuitMerged = True
                            Exit For
                        End If
                    Next
                    If CircuitMerged Then
                        Exit For
                    End If

                End If
            Next
            trans.Commit()
            ' The form closes after the merge attempt, whatever its outcome.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the instance's MEP model has at least one connector in the electrical
    ''' domain; a missing model, or an exception while reading the connectors, yields False.
    ''' </summary>
    Private Shared Function HasElectricalConnector(ByVal fi As FamilyInstance) As Boolean

        ' A FamilyInstance may have multiple MEPModel objects with different
        ' disciplines, however we cannot easily tell which discipline are
        ' available given a specific MEPModel of a FamilyInstance using the
        ' API. Also, connector objects are for specific display types, not
        ' a generic representation.
        '
        ' Therefore it is sufficient to identify whether the FamilyInstance
        ' holds a pipe or duct connector or, in this specific case of this
        ' sample, an electrical connector. Also, as family symbols can hold
        ' both pipe, duct and electrical connectors, we can't easily narrow
        ' it down using symbol definitions, especially since some families
        ' may not specify a system classification.
        '

        Dim ret As Boolean = False
        Dim m As MEPModel = fi.MEPModel
        If m Is Nothing Then
            Return ret
        End If
        Dim mgr As ConnectorManager
        mgr = m.ConnectorManager
        Try
            Dim cs As ConnectorSet = mgr.Connectors
            For Each c As Connector In cs

                If c.Domain = Domain.DomainElectrical Then
                    ret = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Works like HasElectricalConnector but looks only at UnusedConnectors: returns True when at
    ''' least one unused connector is electrical. No model, an exception, Nothing or an empty set
    ''' all return False.
    ''' </summary>
    Private Shared Function VerifyUnusedConnectors(ByVal fi As FamilyInstance) As Boolean
        Dim ret As Boolean = False

        Dim m As MEPModel = fi.MEPModel
        If m Is Nothing Then
            Return ret
        End If

        Dim mgr As ConnectorManager = m.ConnectorManager

        'As of 2017, .UnussedConnectors only works with Electicrical Family Instances
        Dim uc As ConnectorSet
        Try
            uc = mgr.UnusedConnectors
        Catch ex As Exception
            Return ret
        End Try
        If uc Is Nothing Then
            Return ret
        End If
        If uc.IsEmpty Then
            Return ret
        End If

        For Each c As Connector In uc
            If c.Domain = Domain.DomainElectrical Then
                ret = True
                Exit For
            End If
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Builds the circuit list from the current selection: for each family instance, its circuits,
    ''' and for each selected circuit element, the circuit itself, each id added only once.
    ''' </summary>
    Public Sub New(ByVal revit As ExternalCommandData)

        RevitData = revit
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        StatusCommand = ""
        Dim uiapp As UIApplication = RevitData.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim doc As Document = uiapp.ActiveUIDocument.Document
        Dim selectedElement As Element
        Dim CircuitCount As Integer = 0, PanelName As String = ""
        Dim selectedElementset As ElementSet
        selectedElementset = New ElementSet
        For Each cableid As ElementId In uidoc.Selection.GetElementIds()
            selectedElementset.Insert(doc.GetElement(cableid)) 'Create elementset from element selection
        Next
        For Each selectedElement In selectedElementset.Cast(Of Element).ToList() ' a copy: the loop erases from the set
            If TypeOf selectedElement Is FamilyInstance Then
                Dim fi As FamilyInstance = TryCast(selectedElement, FamilyInstance)
                Dim mep As MEPModel = fi.MEPModel
                Dim eSystems As HashSet(Of electricalsystem) = If(mep Is Nothing, Nothing, mep.GetElectricalSystems())
                If eSystems Is Nothing Then
                    Continue For
                End If
                For Each eSystem As electricalsystem In eSystems
                    Dim loopctr As Integer, DuplicateFound As Boolean = False
                    ' Scans slots 0 to CircuitCount, one past the last filled slot; that empty
                    ' slot never equals an id string, so it costs only one extra comparison.
                    For loopctr = 0 To CircuitCount Step 1
                        If CircuitsList(loopctr) = eSystem.Id.IntegerValue().ToString Then
                            DuplicateFound = True
                            Exit For
                        End If
                    Next
                    If Not DuplicateFound Then
                        ' The id, the count and the list box item are appended together, which
                        ' keeps the list box index equal to the CircuitsList index.
                        CircuitsList(CircuitCount) = eSystem.Id.IntegerValue().ToString
                        CircuitCount = CircuitCount + 1
                        CircuitsListBox.Items.Add(eSystem.PanelName() & "-" & eSystem.CircuitNumber())
                    End If
                Next
            Else
                ' A selected circuit element is offered as a target itself, under the same
                ' duplicate check.
                If selectedElement.Category.Id.IntegerValue() = BuiltInCategory.OST_ElectricalCircuit Then
                    Dim eSystem As electricalsystem
                    eSystem = TryCast(selectedElement, electricalsystem)
                    Dim loopctr As Integer, DuplicateFound As Boolean = False
                    For loopctr = 0 To CircuitCount Step 1
                        If CircuitsList(loopctr) = eSystem.Id.IntegerValue().ToString Then
                            DuplicateFound = True
                            Exit For
                        End If
                    Next
                    If Not DuplicateFound Then
                        CircuitsList(CircuitCount) = eSystem.Id.IntegerValue().ToString
                        CircuitCount = CircuitCount + 1
                        CircuitsListBox.Items.Add(eSystem.PanelName() & "-" & eSystem.CircuitNumber())
                    End If
                Else
                    ' Other elements are removed from the local set, which is not used after this
                    ' loop.
                    selectedElementset.Erase(selectedElement)
                End If
            End If
        Next
        If CircuitsListBox.Items.Count > 0 Then
            ' Preselecting the first circuit lets the merge button work without a click in the
            ' list box whenever at least one circuit was found.
            CircuitsListBox.SelectedIndex = 0
        End If

    End Sub

    Private Sub SelectPanelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectPanelButton.Click
        ' The request is recorded in the status before the form closes.
        StatusCommandVariable = "PickPanel"
        Me.Close()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Exposes StatusCommandVariable so the result can be read once the form has closed.
    ''' </summary>
    Property StatusCommand() As String
        Get
            Return StatusCommandVariable
        End Get
        Set(ByVal Value As String)
            StatusCommandVariable = Value
        End Set
    End Property
End Class
