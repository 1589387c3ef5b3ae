' Fills the FeederTag parameter of power circuits in the active document from each circuit's
' rating and conductor counts. All circuits are collected and one transaction is opened. A
' Yes/No/Cancel prompt then chooses between overwriting every tag, filling only empty ones, or
' rolling back. For each power circuit, many circuit values are read into locals, and the tag is
' built as the rating, a dot, and the hot-plus-neutral conductor count. The tag is written when
' the chosen mode allows, and the transaction is committed once after the loop.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class CircuitTagForSchedule : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim uiapp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = uiapp.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = uiapp.ActiveUIDocument.Document

        'Setting an element collector and filtering to collect the panel data
        Dim col As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(doc)
        Dim OST_ElectricalCircuit As Autodesk.Revit.DB.BuiltInCategory = Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalCircuit
        ' ToElements returns every element in the circuit category, not only power circuits; the
        ' power-circuit test happens inside the loop.
        Dim allElements As ICollection(Of Autodesk.Revit.DB.Element) = col.OfCategory(OST_ElectricalCircuit).ToElements()

        ' The transaction starts before the prompt so that Cancel can roll it back; Commit at the
        ' end is the only other way it closes.
        Dim t As Transaction = New Transaction(doc, "Set Circuit FeederTag")
        t.Start()

        Dim e As Element
        ' This counter is shared across all circuits: each circuit whose number reads "<unnamed>"
        ' takes the next value, so three unnamed circuits get 1, 2 and 3 in collector order.
        Dim autosetunnamedcircnumbers As Integer = 1

        Dim x As DialogResult
        ' Yes overwrites every FeederTag, No fills only empty ones, and Cancel rolls back and
        ' returns Cancelled; Yes is the default button.
        x = MessageBox.Show("Update ALL circuit feeder tags?" & vbCrLf & vbCrLf & _
                            " Press 'No' to update only unassigned feeder tags", _
                            "Assign Circuit Feeder Tags", MessageBoxButtons.YesNoCancel, _
                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If x = DialogResult.Cancel Then
            t.RollBack()
            Return Autodesk.Revit.UI.Result.Cancelled
        End If

        For Each e In allElements

            Dim circ As Autodesk.Revit.DB.Electrical.ElectricalSystem = TryCast(e, Autodesk.Revit.DB.Electrical.ElectricalSystem)
            ' Only circuits whose SystemType name is PowerCircuit are tagged; all other circuits
            ' pass through the loop untouched.
            If circ.SystemType.ToString = "PowerCircuit" Then
                Dim table_data As String = ""
                Dim feedertag, circuitpanelname, circuitnumber, circuitvoltage, circuitpoleware, circuitload, loadname, loadclass, circuitlength, circuitvoltagedrop, rundeenergized, circuitwiresize, runscircuit, hotconductorscircuit, neutralconductorscircuit, allconductorscircuit As String
                Dim panelschedulecircuitload, panelschedulecircuitphaseAload, panelschedulecircuitphaseBload, _
                panelschedulecircuitphaseCload, panelscheduleeqpload, panelscheduleeqpcurrent As String
                Dim motorhorsepower, halfcycle, hermeticaccont, longaccont, athermaltriponly, inrushminimums As String
                Dim MLO, supplypanel, supplypanelfullname As String
                Dim unit, room, circuitconductormaterial, circuittemperature, circuitgndconductorsize, equiptaginstalllocation, numbercurrenttaps, wiresizestringwithtaps, wiresizestringwithouttaps As String
                Dim equiptagprimaryplan, equiptagprimarydetail, equiptagprimaryschedule, equiptagprimarydiagram, equiptagprimarydiagramsize, equiptagprimaryequipssheet As String
                Dim equiptagsecondaryplan, equiptagsecondarydetail, equiptagsecondaryschedule, equiptagsecondarydiagram, equiptagsecondarydiagramsize As String
                Dim otherstring1, otherstring2, otherstring3, otherstring4, newstr, secondarynewstr, tertiarynewstr As String
                Dim pole As String = 0
                Dim circElementid As String = ""
                Dim baseEquipId As String = ""
                Dim loadclassification As String = ""

                panelschedulecircuitload = ""
                panelschedulecircuitphaseAload = ""
                panelschedulecircuitphaseBload = ""
                panelschedulecircuitphaseCload = ""
                circuitgndconductorsize = ""
                MLO = "No"
                supplypanel = "Not found"
                supplypanelfullname = "Not found"
                unit = "Not found"
                room = ""
                equiptaginstalllocation = "Not found"
                equiptagprimaryplan = ""
                equiptagprimarydetail = ""
                equiptagprimaryschedule = ""
                equiptagprimarydiagram = ""
                equiptagprimarydiagramsize = ""
                equiptagprimaryequipssheet = ""
                equiptagsecondaryplan = ""
                equiptagsecondarydetail = ""
                equiptagsecondaryschedule = ""
                equiptagsecondarydiagram = ""
                equiptagsecondarydiagramsize = ""
                loadname = ""
                loadclass = ""
                numbercurrenttaps = ""
                motorhorsepower = ""
                circuitvoltagedrop = ""
                halfcycle = ""
                hermeticaccont = ""
                longaccont = ""
                athermaltriponly = ""
                inrushminimums = ""
                circuitconductormaterial = ""
                circuittemperature = ""
                wiresizestringwithouttaps = ""
                newstr = ""
                secondarynewstr = ""
                tertiarynewstr = ""
                otherstring1 = ""
                otherstring2 = ""
                otherstring3 = ""
                otherstring4 = ""

                supplypanel = circ.PanelName
                ' VB's = treats Nothing and "" as equal, so a circuit with no panel and one with
                ' an empty panel name both get "Utility".
                If supplypanel = Nothing Then
                    supplypanel = "Utility"
                End If
                circuitnumber = circ.CircuitNumber
                If circuitnumber = "<unnamed>" Then
                    ' The Integer counter is stored in the String as its digits, such as "1".
                    circuitnumber = autosetunnamedcircnumbers
                    autosetunnamedcircnumbers = autosetunnamedcircnumbers + 1
                End If
                ' Val reads the leading number of the value's text (0 if there is none), which is
                ' divided by 10.76391 and rounded to a whole number, e.g. 2152.782 gives 200;
                ' Math.Round sends exact halves to the even neighbour.
                circuitvoltage = Math.Round(Val(circ.Voltage) / 10.76391, 0)
                circuitpoleware = circ.Rating
                supplypanelfullname = circ.PolesNumber
                loadname = circ.LoadName
                circuitload = Math.Round(Val(circ.ApparentLoad) / 10.76391, 0)
                panelschedulecircuitphaseAload = Math.Round(Val(circ.ApparentLoadPhaseA) / 10.76391, 0)
                panelschedulecircuitphaseBload = Math.Round(Val(circ.ApparentLoadPhaseB) / 10.76391, 0)
                panelschedulecircuitphaseCload = Math.Round(Val(circ.ApparentLoadPhaseC) / 10.76391, 0)
                loadclassification = circ.LoadClassifications.ToString
                ' If any of these three reads throws, for example when BaseEquipment is Nothing,
                ' all three are reset to "", including values already read before the failure.
                Try
                    circuitlength = circ.Length  'Must be running RVT2013 or later to get circuit voltage drop.  11/2012 - 09/2015 API issues.
                    circuitvoltagedrop = Val(circ.VoltageDrop) / 10.76391
                    baseEquipId = circ.BaseEquipment.Id.IntegerValue.ToString
                Catch ex As Exception
                    circuitlength = ""
                    circuitvoltagedrop = ""
                    baseEquipId = ""
                End Try
                wiresizestringwithouttaps = circ.WireSizeString
                runscircuit = circ.RunsNumber
                hotconductorscircuit = circ.HotConductorsNumber
                neutralconductorscircuit = circ.NeutralConductorsNumber
                allconductorscircuit = circ.GroundConductorsNumber
                circElementid = e.Id.IntegerValue.ToString
                'Determining number of neutral conductors for power to check if an
                'mwbc circuit or isolated neutral
                Dim circneutralconductors As Integer = Val(hotconductorscircuit) + neutralconductorscircuit
                ' Parameters are matched by their definition name, so only a parameter named
                ' exactly FeederTag is written.
                For Each p As Parameter In e.Parameters
                    Dim pname As String = p.Definition.Name
                    Select Case pname

                        Case "FeederTag"
                            ' For example, a rating of 20 with 3 counted conductors gives "20.3".
                            feedertag = (circuitpoleware & "." & circneutralconductors)
                            If x = DialogResult.Yes Then
                                p.Set(feedertag)
                                ' Exit Select skips the empty-only check below once the tag has
                                ' already been overwritten.
                                Exit Select
                            End If
                            ' An AsString result of Nothing also equals "" here, so unset
                            ' parameters are filled; tags that already hold text are kept.
                            If p.AsString() = "" Then p.Set(feedertag)

                    End Select

                Next

            End If

        Next

        ' All tag changes across all circuits are committed together as one transaction.
        t.Commit()
        MsgBox("Done setting circuit feeder tags.")

    End Function

End Class
