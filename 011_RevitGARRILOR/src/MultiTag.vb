' Places tags on fixtures and equipment in the active view, choosing the tag families from a mode
' string passed in through the message argument. In the lighting modes it first checks that the
' two lighting tag families are loaded; if either is missing, it writes both from embedded
' resources to a folder under My Documents and loads them. It then tags the current selection once
' or, when nothing is selected, each element the user picks until the pick is cancelled. For each
' element and each matching tag type, it skips tags already present (CheckForSpecificTag), works
' out an offset point from the fixture's size and orientation, and creates the tag. All of this
' runs in one transaction, which is rolled back only for the disabled mechanical modes.
Imports System
Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms.MessageBox
Imports Autodesk.Revit.DB.Electrical
Imports System.Linq
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class MultiTag
  Implements Autodesk.Revit.UI.IExternalCommand
  Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

  ''' <summary>
  ''' message is read on entry as the mode: "MechHex" and "MechKey" stop at once, while "LightType"
  ''' and "LightTypeSwitch" choose which lighting tag families are placed.
  ''' </summary>
  Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
    Dim uiApp As UIApplication = revit.Application
    Dim uiDoc As UIDocument = revit.Application.ActiveUIDocument
    Dim doc As Document = uiApp.ActiveUIDocument.Document

    ' One transaction covers both the family loading and every tag created. Errors caught at the
    ' outer Catch still reach Commit, so work done before the error is kept.
    Dim tr As New Transaction(doc, "Load Tag Family")
    Dim view As View = uiDoc.Document.ActiveView

    'make sure tag family is loaded
    Try
      tr.Start()

      Dim TITLE As Boolean = False
      Dim tagFAMILY As String
      tagFAMILY = "Lighting Fixture Tag Circuit and Switch"
      Dim tagType(1) As String
      tagType(0) = "Lighting Fixture Tag Type Mark"

      Dim tsColl As FilteredElementCollector
      Dim typeFilter As New ElementClassFilter(GetType(FamilySymbol))
      Dim tcic As ICollection(Of Element)
      Dim scale As Integer = view.Scale
      ' tScale is the view scale over 96: a view at scale 96 gives 1, 48 gives 0.5 and 192 gives
      ' 2. Further down it picks the extra tag offsets.
      Dim tScale As Double = scale / 96

      ' When the user's domain name matches the checked values, both tag names switch to their
      ' "(G)" variants. Those names drive the presence check, the file names written, and the
      ' family match at placement.
      If Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "TT" Then
        tagFAMILY = "Lighting Fixture Tag Circuit and Switch (G)"
        tagType(0) = "Lighting Fixture Tag Type Mark (G)"
      End If

      ' The mechanical modes return before anything is created, so the rollback leaves the model
      ' unchanged.
      If message = "MechHex" Or message = "MechKey" Then
        MsgBox("This button has been disabled")
        tr.RollBack()
        Return Result.Succeeded
      Else
        ' InStr returns the match position, so any nonzero position counts as True; this covers
        ' both lighting modes.
        If InStr(message, "Light") Then
          Dim folderpath As String
          tsColl = New FilteredElementCollector(doc)
          tsColl = tsColl.OfCategory(BuiltInCategory.OST_LightingFixtureTags)
          tcic = tsColl.WherePasses(typeFilter).ToElements
          Dim t1 As Integer = 0, t2 As Integer = 0, t3 As Integer = 0, t4 As Integer = 0
          ' This loop only records whether each family is present. Duplicate types still set the
          ' flag to 1, and t2 stays 0, so t1 can reach 2 only when both families exist.
          For Each fam In tcic
            Try
              Dim el2 As FamilySymbol = TryCast(fam, FamilySymbol)
              Dim name As String = el2.Family.Name
              Select Case name
                Case tagFAMILY
                  t3 = 1
                Case tagType(0)
                  t4 = 1
              End Select
            Catch ex As Exception
              MsgBox("Error 2:  " & ex.Message.ToString)
            End Try
          Next
          ' t1 is 2 only when both tag families were found. Otherwise both are written from the
          ' embedded resources to Documents\BradeRia Files and loaded.
          t1 = t2 + t3 + t4
          If Not t1 = 2 Then

            Dim userProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim newFolder As String = userProfile & "\BradeRia Files\"

            ' Creating the folder does nothing if it already exists. WriteAllBytes overwrites any
            ' earlier copy, so the files always hold the embedded content.
            My.Computer.FileSystem.CreateDirectory(newFolder)
            folderpath = newFolder & tagFAMILY & ".rfa"
            ' A loaded family takes its name from the .rfa file name, so the path built from
            ' tagFAMILY sets the name that the family match below compares against.
            File.WriteAllBytes(folderpath, My.Resources.Lighting_Fixture_Tag_Circuit_and_Switch__G_)

            ' Dir returns an empty string for a missing file. The first family is then skipped
            ' without a message; the second shows one.
            If Dir(folderpath) = "" Then
            Else
              doc.LoadFamily(folderpath)
            End If

            folderpath = newFolder & tagType(0) & ".rfa"
            File.WriteAllBytes(folderpath, My.Resources.Lighting_Fixture_Tag_Type_Mark__G_)
            If Dir(folderpath) = "" Then
              MsgBox("Cannot find tag at location: " & folderpath)
            Else
              doc.LoadFamily(folderpath)
            End If
          End If
        End If
        ' mydefaultValue stays False when elements were already selected, so that selection is
        ' tagged once and the loop exits at the bottom. Once it is True, each pass clears the
        ' selection, takes one pick and tags it.
        Dim mydefaultValue As Boolean = False
        While True
          If mydefaultValue Then uiDoc.Selection.SetElementIds(New List(Of ElementId))

          Dim pickedRef As Reference = Nothing
          If uiDoc.Selection.GetElementIds.Count = 0 Then
            mydefaultValue = True
            Try
              ' PickObject throws when the user cancels the pick, and that exception is the only
              ' way out of the interactive loop.
              pickedRef = uiDoc.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element, "Select Element")
              Dim previous = uiDoc.Selection.GetElementIds
              previous.Add(pickedRef.ElementId)
              uiDoc.Selection.SetElementIds(previous)
            Catch ex As Exception
              Exit While
            End Try
          End If

          For Each pickedId In uiDoc.Selection.GetElementIds
            Dim el As Element = doc.GetElement(pickedId)
            Dim lp As XYZ = Nothing
            ' Point-based elements use their insertion point. Curve-based elements use the
            ' midpoint of their two ends, for example (0,0,0) and (4,2,0) give (2,1,0).
            Dim lpnt As LocationPoint = TryCast(el.Location, LocationPoint)
            If lpnt IsNot Nothing Then
              lp = New XYZ(lpnt.Point.X, lpnt.Point.Y, lpnt.Point.Z)

            End If
            Dim lCurve As LocationCurve = TryCast(el.Location, LocationCurve)
            If lCurve IsNot Nothing Then
              Dim Pt1 = New XYZ(lCurve.Curve.GetEndPoint(0).X, lCurve.Curve.GetEndPoint(0).Y, lCurve.Curve.GetEndPoint(0).Z)
              Dim pt2 = New XYZ(lCurve.Curve.GetEndPoint(1).X, lCurve.Curve.GetEndPoint(1).Y, lCurve.Curve.GetEndPoint(1).Z)
              lp = New XYZ((Pt1.X + pt2.X) / 2, (Pt1.Y + pt2.Y) / 2, (Pt1.Z + pt2.Z) / 2)
            End If

            ' Elements with neither kind of location cannot be placed and are skipped.
            If lp Is Nothing Then
              Continue For
            Else
              Dim fc2 As FilteredElementCollector = Nothing
              ' The element's category id is matched against three fixed values, each mapped to
              ' the tag category searched for placement; any other category is skipped.
              If el.Category.Id.IntegerValue = -2001140 Then
                fc2 = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_MechanicalEquipmentTags)
              ElseIf el.Category.Id.IntegerValue = -2001060 Then
                fc2 = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
              ElseIf el.Category.Id.IntegerValue = -2001120 Then
                fc2 = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_LightingFixtureTags)
              End If
              If fc2 Is Nothing Then
                Continue For
              Else
                ' Every tag type in the mapped category is tried, and the mode test below filters
                ' them by family name.
                Dim clstCol As ICollection(Of Element) = fc2.WherePasses(typeFilter).ToElements

                For Each fam In clstCol
                  Dim curTag As IndependentTag = Nothing
                  Try
                    Dim el2 As FamilySymbol = TryCast(fam, FamilySymbol)
                    Dim name As String = el2.Family.Name
                    ' In "LightTypeSwitch" mode both lighting families qualify, so an element can
                    ' get two tags; "LightType" places only the type-mark family.
                    If (message = "MechHex" And name = "MEP Scheduler Hex Tag (RGV)") Or (message = "MechKey" And name = "MEP Scheduler Key Tag (RGV)") Or (message = "MechKey" And name = "MEP Scheduler Hex & Key Tag (RGV)") Or (message = "LightTypeSwitch" And name = tagType(0)) Or (message = "LightTypeSwitch" And name = tagFAMILY) Or (message = "LightType" And name = tagType(0)) Then
                      ' An element that already has a tag of this family in the active view is
                      ' left alone, so running the command twice does not duplicate tags.
                      Dim IsFound = CheckForSpecificTag(doc, el, name)

                      If IsFound Then
                      Else
                        ' maxL, maxW and maxD are fixture length, width and radius in feet. LorW
                        ' becomes 0 when length and width are swapped. LorR becomes 1 when the
                        ' size comes from a radius. RL becomes 1 for fixtures facing straight up
                        ' or down. tD is -1 or 1 depending on the hand direction's quadrant.
                        Dim maxL As Double = 0, maxW As Double = 0, maxD As Double = 0, LorW As Integer = 1, LorR As Integer = 0, RL As Integer = 0,
                        tW1 As Double = 0, tW2 As Double = 0, tD As Double = -1

                        ' this is for the lighting fixture tag.  Since there are so many different families, we want to try to get the fullest tag possible
                        If InStr(message, "Light") Then
                          Dim ff As FamilyInstance = TryCast(el, FamilyInstance)
                          ' Type parameters are read first. "Diameter |G|" is halved into a
                          ' radius, and other radius parameters are used as they are, except under
                          ' the checked domains.
                          Dim eli As ParameterSetIterator = ff.Symbol.Parameters.GetEnumerator
                          While eli.MoveNext
                            Dim par As Parameter = eli.Current
                            If par.Definition.Name = "Length" Or par.Definition.Name = "Length |G|" Then
                              maxL = par.AsDouble
                            ElseIf par.Definition.Name = "Width" Or par.Definition.Name = "Width |G|" Then
                              maxW = par.AsDouble
                            ElseIf par.Definition.Name = "Diameter |G|" Then
                              maxD = par.AsDouble / 2
                            ElseIf InStr(LCase(par.Definition.Name), "radius") Then
                              If Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "TT" Then
                                'nothing
                              Else
                                maxD = par.AsDouble
                                LorR = 1
                              End If
                            End If
                          End While
                          Dim instanceHasDimensions As Boolean = False
                          ' Instance length and width are read only when the type gave no length.
                          ' instanceHasDimensions then reverses the swap rule at the end of this
                          ' block.
                          If maxL = 0 Then
                            Dim eliInst As ParameterSetIterator = el.Parameters.GetEnumerator
                            While eliInst.MoveNext
                              Dim ParInst As Parameter = eliInst.Current
                              If UCase(ParInst.Definition.Name) = "LENGTH" Or ParInst.Definition.Name = "Length |G|" Then
                                maxL = ParInst.AsDouble
                                instanceHasDimensions = True
                              End If
                              If UCase(ParInst.Definition.Name) = "WIDTH" Or ParInst.Definition.Name = "Width |G|" Then
                                maxW = ParInst.AsDouble
                                instanceHasDimensions = True
                              End If
                            End While
                          End If
                          ' A round fixture uses its diameter less 0.1 ft as its length; a radius
                          ' of 1 gives maxL 1.9.
                          If maxL = 0 And Not maxD = 0 Then
                            maxL = (maxD * 2) - 0.1
                            LorR = 1
                          End If
                          ' With no size found at all, a 2 ft square is assumed. The width default
                          ' is skipped when the instance supplied its own sizes.
                          If maxL = 0 Then
                            maxL = 2
                          End If
                          If maxW = 0 And Not maxD = 0 Then
                            maxW = (maxD * 2) - 0.1
                          End If
                          If maxW = 0 And Not instanceHasDimensions Then
                            maxW = 2
                          End If
                          ' Under the checked domains, type-sized fixtures have length and width
                          ' exchanged before the orientation swap below.
                          If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "TT") And Not instanceHasDimensions Then
                            Dim maxT As Double = maxW
                            maxW = maxL
                            maxL = maxT

                          End If


                          Dim tfo As New XYZ
                          tfo = ff.FacingOrientation
                          Dim tho As New XYZ
                          tho = ff.HandOrientation
                          ' A facing direction with no horizontal part cannot orient the tag, so
                          ' the hand direction is turned a quarter in plan and tfo is derived from
                          ' it. For example, hand (1,0,0) gives tho (0,-1,0) and tfo (-1,0,0).
                          If Math.Abs(tfo.X) < 0.0001 And Math.Abs(tfo.Y) < 0.0001 Then
                            tho = New XYZ(tho.Y, -tho.X, tho.Z)
                            tfo = New XYZ(tho.Y, -tho.X, tho.Z)
                            RL = 1
                          End If
                          ' Atan2 gives the full-quadrant angle, while Atan only covers -90° to
                          ' 90°. They differ by 180° when the hand points toward negative X, and
                          ' that case sets tD to 1.
                          tW2 = Math.Atan2(tho.Y, tho.X)
                          tW1 = Math.Atan(tho.Y / tho.X)

                          If Math.Abs(tW2 - tW1) > 0.01 Then
                            tD = 1
                          End If

                          ' The angle is folded into -45°..45° by quarter turns, for example 60°
                          ' becomes -30°. The remaining quarter turn is absorbed by the
                          ' length/width swap below.
                          If tW1 > 0.7853981633974483 Then
                            tW1 = tW1 - 1.5707963267948966
                          ElseIf tW1 < -0.7853981633974483 Then
                            tW1 = tW1 + 1.5707963267948966
                          End If

                          ' Type-sized fixtures swap when the facing points mostly along X (|X|
                          ' above about 0.707); instance-sized fixtures swap when it points mostly
                          ' along Y.
                          If instanceHasDimensions = False And Math.Abs(tfo.X) > Math.Sqrt(2) / 2 Then
                            Dim maxT As Double = maxW
                            maxW = maxL
                            maxL = maxT
                            LorW = 0
                          End If
                          If instanceHasDimensions = True And Math.Abs(tfo.X) < Math.Sqrt(2) / 2 Then
                            Dim maxT As Double = maxW
                            maxW = maxL
                            maxL = maxT
                            LorW = 0
                          End If
                        End If
                        ' Hole keeps the element's location so lp can be restored after each tag,
                        ' because the next matching tag type offsets from the same point.
                        Dim Hole As New XYZ()
                        Hole = lp
                        Dim offsetPerp As Double = 0.666
                        Dim moveAlongLengthX As Double, moveAlongWidthY As Double

                        ' moveAlongLengthX first holds a 0/1 swap flag. The formulas below read
                        ' that flag before overwriting it with the real offset.
                        If LorW = 1 Then
                          moveAlongLengthX = 0
                        Else
                          moveAlongLengthX = 1
                        End If
                        Dim movePerp As Double = 0
                        Dim movePara As Double = 1
                        ' movePerp and movePara pick one of two offset sets: the perpendicular one
                        ' for round, unswapped or square fixtures, and the parallel one otherwise.
                        If LorR = 1 Or LorW = 1 Or maxW = maxL Then
                          movePerp = 1
                          movePara = 0
                        End If

                        Dim useDiam As Double
                        Dim toff As Double
                        ' Below scale 48 the tag moves 0.5 ft further out. From scale 144 the
                        ' offsets grow with tScale. Scales between these get no adjustment.
                        If tScale = 1 Then
                          toff = 0
                          useDiam = 0
                        ElseIf tScale <= 0.5 Then
                          toff = 0.5
                          useDiam = -0.25
                        ElseIf tScale >= 1.5 Then
                          toff = -tScale
                          useDiam = 0.5 * tScale
                        Else
                          toff = 0
                          useDiam = 0
                        End If

                        ' The combined mechanical tag uses a fixed shift of 3 ft left and 3 ft up.
                        If name = "MEP Scheduler Hex & Key Tag (RGV)" Then
                          lp = New XYZ(lp.X - 3, lp.Y + 3, lp.Z)
                        ElseIf name = tagType(0) Then
                          ' With the 2 ft defaults, an unswapped, upright fixture and tScale 1,
                          ' the width offset is 0.4-1.75-1 = -2.35. The length offset is
                          ' 0.05-1.15+1+0.9×0.666 ≈ 0.499, which the minimum raises to 0.5.
                          moveAlongWidthY = 0.4 + (-movePerp * 1.75 + LorR * 0.25) - maxW / 2 - (LorW * RL * tD * (5 / 12 + maxW / 2)) + (0.1 * movePara) + (movePerp * toff)
                          If moveAlongWidthY > -0.5 Then
                            moveAlongWidthY = -0.5
                          End If
                          moveAlongLengthX = 0.05 - movePerp * 1.15 + maxL / 2 + (0.9 + LorR) * offsetPerp - (moveAlongLengthX * RL * tD * (5 / 12 + maxL / 2)) + (useDiam * movePara)
                          If moveAlongLengthX < 0.5 Then
                            moveAlongLengthX = 0.5
                          End If
                          ' The (width, length) offset is rotated by tW1 before it is added, so at
                          ' angle 0 the width offset moves X and the length offset moves Y.
                          lp = New XYZ(lp.X + (moveAlongWidthY * Math.Cos(tW1) - moveAlongLengthX * Math.Sin(tW1)), lp.Y + (moveAlongLengthX * Math.Cos(tW1) + moveAlongWidthY * Math.Sin(tW1)), lp.Z)
                        ElseIf name = tagFAMILY Then
                          ' The same defaults give a width offset of -0.2+1.5+1 = 2.3 and a length
                          ' offset of 1.1-1-0.666 = -0.566. This puts the circuit tag on the side
                          ' opposite the type-mark tag, and the clamps keep at least 0.5 ft on
                          ' each axis.
                          moveAlongWidthY = -0.2 - (-movePerp * 1.5) + maxW / 2 - (LorW * RL * tD * (5 / 12 + maxW / 2)) - (0.1 * movePara)
                          If moveAlongWidthY < 0.5 Then
                            moveAlongWidthY = 0.5
                          End If
                          moveAlongLengthX = movePerp * 1.1 - maxL / 2 - (1 + LorR) * offsetPerp - (moveAlongLengthX * RL * tD * (5 / 12 + maxL / 2))
                          If moveAlongLengthX > -0.5 Then
                            moveAlongLengthX = -0.5
                          End If
                          lp = New XYZ(lp.X + (moveAlongWidthY * Math.Cos(tW1) - moveAlongLengthX * Math.Sin(tW1)), lp.Y + (moveAlongLengthX * Math.Cos(tW1) + moveAlongWidthY * Math.Sin(tW1)), lp.Z)
                        End If
                        Dim ref = New Reference(el)
                        ' The tag is created by category, without a leader, horizontal at the
                        ' computed point. It is then switched to the matched tag type.
                        curTag = Autodesk.Revit.DB.IndependentTag.Create(uiDoc.Document, view.Id, ref, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, lp)
                        curTag.ChangeTypeId(fam.Id)
                        lp = Hole
                      End If
                    End If
                  Catch ex As Exception
                    ' A failure on one tag type is reported, and the loop goes on with the next
                    ' type.
                    MsgBox("Error 4:  " & ex.Message.ToString)
                  End Try
                Next


              End If

            End If
          Next
          If Not mydefaultValue Then Exit While

        End While
      End If
    Catch ex As Exception
      ' Any other error ends the tagging, but the Commit after this still runs.
      MsgBox("Error 5:  " & ex.Message.ToString())
    End Try
    tr.Commit()

    Return Result.Succeeded
  End Function
  ''' <summary>
  ''' Returns True when a lighting-fixture or electrical-fixture tag in the active view has e as its
  ''' first tagged element and belongs to the family named TagName. Otherwise it returns False.
  ''' </summary>
  Private Function CheckForSpecificTag(ByVal MyDoc As Document, ByVal e As Autodesk.Revit.DB.Element, ByVal TagName As String) As Boolean

    Dim myView As Autodesk.Revit.DB.View = MyDoc.ActiveView

    ' The collector is limited to the active view, so tags of the element in other views are not
    ' counted.
    Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc, myView.Id)

    Dim tags As ICollection(Of Element) = Nothing
    Dim electricalFixturesFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_LightingFixtureTags)
    Dim mechanicalEquipmentFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalFixtureTags)
    Dim orFilter As LogicalOrFilter = New LogicalOrFilter(electricalFixturesFilter, mechanicalEquipmentFilter)

    tags = collector.WherePasses(orFilter).ToElements

    For Each x As Autodesk.Revit.DB.Element In tags

      'Are we looking at a tag element
      Dim IndependentTag As IndependentTag = TryCast(x, IndependentTag)
      If (IndependentTag Is Nothing) Then
        Continue For
      End If

      'Get the Tagged element
      Dim TaggedElements As HashSet(Of ElementId) = IndependentTag.GetTaggedLocalElementIds
      ' Tags that reference no local element cannot match and are skipped.
      If (TaggedElements.Count <= 0) Then
        Continue For
      End If

      'Cast our collection of Elements to a List ... not really needed, but I think it's easier to work with 
      Dim ListOfTaggedElements As List(Of ElementId) = New List(Of Autodesk.Revit.DB.ElementId)
      ListOfTaggedElements.AddRange(TaggedElements)

      ' Only the first tagged element is compared, so a tag hosting several elements matches only
      ' through its first one.
      If (ListOfTaggedElements.Item(0) = e.Id) Then

        'Does it have the tag we are looking for?
        Dim ElementTagFamily As FamilySymbol = TryCast(MyDoc.GetElement(IndependentTag.GetTypeId), FamilySymbol)
        Dim ElementTagFamilyName As String = ElementTagFamily.Family.Name
        If (ElementTagFamilyName = TagName) Then
          Return True
        End If

      End If

    Next

    Return False

  End Function
End Class
