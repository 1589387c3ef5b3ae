' Moves an electrical element or circuit onto a named panel at a requested circuit number, and
' guards the clash-check button before it starts a 3D clash search. The placement helper reads the
' element's current panel and circuit, fills any blank request from them, and stops when nothing
' would change. It then either joins a live circuit already holding that number on the panel, or
' creates a new circuit. In that second case it first pads the panel with temporary one-pole spare
' circuits so Revit's automatic numbering lands on the wanted slot, then deletes the padding.
' Spare and space circuits holding the wanted number are disconnected first, and panel-selection
' failures caught in try blocks come back as the returned message.
#Region "Namespaces"
Imports System.IO
Imports System.Security.Cryptography
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure

#End Region


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Helper Functions"
    ''' <summary>
    ''' Returns an empty string on success or a voltage message when a caught panel selection fails;
    ''' the early exits before the panel search return Nothing instead, because Exit Function leaves
    ''' the implicit return value unset. Either parameter may be blank to keep the element's current
    ''' value. Changes to MyDoc need an open Revit transaction, which this method does not start, so
    ''' the caller must hold one.
    ''' </summary>
    Private Function PlaceElementOnCircuitNumber(ReceivedElement As Element, PanelName As String, CircuitNumToSet As String) As String
        Dim mystring = ""
        Dim ExistingPanel As String = ""
        Dim ExistingCircuitNumber As String = ""
        Dim mep As MEPModel
        If TypeOf ReceivedElement Is FamilyInstance Then
            Dim mep2 As FamilyInstance = TryCast(ReceivedElement, FamilyInstance)
            mep = mep2.MEPModel
            ' For a fixture, the current panel and circuit come from the first of its systems
            ' whose base equipment is another element; a system based on the element itself is one
            ' it feeds as a panel, so it is skipped.
            Dim myset As HashSet(Of ElectricalSystem) = CType(mep.GetElectricalSystems, HashSet(Of ElectricalSystem))
            If Not myset Is Nothing Then
                For Each fs In myset
                    If Not fs.BaseEquipment Is Nothing Then
                        If fs.BaseEquipment.Id <> mep2.Id Then
                            ExistingPanel = fs.PanelName
                            ExistingCircuitNumber = fs.CircuitNumber
                            Exit For
                        End If
                    End If
                Next
            End If
        ElseIf TypeOf ReceivedElement Is ElectricalSystem Then
            ' A circuit passed in directly supplies its own panel name and number.
            Dim es As ElectricalSystem = TryCast(ReceivedElement, ElectricalSystem)
            If Not es Is Nothing Then
                ExistingPanel = es.PanelName
                ExistingCircuitNumber = es.CircuitNumber
            End If
        End If
        ' Blank requests inherit current values, e.g. a new panel name with a blank number keeps
        ' the existing number on the new panel; if both are blank there is nothing to do.
        If (PanelName = "") Or (CircuitNumToSet = "") Then
            If PanelName = "" And CircuitNumToSet = "" Then
                Exit Function
            End If
            If PanelName = "" Then
                PanelName = ExistingPanel
            End If
            If CircuitNumToSet = "" Then
                CircuitNumToSet = ExistingCircuitNumber
            End If
        End If
        ' Still blank here means the element had no panel and none was given.
        If PanelName = "" Then
            Exit Function
        End If
        ' The requested placement already matches the current one, so the model is left untouched.
        If PanelName = ExistingPanel And CircuitNumToSet = ExistingCircuitNumber Then
            Exit Function
        End If
        ' Reached only when the element sits on this panel without a circuit number, since a blank
        ' request was already replaced by the existing number.
        If PanelName = ExistingPanel And CircuitNumToSet = "" Then
            Exit Function
        End If
        Dim uidoc As UIDocument = MyApp.ActiveUIDocument
        ' cc holds the element id for ElectricalSystem.Create later, while NewCircuit holds the
        ' element itself for AddToCircuit and RemoveFromCircuit, which take an ElementSet.
        Dim cc As New List(Of ElementId)
        cc.Add(ReceivedElement.Id)
        Dim NewCircuit As New ElementSet
        NewCircuit.Insert(ReceivedElement)
        Dim newpanel As FamilyInstance = Nothing
        'find the panel with the correct name
        Dim allpanels = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_ElectricalEquipment).WhereElementIsNotElementType().ToElements()
        For Each elem As Element In allpanels
            Dim inst As FamilyInstance = TryCast(elem, FamilyInstance)
            If Not inst Is Nothing Then
                ' Panels are matched by instance name ignoring case, and the first match wins;
                ' with no match nothing below runs and the result is an empty string.
                If inst.Name.ToString.ToLower = PanelName.ToLower Then
                    newpanel = inst
                    Exit For
                End If
            End If
        Next
        'if can't find panel, then this code block will fail in 24 as there is no place to place it
        If Not newpanel Is Nothing Then
            Dim DesignatedCS As ElectricalSystem = Nothing
            'are there existing circuits with the same circuit number?
            Dim mep3 = newpanel.MEPModel
            Dim myset As HashSet(Of ElectricalSystem) = CType(mep3.GetElectricalSystems, HashSet(Of ElectricalSystem))
            Dim FamiliesCreated As List(Of FamilyInstance) = New List(Of FamilyInstance)
            Dim CsCreated As List(Of ElectricalSystem) = New List(Of ElectricalSystem)
            If Not myset Is Nothing Then
                For Each fs In myset
                    ' Circuit numbers are compared as whole strings, so a request of "1" does not
                    ' match a two-pole "1,3".
                    If fs.CircuitNumber = CircuitNumToSet And fs.PanelName.ToLower = PanelName.ToLower Then
                        ' Spare and space circuits holding the number are released from the panel
                        ' to free the slot, and a live circuit becomes the target to join; if
                        ' several live ones match, the last one seen is kept.
                        If fs.CircuitType = CircuitType.Spare Or fs.CircuitType = CircuitType.Space Then
                            fs.DisconnectPanel()
                        Else
                            DesignatedCS = fs
                        End If
                    End If
                Next
            End If
            ' A circuit passed in never joins an existing circuit; it always takes the else
            ' branch.
            If Not DesignatedCS Is Nothing And TypeOf ReceivedElement IsNot ElectricalSystem Then
                Dim fxi As FamilyInstance = TryCast(ReceivedElement, FamilyInstance)
                If Not fxi Is Nothing AndAlso Not fxi.MEPModel Is Nothing Then
                    Dim oldset As HashSet(Of ElectricalSystem) = CType(fxi.MEPModel.GetElectricalSystems, HashSet(Of ElectricalSystem))
                    If Not oldset Is Nothing Then
                        For Each oldcs In oldset
                            ' The element leaves every other circuit it is a load on, while
                            ' circuits it supplies as equipment and the target itself are kept;
                            ' any circuit left without loads is deleted so no empty systems
                            ' remain.
                            If oldcs.Id <> DesignatedCS.Id AndAlso (oldcs.BaseEquipment Is Nothing OrElse oldcs.BaseEquipment.Id <> fxi.Id) Then
                                oldcs.RemoveFromCircuit(NewCircuit)
                                If oldcs.IsEmpty Then
                                    MyDoc.Delete(oldcs.Id)
                                End If
                            End If
                        Next
                    End If
                End If
                ' Joining keeps the target circuit's number, so no padding is needed on this path.
                DesignatedCS.AddToCircuit(NewCircuit)
            Else
                ' NewCircuit holds only the received element, so this loop body runs once.
                For Each fix As Element In NewCircuit
                    If TypeOf fix Is FamilyInstance Or TypeOf fix Is ElectricalSystem Then
                        If TypeOf fix Is FamilyInstance Then
                            Dim fi As FamilyInstance = TryCast(fix, FamilyInstance)
                            Dim mep4 = fi.MEPModel
                            Dim myset2 As HashSet(Of ElectricalSystem) = CType(mep4.GetElectricalSystems, HashSet(Of ElectricalSystem))
                            If Not myset2 Is Nothing Then
                                For Each tff In myset2
                                    ' The fixture is removed from every circuit listed for it, so
                                    ' the circuit made below starts from an unassigned element.
                                    tff.RemoveFromCircuit(NewCircuit)
                                    If tff.IsEmpty Then
                                        MyDoc.Delete(tff.Id)
                                    End If
                                Next
                            End If
                        End If
                        ' Padding is skipped only when a circuit was passed in and a live circuit
                        ' already holds the number.
                        If DesignatedCS Is Nothing Then
                            ' Only the first pole of a number such as "5,7" sets the target slot;
                            ' a value that fails to parse leaves the target at 1, which needs no
                            ' padding.
                            Dim cspkorder As Integer = 1
                            Try
                                If Not CircuitNumToSet = "" Then
                                    Dim cktarray() As String = CircuitNumToSet.Split(","c)
                                    For Each ck In cktarray
                                        cspkorder = CInt(ck)
                                        Exit For
                                    Next
                                End If
                            Catch ex As Exception
                                Dim myerror = ""
                            End Try
                            Dim familiesneeded As Integer = 0
                            'get all open spaces before it in group order where CS is less and correct
                            If MyDoc.Settings.ElectricalSetting.CircuitSequence = CircuitSequence.OddThenEven Then
                                If cspkorder Mod 2 = 1 Then
                                    ' Odd target in odd-then-even order: only the odd slots below
                                    ' it come first, e.g. 7 gives 6 - 3 = 3 for slots 1, 3 and 5;
                                    ' with 1 and 3 already used on the panel, one spare remains
                                    ' needed.
                                    familiesneeded = cspkorder - 1
                                    Dim infront As Integer = CInt(Math.Floor(cspkorder / 2))
                                    familiesneeded = familiesneeded - infront
                                    If familiesneeded > 0 Then
                                        Dim myset5 As HashSet(Of ElectricalSystem) = CType(mep3.GetElectricalSystems, HashSet(Of ElectricalSystem))
                                        If Not myset5 Is Nothing Then
                                            For Each fssetup In myset5
                                                If fssetup.PanelName.ToLower = PanelName.ToLower Then
                                                    ' Every pole of a multi-pole circuit is counted,
                                                    ' since each occupies its own slot.
                                                    Dim cktarrayss() As String = fssetup.CircuitNumber.Split(","c)
                                                    For Each ck In cktarrayss
                                                        Dim rr As Integer = CInt(ck)
                                                        If rr < cspkorder And rr Mod 2 = 1 Then
                                                            familiesneeded = familiesneeded - 1
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    End If
                                Else
                                    'this is an even number being placed
                                    Dim circuitpairneeded = newpanel.get_Parameter(BuiltInParameter.RBS_ELEC_MAX_POLE_BREAKERS)
                                    ' The panel's maximum pole count fixes how many odd slots come
                                    ' before any even one.
                                    Dim intpair As Integer = circuitpairneeded.AsInteger
                                    ' Even target: all odd slots plus the even slots below it come
                                    ' first, e.g. 42 poles and target 4 give 21 + 2 - 1 = 22, for
                                    ' odd slots 1 to 41 and slot 2.
                                    familiesneeded = CInt(Math.Ceiling(intpair / 2) + (cspkorder / 2) - 1)
                                    If familiesneeded > 0 Then
                                        Dim myset77 As HashSet(Of ElectricalSystem) = CType(mep3.GetElectricalSystems, HashSet(Of ElectricalSystem))
                                        If Not myset77 Is Nothing Then
                                            For Each fs77 In myset77
                                                If fs77.PanelName.ToLower = PanelName.ToLower Then
                                                    Dim strary() As String = fs77.CircuitNumber.Split(","c)
                                                    For Each sg In strary
                                                        Dim xc As Integer = CInt(sg)
                                                        ' Every used odd pole is subtracted whatever its
                                                        ' number, because all odd slots precede the even
                                                        ' ones; even poles count only below the target.
                                                        If (xc Mod 2 = 1) Then
                                                            familiesneeded = familiesneeded - 1
                                                        ElseIf xc < cspkorder And xc Mod 2 = 0 Then
                                                            familiesneeded = familiesneeded - 1
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Else
                                'by cckt
                                familiesneeded = cspkorder - 1
                                ' Sequential numbering: every slot below the target comes first,
                                ' e.g. target 5 with circuits 1 and 2 in use needs 4 - 2 = 2
                                ' spares for slots 3 and 4.
                                If familiesneeded > 0 Then
                                    Dim myset5 As HashSet(Of ElectricalSystem) = CType(mep3.GetElectricalSystems, HashSet(Of ElectricalSystem))
                                    If Not myset5 Is Nothing Then
                                        For Each fssetup In myset5
                                            If fssetup.PanelName.ToLower = PanelName.ToLower Then
                                                Dim cktarrayss() As String = fssetup.CircuitNumber.Split(","c)
                                                For Each ck In cktarrayss
                                                    Dim rr As Integer = CInt(ck)
                                                    If rr < cspkorder Then
                                                        familiesneeded = familiesneeded - 1
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                            If familiesneeded > 0 Then
                                Dim famsymfilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))
                                Dim FilecollectorDummy = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                FilecollectorDummy.WherePasses(famsymfilter)
                                ' The padding uses the "Standard" type of the ElecCircuitSpare
                                ' family, looked up by name on every call.
                                Dim familysymbollist = From element In FilecollectorDummy Where element.Name = "Standard" And CType(element, FamilySymbol).FamilyName = "ElecCircuitSpare" Select element
                                Dim famer As FamilySymbol = familysymbollist.Cast(Of FamilySymbol).FirstOrDefault
                                If famer Is Nothing Then
                                    'create the family if it does not yet exist
                                    Dim strFilesFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                                    ' When the type is absent, the family is written from the
                                    ' embedded resource into a folder under My Documents, reusing
                                    ' a file already there, then loaded and searched for again.
                                    Dim strrfaFolder As String = strFilesFolder + "\BradeRia Files\"
                                    My.Computer.FileSystem.CreateDirectory(strrfaFolder)
                                    Dim strrfaPath As String = strrfaFolder + "ElecCircuitSpare.rfa"
                                    If Not System.IO.File.Exists(strrfaPath) Then
                                        System.IO.File.WriteAllBytes(strrfaPath, My.Resources.ElecCircuitSpare)
                                    End If
                                    Dim loadOpt = New LoadFamilyOption
                                    Dim outFamily As Family = Nothing
                                    ' The load result is not checked; the repeated search decides,
                                    ' and if the type is still missing no padding is placed.
                                    MyDoc.LoadFamily(strrfaPath, loadOpt, outFamily)
                                    Dim famsymfilter2 = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))
                                    Dim FilecollectorDummy2 = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                    FilecollectorDummy2.WherePasses(famsymfilter2)
                                    Dim familysymbollist2 = From element In FilecollectorDummy2 Where element.Name = "Standard" And CType(element, FamilySymbol).FamilyName = "ElecCircuitSpare" Select element
                                    famer = familysymbollist2.Cast(Of FamilySymbol).FirstOrDefault
                                End If
                                If Not famer Is Nothing Then
                                    ' An inactive symbol must be activated and the document
                                    ' regenerated before instances of it can be created.
                                    If Not famer.IsActive Then
                                        famer.Activate()
                                        MyDoc.Regenerate()
                                    End If
                                    'place the families here
                                    Dim st As StructuralType = StructuralType.NonStructural
                                    ' Every spare is placed at the model origin; location does not
                                    ' matter because each is deleted once the real circuit has its
                                    ' number.
                                    Dim newloc As XYZ = New XYZ
                                    While familiesneeded > 0
                                        Dim newlocation = MyDoc.Create.NewFamilyInstance(newloc, famer, st)
                                        ' Voltage comes from the panel's distribution system, line
                                        ' to ground; with no distribution system it stays 0.
                                        Dim DistributionSystem As DistributionSysType = CType(MyDoc.GetElement(newpanel.get_Parameter(BuiltInParameter.RBS_FAMILY_CONTENT_DISTRIBUTION_SYSTEM).AsElementId()), DistributionSysType)
                                        Dim VoltageBetweenWires As VoltageType
                                        Dim ActualVoltage As Double
                                        If Not DistributionSystem Is Nothing Then
                                            VoltageBetweenWires = DistributionSystem.VoltageLineToGround
                                            ActualVoltage = VoltageBetweenWires.ActualValue
                                        End If
                                        Dim voltagegt = New Guid("ee1f8bb8-e503-49a8-bd5b-170d64400d82")
                                        ' The voltage and pole parameters are found by GUID on the
                                        ' spare's type, so setting them affects every spare
                                        ' instance; one pole keeps each spare to a single slot.
                                        Dim voltageparam = newlocation.Symbol.get_Parameter(voltagegt)
                                        ' ActualValue is already in internal units, so it is
                                        ' stored as it is.
                                        Dim nvp As Double = ActualVoltage
                                        voltageparam.Set(nvp)
                                        Dim numpolesgt = New Guid("cec2e9cb-9151-4b72-a3a6-2ebda7e2b2d4")
                                        Dim numpolesparam = newlocation.Symbol.get_Parameter(numpolesgt)
                                        numpolesparam.Set(1)
                                        FamiliesCreated.Add(newlocation)
                                        Dim ng As List(Of ElementId) = New List(Of ElementId)
                                        ng.Add(newlocation.Id)
                                        ' Each spare gets its own power circuit on the panel,
                                        ' which takes the next free slot in the panel's sequence.
                                        Dim pc = ElectricalSystem.Create(MyDoc, ng, ElectricalSystemType.PowerCircuit)
                                        CsCreated.Add(pc)
                                        Try
                                            ' A failed panel selection is only recorded in the
                                            ' returned message, and the loop still places the
                                            ' remaining spares.
                                            pc.SelectPanel(newpanel)
                                        Catch ex As Exception
                                            mystring = "Voltage incompatibility occurred."
                                        End Try

                                        familiesneeded = familiesneeded - 1
                                    End While
                                End If
                            End If
                        End If
                        'finally, make all of these new connectors
                        MyDoc.Regenerate()
                        ' With the padding in place, the element's new circuit is created from its
                        ' id and assigned to the panel, taking the target slot.
                        If TypeOf fix Is FamilyInstance Then
                            Dim pc = ElectricalSystem.Create(MyDoc, cc, ElectricalSystemType.PowerCircuit)
                            If Not pc Is Nothing Then
                                Try
                                    pc.SelectPanel(newpanel)
                                Catch ex As Exception
                                    mystring = "Voltage incompatibility occurred."
                                End Try
                            End If
                        ElseIf TypeOf fix Is ElectricalSystem Then
                            Dim esf As ElectricalSystem = TryCast(fix, ElectricalSystem)
                            ' A circuit passed in is moved onto the panel directly; this call sits
                            ' outside any try block, so its exceptions reach the caller.
                            esf.SelectPanel(newpanel)
                        End If
                        MyDoc.Regenerate()
                        ' Deleting the spares and their circuits frees those slots again while the
                        ' new circuit keeps the number it received.
                        For Each fs2 In FamiliesCreated
                            MyDoc.Delete(fs2.Id)
                        Next
                        For Each fs3 In CsCreated
                            MyDoc.Delete(fs3.Id)
                        Next

                    End If
                Next
            End If 'add to this circuit
        End If 'if not new panel is nothing

        ' Holds the last caught panel-selection message, or an empty string when none failed.
        Return mystring

    End Function

#End Region

    Private Sub CheckClashesButton_Click(sender As Object, e As EventArgs) Handles CheckClashesButton.Click
        ' The clash search needs elements gathered by a selection or filter first, so an empty
        ' list stops here with a prompt.
        If ElementsToModifyList.Count = 0 Then
            MsgBox("Select or filter for elements before running this tool.", MsgBoxStyle.OkOnly, "No Elements Selected")
            Exit Sub
        End If

        FindClashes3DView()
    End Sub
End Class
