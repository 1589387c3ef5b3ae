'Prompts user for h and v offset length, and then places circuit tags offset by those lengths, taking into account viewscale, from the insert point of electrical fixtures in a view.
'Optionally it checks to see if there are existing tags on an element, and does not create another tag if there is one.
'It also takes into account element rotation.
Imports System.IO
Public Class CircuitTagPlacer

    Private revit As Autodesk.Revit.UI.ExternalCommandData
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document
    Private docs As Autodesk.Revit.DB.DocumentSet
    Private SelectedElements As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.ElementId)

    ''' <summary>
    ''' Runs when the command opens the form. It caches the application, active document and current
    ''' selection. If nothing is selected, it warns the user and closes the form straight away.
    ''' </summary>
    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData)

        revit = RevitData

        InitializeComponent()

        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        SelectedElements = MyUIDoc.Selection.GetElementIds

        ' Only this construction-time count is checked here. The placing loop later reads the live
        ' selection again rather than this stored collection.
        If SelectedElements.Count = 0 Then
            MsgBox("Select elements first.", , "Electrical Fixture Circuit Tagger")
            Me.Close()
            Exit Sub
        Else

        End If

    End Sub

    ''' <summary>
    ''' Places tags in one transaction. If elements were already selected, it tags them once and
    ''' commits. If the selection is empty, it enters a pick loop that tags one picked element per
    ''' pass until picking is cancelled. Either way the transaction is committed at Continueon.
    ''' </summary>
    Private Sub PlaceTagsButton_Click(sender As Object, e As EventArgs) Handles PlaceTagsButton.Click

        ' Val reads leading numeric text, so "12ft" gives 12 and non-numeric or empty text gives
        ' 0, which places tags on the fixture point.
        Dim Horizontal As Double = Val(HorizontalOffset.Text)
        Dim Vertical As Double = Val(VerticalOffset.Text)

        Dim t As Autodesk.Revit.DB.Transaction
        t = New Autodesk.Revit.DB.Transaction(MyDoc, "Circuit Tag Placement")
        Dim view As Autodesk.Revit.DB.View = MyUIDoc.Document.ActiveView

        Try

            Dim typeFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))

            Dim vScale As Integer = view.Scale
            ' Offsets are entered for a 1:96 view and scaled by view scale. At scale 96 vfactor is
            ' 1, at scale 48 it is 0.5, so a typed offset of 2 becomes 1 model unit.
            Dim vfactor As Double = vScale / 96

            Dim RepeatAction As Boolean = False

            Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtureTags)
            Dim collection As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(typeFilter).ToElements()


            ' Returning before Me.Close leaves the form open, so the user can choose a type and
            ' press the button again.
            If FamilyTypeComboBox.Text = "" Then
                MsgBox("Please select a tag type.", , "No Tag Type Selected")
                Exit Sub
            End If

            ' The form is closed before the transaction starts, so the picking prompts below run
            ' with the dialog gone.
            Me.Close()

            ' The transaction must be open before the loop, because CheckForDependentTag starts a
            ' SubTransaction, which needs an active transaction.
            t.Start()

            ' The combo text is expected in the "Family: Type" form built by
            ' GetFamilyTypeListFromCategory. Text without ": " makes index 1 throw, and the outer
            ' Catch then reports it before the commit.
            Dim ArrFamilyType() As String = FamilyTypeComboBox.Text.Split(New String() {": "}, StringSplitOptions.None)
            Dim TheFamily As String = ArrFamilyType(0)
            Dim TheType As String = ArrFamilyType(1).Trim

            Dim Repeater As Boolean = False

' Loop target for pick mode. Each pass clears the selection, picks one element and tags it.
BeginAgain:

            ' On repeat passes, the previously picked element is removed from the selection. This
            ' keeps the count check below at zero, so picking resumes.
            If Repeater = True Then
                MyUIDoc.Selection.SetElementIds(New List(Of Autodesk.Revit.DB.ElementId))
            End If

            Dim ThisRef As Autodesk.Revit.DB.Reference = Nothing
            If MyUIDoc.Selection.GetElementIds.Count = 0 Then
                Repeater = True
                Try
                    ' PickObject throws when the user cancels. The Catch jumps to Continueon,
                    ' which ends the loop and commits every tag placed so far.
                    ThisRef = MyUIDoc.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element, "Select Element")
                    Dim SelectedIDs As ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds
                    SelectedIDs.Add(ThisRef.ElementId)
                    MyUIDoc.Selection.SetElementIds(SelectedIDs)

                Catch ex As Exception
                    GoTo Continueon
                End Try
            Else

            End If


            ' Works from the live selection. This holds either the user's original selection or
            ' the single element just picked.
            For Each id As Autodesk.Revit.DB.ElementId In MyUIDoc.Selection.GetElementIds

                Dim elem As Autodesk.Revit.DB.Element = MyDoc.GetElement(id)

                ' Elements without a point location, such as line-based ones, are skipped, because
                ' the tag position is derived from that point.
                Dim Location As Autodesk.Revit.DB.LocationPoint = TryCast(elem.Location, Autodesk.Revit.DB.LocationPoint)

                If Location Is Nothing Then Continue For

                Dim TaggedAlready As Boolean = False

                ' With the checkbox cleared, every fixture is tagged even if it already carries
                ' one.
                If UntaggedOnlyCheckBox.Checked = True Then
                    TaggedAlready = CheckForDependentTag(elem)
                End If


                If TaggedAlready = False Then

                    Dim insertPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(Location.Point.X, Location.Point.Y, Location.Point.Z)
                    ' BaseinsertPoint keeps the fixture point. The sign tests further down compare
                    ' against it after insertPoint has been offset.
                    Dim BaseinsertPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(Location.Point.X, Location.Point.Y, Location.Point.Z)

                    collector = Nothing

                    ' Only electrical fixtures get a collector. For any other category it stays
                    ' Nothing and the element is skipped without a tag.
                    If elem.Category.Id.IntegerValue = CInt(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtures) Then
                        collector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtureTags)
                    Else
                    End If


                    If collector IsNot Nothing Then
                        collection = collector.WherePasses(typeFilter).ToElements()

                        Dim TagSymbol As Autodesk.Revit.DB.Element = Nothing

                        For Each elm As Autodesk.Revit.DB.Element In collection

                            Try

                                Dim famSymbol As Autodesk.Revit.DB.FamilySymbol = TryCast(elm, Autodesk.Revit.DB.FamilySymbol)
                                Dim thisFamily As String = famSymbol.Family.Name
                                ' The first symbol of the chosen family is kept as a fallback. An
                                ' exact type-name match replaces it and ends the search, so a
                                ' renamed type still yields a tag of the right family.
                                If thisFamily = TheFamily And TagSymbol Is Nothing Then TagSymbol = elm
                                If thisFamily = TheFamily And elm.Name = TheType Then
                                    TagSymbol = elm
                                    Exit For
                                End If

                            Catch ex As Exception
                                MsgBox("Error 4:  " & ex.Message.ToString)
                            End Try
                        Next

                        If Not TagSymbol Is Nothing Then

                            Try


                                Dim dblRotation As Double = 0
                                Dim famInst As Autodesk.Revit.DB.FamilyInstance = TryCast(elem, Autodesk.Revit.DB.FamilyInstance)
                                Dim vTest As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ

                                vTest = famInst.FacingOrientation
                                Dim vHand As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ
                                vHand = famInst.HandOrientation

                                ' The rotation is taken from the hand orientation's angle plus pi,
                                ' and pi is removed again when the work plane is flipped. For hand
                                ' (1,0) unflipped, the angle is pi. An offset of H=1, V=0 at
                                ' vfactor 1 then moves X by cos(pi) = -1, and V=1 moves Y by
                                ' cos(pi) = -1.
                                dblRotation = Math.Atan2(vHand.Y, vHand.X)
                                dblRotation += Math.PI
                                If famInst.IsWorkPlaneFlipped Then
                                    dblRotation -= Math.PI
                                End If

                                Dim origInsertPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ
                                origInsertPoint = insertPoint

                                Dim rungoffset As Double = 0


                                Dim RungHoriz As Double = vfactor * Horizontal
                                Dim RungVert As Double = vfactor * Vertical

                                ' Rotates the scaled (RungHoriz, RungVert) vector by dblRotation
                                ' and adds it to the fixture point. Z is left unchanged.
                                ' rungoffset is 0, so its term adds nothing.
                                insertPoint = New Autodesk.Revit.DB.XYZ(insertPoint.X + (RungHoriz * Math.Cos(dblRotation) - RungVert * Math.Sin(dblRotation)), insertPoint.Y - vfactor * rungoffset + (RungVert * Math.Cos(dblRotation) + RungHoriz * Math.Sin(dblRotation)), insertPoint.Z)


                                Dim refToTag As Autodesk.Revit.DB.Reference = New Autodesk.Revit.DB.Reference(elem)
                                ' The tag is created without a leader at the offset point, using
                                ' the category default tag type. ChangeTypeId then switches it to
                                ' the chosen symbol.
                                Dim newTag As Autodesk.Revit.DB.IndependentTag = Autodesk.Revit.DB.IndependentTag.Create(MyUIDoc.Document, view.Id, refToTag, False, Autodesk.Revit.DB.TagMode.TM_ADDBY_CATEGORY, Autodesk.Revit.DB.TagOrientation.Horizontal, insertPoint)
                                newTag.ChangeTypeId(TagSymbol.Id)

                                Dim vMidPnt As Autodesk.Revit.DB.XYZ

                                ' The tag's extents in this view are needed to realign it, because
                                ' the created tag is not necessarily positioned at insertPoint the
                                ' way the offset expects.
                                Dim bb As Autodesk.Revit.DB.BoundingBoxXYZ = newTag.BoundingBox(view)
                                ' The constant is scaled by vfactor, so the inset below shrinks
                                ' and grows with the view scale like the offsets do.
                                Dim TextLength As Double = 1.461227 * vfactor

                                ' When the tag lies left of the fixture, the reference X is taken
                                ' inset from the box's right edge. Otherwise it is inset from the
                                ' left edge. In both cases the reference is the side facing the
                                ' fixture.
                                If insertPoint.X < BaseinsertPoint.X Then
                                    vMidPnt = New Autodesk.Revit.DB.XYZ(bb.Max.Item(0) - (TextLength / 2.7), 0, 0)
                                Else
                                    vMidPnt = New Autodesk.Revit.DB.XYZ(bb.Min.Item(0) + (TextLength / 2.7), 0, 0)
                                End If

                                ' Same choice vertically: below the fixture uses the top edge,
                                ' above or level uses the bottom edge, inset by half of
                                ' TextLength.
                                If insertPoint.Y < BaseinsertPoint.Y Then
                                    vMidPnt = New Autodesk.Revit.DB.XYZ(vMidPnt.X, bb.Max.Item(1) - (TextLength / 2), 0)
                                Else
                                    vMidPnt = New Autodesk.Revit.DB.XYZ(vMidPnt.X, bb.Min.Item(1) + (TextLength / 2), 0)
                                End If

                                Dim snapTypes As Autodesk.Revit.UI.Selection.ObjectSnapTypes = Autodesk.Revit.UI.Selection.ObjectSnapTypes.Endpoints + Autodesk.Revit.UI.Selection.ObjectSnapTypes.Midpoints + Autodesk.Revit.UI.Selection.ObjectSnapTypes.Nearest + Autodesk.Revit.UI.Selection.ObjectSnapTypes.WorkPlaneGrid + Autodesk.Revit.UI.Selection.ObjectSnapTypes.Intersections + Autodesk.Revit.UI.Selection.ObjectSnapTypes.Centers


                                ' Moving by insertPoint minus the reference point puts that
                                ' near-side reference exactly on the offset point. vMidPnt has Z =
                                ' 0, so the Z component equals insertPoint.Z.
                                Dim offset As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ((insertPoint.X - vMidPnt.X), (insertPoint.Y - vMidPnt.Y), insertPoint.Z - vMidPnt.Z)
                                ' MoveElement is only attempted on unpinned tags. A pinned tag
                                ' stays where it was created.
                                If newTag.Pinned = False Then
                                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(MyDoc, newTag.Id, offset)
                                End If

                                insertPoint = origInsertPoint


                            Catch ex As Exception
                                MsgBox("Error 5:  " & ex.Message.ToString)
                            End Try

                        End If

                    End If

                End If

            Next

            ' In pick mode the loop repeats until the pick is cancelled. With a preselection,
            ' Repeater stays False and the tagging runs once.
            If Repeater = True Then GoTo BeginAgain

        Catch ex As Exception
            MsgBox("Error 5:  " & ex.Message.ToString)
        End Try

Continueon:

        t.Commit()

    End Sub

    ''' <summary>
    ''' Finds existing tags by deleting the element inside a rolled-back SubTransaction. Delete
    ''' reports the element together with everything that depends on it, such as its tags, and the
    ''' rollback restores them all. It must be called while the outer transaction is open.
    ''' </summary>
    Private Function CheckForDependentTag(e As Autodesk.Revit.DB.Element) As Boolean

        Dim subTransaction As Autodesk.Revit.DB.SubTransaction = New Autodesk.Revit.DB.SubTransaction(MyDoc)
        subTransaction.Start()

        Dim revertedList As ICollection(Of Autodesk.Revit.DB.ElementId) = MyDoc.Delete(e.Id)

        subTransaction.RollBack()

        If revertedList IsNot Nothing Then

            ' A count of 1 means only the element itself would have been deleted, so nothing
            ' depends on it.
            If revertedList.Count > 1 Then

                For Each elemID As Autodesk.Revit.DB.ElementId In revertedList
                    Dim ThisElem As Autodesk.Revit.DB.Element = MyDoc.GetElement(elemID)
                    If ThisElem IsNot Nothing Then
                        ' Only electrical fixture tags owned by the active view count, so a tag in
                        ' another view does not stop tagging here.
                        If ThisElem.Category.Id.IntegerValue = Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtureTags AndAlso ThisElem.OwnerViewId.Equals(MyDoc.ActiveView.Id) Then
                            Return True
                        End If
                    End If
                Next

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Ensures a tag family is in the project, then fills the type list and preselects a circuit
    ''' tag type. The family is loaded from an embedded resource only when no symbol of the expected
    ''' family name exists.
    ''' </summary>
    Private Sub CircuitTagPlacer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim t As Autodesk.Revit.DB.Transaction = Nothing

        Try

            Dim typeFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))

            Dim ThisFamilyLoaded As Boolean = False

            Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtureTags)
            Dim collection As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(typeFilter).ToElements()

            Dim FilePath As String

            Dim TagTypeSpecified As String = "Electrical Fixture Tag"
            ' When the user domain name matches one of two specific values, the family name
            ' switches to the (G) variant. That changes both the loaded-check and the file name
            ' written below.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                TagTypeSpecified = "Electrical Fixture Tag (G)"
            End If

            For Each elm As Autodesk.Revit.DB.Element In collection

                Try

                    Dim famSymbol As Autodesk.Revit.DB.FamilySymbol = TryCast(elm, Autodesk.Revit.DB.FamilySymbol)
                    Dim thisFamily As String = famSymbol.Family.Name
                    If thisFamily = TagTypeSpecified Then ThisFamilyLoaded = True

                Catch ex As Exception
                    MsgBox("Error 2:  " & ex.Message.ToString)
                End Try

            Next

            ' The load needs its own transaction because the form loads before
            ' PlaceTagsButton_Click's transaction exists.
            If ThisFamilyLoaded = False Then
                t = New Autodesk.Revit.DB.Transaction(MyDoc, "Load Tag")
                t.Start()

                Dim appdatapath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                ' The family is written to a fixed subfolder of the user's Documents folder.
                ' CreateDirectory does nothing if the folder already exists.
                Dim FilePathbase As String = appdatapath & "\BradeRia Files\"

                My.Computer.FileSystem.CreateDirectory(FilePathbase)

                FilePath = FilePathbase & TagTypeSpecified & ".rfa"

                ' The embedded resource bytes overwrite any existing file of that name on every
                ' load attempt.
                File.WriteAllBytes(FilePath, My.Resources.Electrical_Fixture_Tag__G_)

                ' Dir returns an empty string when the file is missing. In that case the user is
                ' told the path instead of calling LoadFamily.
                If Dir(FilePath, FileAttribute.Normal) <> "" Then
                    MyDoc.LoadFamily(FilePath)
                Else
                    MsgBox("Cannot find tag at location: " & FilePath, , "Attempting to Load Tag Family")
                End If
                t.Commit()
            End If

            Dim famListTest As New List(Of String)
            famListTest = GetFamilyTypeListFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalFixtureTags, MyDoc)

            FamilyTypeComboBox.Items.Clear()
            FamilyTypeComboBox.Items.AddRange(famListTest.ToArray)

            ' Preselects the first entry whose type starts with "Circuit" in either tag family. If
            ' none matches, the combo stays empty, and placing will ask the user for a type.
            For i = 0 To FamilyTypeComboBox.Items.Count - 1
                If FamilyTypeComboBox.Items(i).ToString.StartsWith("Electrical Fixture Tag (G): Circuit") Or FamilyTypeComboBox.Items(i).ToString.StartsWith("Electrical Fixture Tag: Circuit") Then
                    FamilyTypeComboBox.SelectedIndex = i
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Rolls back only a transaction that was actually started, so a failure before or
            ' after the load leaves the document unchanged by this handler.
            If t IsNot Nothing AndAlso t.GetStatus() = Autodesk.Revit.DB.TransactionStatus.Started Then
                t.RollBack()
            End If
            MsgBox("Error 3:  " & ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Lists every element type in the given category as "Family: Type". These are the strings
    ''' PlaceTagsButton_Click later splits to find the family and type again.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(MyBIC As Autodesk.Revit.DB.BuiltInCategory, CurrentDocument As Autodesk.Revit.DB.Document) As List(Of String)

        Dim col As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(CurrentDocument)
        Dim elemCatFilter As Autodesk.Revit.DB.ElementCategoryFilter = New Autodesk.Revit.DB.ElementCategoryFilter(MyBIC)
        Dim elemClassFilter As Autodesk.Revit.DB.ElementClassFilter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
        ' The And filter limits results to types, not placed instances, in the category.
        Dim logicFilter As Autodesk.Revit.DB.LogicalAndFilter = New Autodesk.Revit.DB.LogicalAndFilter(elemCatFilter, elemClassFilter)
        Dim filteredElements As ICollection(Of Autodesk.Revit.DB.Element) = col.WherePasses(logicFilter).ToElements

        Dim MyList As New List(Of String)
        Dim GenTool As New GeneralTools

        For Each e As Autodesk.Revit.DB.Element In filteredElements
            Dim FamilyName As String = GenTool.GetFamilyStringFromElement(e, CurrentDocument)
            Dim TypeName As String = GenTool.GetTypeStringFromElement(e, CurrentDocument)
            MyList.Add(FamilyName & ": " & TypeName)
        Next

        Return MyList

    End Function

End Class
