' Reads and writes the model files of the host stand-in (in place of the host's own project files).
' The format is a small XML file of its own:
'
'   <Model title="Tower" family="false" central="\\server\models\Tower.rvt" cloud="false"
'          projectGuid="..." modelGuid="..." region="US" activeView="3">
'     <Element id="1" class="ProjectInfo" category="OST_ProjectInformation" name="Project Information">
'       <Parameter bip="PROJECT_NAME" name="Project Name" storage="String">Tower</Parameter>
'     </Element>
'     <Element id="2" class="Level" category="OST_Levels" name="Level 1" elevation="0"/>
'     <Element id="3" class="ViewPlan" category="OST_Views" name="Level 1" level="2" viewType="FloorPlan"/>
'     <Element id="10" class="FamilySymbol" category="OST_ElectricalFixtures" name="Duplex" family="Receptacle"/>
'     <Element id="11" class="FamilyInstance" category="OST_ElectricalFixtures" name="Duplex" type="10" level="2"
'              view="" uniqueId="...">
'       <Location point="1 2 0" rotation="0"/>
'       <BoundingBox min="0.5 1.5 0" max="1.5 2.5 1"/>
'       <Parameter bip="ALL_MODEL_MARK" name="Mark" storage="String">A1</Parameter>
'       <Parameter name="Circuit" storage="Integer" readOnly="true" shared="true">3</Parameter>
'       <Entity schema="DF0080CB-DA99-40DC-9415-E53F280AA1FD"><Field name="RFSharedFilesPath">C:\Shared</Field></Entity>
'     </Element>
'   </Model>
'
' - Element: id (whole number, unique), class (the stand-in's class name: Element, ElementType, FamilySymbol,
'   FamilyInstance, ProjectInfo, Level, Wall, Room, View, ViewPlan, View3D, ViewSheet), category (a
'   BuiltInCategory name), name, type (id of its type element), level (id of its level), view (id of the view
'   that owns it), uniqueId; all but id and class may be left out. Level has elevation, View viewType, scale
'   (the n of 1:n, 96 when left out) and viewTemplate (the id of its view template), types family (the family
'   name).
' - Location point is "x y z" in feet (with rotation), or start and end "x y z" for a line-based element;
'   BoundingBox min and max likewise.
' - More classes (see DB.ModelElements.vb, DB.Mep.vb, DB.View.vb) with their own attributes: TextNote text;
'   IndependentTag tagged (ids, space-separated) and link (the link instance
'   when the tagged element is in a linked model); Viewport viewId and center; ElectricalSystem panel and
'   elements (ids) (its values are parameters, see DB.Electrical.vb); Wire vertices ("x y z" each, ';'-separated)
'   and ends (the ids joined to its first and last vertex, -1 for a free end); FamilyInstance and Opening host; CADLinkType and RevitLinkType path (the linked file);
'   ViewFamilyType viewFamily; View3D sectionBoxMin and sectionBoxMax; PanelScheduleView panel (id) and
'   template="true"; ScheduleSheetInstance titleblockRevision="true".
' - Ray casting (DB.RayCast.vb) meets elements by their BoundingBox (walls, floors, ceilings...; a Space or Room
'   box is its extent, not geometry); Family placement (a FamilyPlacementType name, OneLevelBased when left out);
'   MechanicalSystemType and PipingSystemType classification (an MEPSystemClassification name); RoomTag room
'   (id) and link (its link instance, for a linked room); SpaceTag space (id). A model's RevitLinkInstances
'   (with their RevitLinkType's path) are opened with it.
' - Parameter: bip (a BuiltInParameter name) for a built-in one, else found by name (name defaults to the bip
'   name); storage String (default), Integer, Double or ElementId (the id number); readOnly, shared; the text is
'   the value (hasValue="false" for none).
' - Model: central (the central model's path; makes the model workshared; RSN:// or cloud: paths are server
'   paths), cloud="true" with projectGuid, modelGuid and region for a cloud model, family="true" for a family
'   document, activeView (the id of the view shown), lengthUnit (the unit lengths are shown in, e.g.
'   millimeters; feet and fractional inches when left out). A model without a ProjectInfo element gets one.
' - Parameter guid: a shared parameter's GUID; spec: its spec (a type id or a legacy name such as TEXT).
' - Family data (DB.Family.vb), after the elements: FamilyParameter (name, instance, group, spec, guid, formula,
'   userModifiable) and FamilyType (name, current; Value children with parameter and the value) in a family
'   document; Binding (name, guid, spec, group, kind Instance or Type, categories: BuiltInCategory names) for
'   project parameters; FamilyDocument (family: the family's name) holding the family's own Model, as
'   EditFamily opens it. ViewSchedule has scheduleCategory and Field children (parameter: an id, name);
'   SharedParameterElement has guid.
' - Sheets and views (DB.Sheets.vb): a View's template="true" (a view template) and primary (the id of the view
'   it depends on); ViewSheet placeholder="true" and revisions (its additional Revision ids); Revision sequence
'   and description; ProjectLocation eastWest, northSouth, elevation, angle; BasePoint (category
'   OST_ProjectBasePoint or OST_SharedBasePoint) with its BASEPOINT_* parameters.
' Numbers are written with a decimal point. Saving writes all of this back.
Imports System.Globalization
Imports System.Xml.Linq
Imports Autodesk.Revit.ApplicationServices

Namespace Autodesk.Revit.DB

    Friend NotInheritable Class ModelFile
        Private Sub New()
        End Sub

        Private Shared ReadOnly ElementClasses As Dictionary(Of String, Type) =
            GetType(Element).Assembly.GetTypes().Where(Function(t) GetType(Element).IsAssignableFrom(t) AndAlso Not t.IsAbstract).ToDictionary(Function(t) t.Name, Function(t) t)

        Friend Shared Function ParseDouble(s As String) As Double
            If String.IsNullOrEmpty(s) Then Return 0
            Return Double.Parse(s, CultureInfo.InvariantCulture)
        End Function
        Friend Shared Function FormatDouble(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function
        Friend Shared Function ParsePoint(s As String) As XYZ
            Dim p = s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Return New XYZ(ParseDouble(p(0)), ParseDouble(p(1)), ParseDouble(p(2)))
        End Function
        Friend Shared Function FormatPoint(p As XYZ) As String
            Return FormatDouble(p.X) & " " & FormatDouble(p.Y) & " " & FormatDouble(p.Z)
        End Function
        Friend Shared Function ParseId(s As String) As ElementId
            If String.IsNullOrEmpty(s) Then Return ElementId.InvalidElementId
            Return New ElementId(Long.Parse(s, CultureInfo.InvariantCulture))
        End Function
        ''' <summary>Ids written space-separated (none for Nothing).</summary>
        Friend Shared Function ParseIds(s As String) As List(Of ElementId)
            Return If(s, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(i) ParseId(i)).ToList()
        End Function
        Friend Shared Function FormatIds(ids As IEnumerable(Of ElementId)) As String
            Return String.Join(" ", ids.Select(Function(i) i.ToString()))
        End Function
        Friend Shared Function IsTrue(a As XAttribute) As Boolean
            Return a IsNot Nothing AndAlso String.Equals(a.Value, "true", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Makes an element of the named class, not yet in a document.</summary>
        Friend Shared Function NewElement(className As String) As Element
            Dim t As Type = Nothing
            If Not ElementClasses.TryGetValue(className, t) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Unknown element class """ & className & """.")
            Return DirectCast(Activator.CreateInstance(t, nonPublic:=True), Element)
        End Function

        Friend Shared Function Load(app As Application, path As String) As Document
            Return Load(app, XDocument.Load(path).Root, path)
        End Function

        Friend Shared Function Load(app As Application, x As XElement, path As String) As Document
            Dim doc As New Document(app)
            doc.Loading = True
            doc.mPathName = path
            doc.mTitle = If(CStr(x.Attribute("title")), IO.Path.GetFileNameWithoutExtension(path))
            doc.mIsFamily = IsTrue(x.Attribute("family"))
            If x.Attribute("lengthUnit") IsNot Nothing Then doc.mUnits = New Units(New ForgeTypeId("unit:" & x.Attribute("lengthUnit").Value))
            Dim central = CStr(x.Attribute("central"))
            If Not String.IsNullOrEmpty(central) Then doc.CentralPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(central)
            If IsTrue(x.Attribute("cloud")) Then
                doc.CloudPath = New ModelPath(If(central, path), True) With {.Region = If(CStr(x.Attribute("region")), "")}
                doc.CloudPath.ProjectGuid = Guid.Parse(If(CStr(x.Attribute("projectGuid")), Guid.Empty.ToString()))
                doc.CloudPath.ModelGuid = Guid.Parse(If(CStr(x.Attribute("modelGuid")), Guid.Empty.ToString()))
                If doc.CentralPath IsNot Nothing AndAlso doc.CentralPath.ServerPath Then
                    doc.CentralPath.ProjectGuid = doc.CloudPath.ProjectGuid
                    doc.CentralPath.ModelGuid = doc.CloudPath.ModelGuid
                    doc.CentralPath.Region = doc.CloudPath.Region
                End If
            End If
            For Each e In x.Elements("Element")
                Dim el = NewElement(CStr(e.Attribute("class")))
                el.mName = If(CStr(e.Attribute("name")), "")
                Dim cat = CStr(e.Attribute("category"))
                If Not String.IsNullOrEmpty(cat) Then el.mCategory = CType([Enum].Parse(GetType(BuiltInCategory), cat), BuiltInCategory)
                el.mTypeId = ParseId(CStr(e.Attribute("type")))
                el.mLevelId = ParseId(CStr(e.Attribute("level")))
                el.mOwnerViewId = ParseId(CStr(e.Attribute("view")))
                If e.Attribute("uniqueId") IsNot Nothing Then el.mUniqueId = e.Attribute("uniqueId").Value
                Dim loc = e.Element("Location")
                If loc IsNot Nothing AndAlso loc.Attribute("start") IsNot Nothing Then
                    el.mLocation = New LocationCurve(Line.CreateBound(ParsePoint(CStr(loc.Attribute("start"))), ParsePoint(CStr(loc.Attribute("end")))))
                ElseIf loc IsNot Nothing Then
                    el.mLocation = New LocationPoint(ParsePoint(CStr(loc.Attribute("point"))), ParseDouble(CStr(loc.Attribute("rotation"))))
                End If
                Dim box = e.Element("BoundingBox")
                If box IsNot Nothing Then el.mBox = New BoundingBoxXYZ With {.Min = ParsePoint(CStr(box.Attribute("min"))), .Max = ParsePoint(CStr(box.Attribute("max")))}
                For Each p In e.Elements("Parameter")
                    Dim bipName = CStr(p.Attribute("bip"))
                    Dim bip = If(bipName Is Nothing, BuiltInParameter.INVALID, CType([Enum].Parse(GetType(BuiltInParameter), bipName), BuiltInParameter))
                    Dim storage = CType([Enum].Parse(GetType(StorageType), If(CStr(p.Attribute("storage")), "String")), StorageType)
                    Dim value As Object = Nothing
                    If Not (p.Attribute("hasValue") IsNot Nothing AndAlso Not IsTrue(p.Attribute("hasValue"))) Then
                        Select Case storage
                            Case StorageType.Integer : value = Integer.Parse(p.Value, CultureInfo.InvariantCulture)
                            Case StorageType.Double : value = ParseDouble(p.Value)
                            Case StorageType.ElementId : value = ParseId(p.Value)
                            Case Else : value = p.Value
                        End Select
                    End If
                    Dim par = el.AddParameter(If(CStr(p.Attribute("name")), bipName), bip, storage, value, IsTrue(p.Attribute("readOnly")))
                    par.IsShared = IsTrue(p.Attribute("shared"))
                    If p.Attribute("guid") IsNot Nothing Then par.Definition.mGuid = Guid.Parse(CStr(p.Attribute("guid")))
                    If p.Attribute("spec") IsNot Nothing Then par.Definition.mDataType = SpecUtils.FromFileName(CStr(p.Attribute("spec")))
                Next
                For Each ent In e.Elements("Entity")
                    el.mEntities(Guid.Parse(CStr(ent.Attribute("schema")))) = ent.Elements("Field").ToDictionary(Function(f) CStr(f.Attribute("name")), Function(f) CObj(f.Value))
                Next
                el.ReadXml(e)
                doc.AddElement(el, Long.Parse(CStr(e.Attribute("id")), CultureInfo.InvariantCulture))
            Next
            If doc.ProjectInformation Is Nothing Then
                Dim info = NewElement("ProjectInfo")
                info.mName = "Project Information"
                info.mCategory = BuiltInCategory.OST_ProjectInformation
                doc.AddElement(info)
            End If
            doc.ReadFamilyXml(x)
            doc.ActiveViewId = ParseId(CStr(x.Attribute("activeView")))
            If doc.ActiveView Is Nothing Then
                Dim v = doc.Elements.Values.OfType(Of View)().FirstOrDefault()
                If v IsNot Nothing Then doc.ActiveViewId = v.Id
            End If
            doc.Loading = False
            Return doc
        End Function

        Friend Shared Sub Save(doc As Document, path As String)
            ToXml(doc).Save(path)
        End Sub

        Friend Shared Function ToXml(doc As Document) As XElement
            Dim x As New XElement("Model", New XAttribute("title", doc.Title))
            If doc.IsFamilyDocument Then x.SetAttributeValue("family", "true")
            Dim unit = doc.mUnits.GetFormatOptions(SpecTypeId.Length).GetUnitTypeId()
            If unit <> UnitTypeId.FeetFractionalInches Then x.SetAttributeValue("lengthUnit", unit.TypeId.Substring(5))
            If doc.CentralPath IsNot Nothing Then x.SetAttributeValue("central", doc.CentralPath.UserVisiblePath)
            If doc.CloudPath IsNot Nothing Then
                x.SetAttributeValue("cloud", "true")
                x.SetAttributeValue("projectGuid", doc.CloudPath.ProjectGuid.ToString())
                x.SetAttributeValue("modelGuid", doc.CloudPath.ModelGuid.ToString())
                x.SetAttributeValue("region", doc.CloudPath.Region)
            End If
            If doc.ActiveView IsNot Nothing Then x.SetAttributeValue("activeView", doc.ActiveViewId.ToString())
            For Each el In doc.Elements.Values
                Dim e As New XElement("Element", New XAttribute("id", el.Id.ToString()), New XAttribute("class", el.GetType().Name))
                If el.mCategory <> BuiltInCategory.INVALID Then e.SetAttributeValue("category", el.mCategory.ToString())
                e.SetAttributeValue("name", el.mName)
                If el.mTypeId <> ElementId.InvalidElementId Then e.SetAttributeValue("type", el.mTypeId.ToString())
                If el.mLevelId <> ElementId.InvalidElementId Then e.SetAttributeValue("level", el.mLevelId.ToString())
                If el.mOwnerViewId <> ElementId.InvalidElementId Then e.SetAttributeValue("view", el.mOwnerViewId.ToString())
                e.SetAttributeValue("uniqueId", el.mUniqueId)
                el.WriteXml(e)
                Dim lp = TryCast(el.mLocation, LocationPoint)
                If lp IsNot Nothing Then e.Add(New XElement("Location", New XAttribute("point", FormatPoint(lp.Point)), New XAttribute("rotation", FormatDouble(lp.Rotation))))
                Dim lc = TryCast(el.mLocation, LocationCurve)
                If lc IsNot Nothing Then e.Add(New XElement("Location", New XAttribute("start", FormatPoint(lc.Curve.GetEndPoint(0))), New XAttribute("end", FormatPoint(lc.Curve.GetEndPoint(1)))))
                If el.mBox IsNot Nothing Then e.Add(New XElement("BoundingBox", New XAttribute("min", FormatPoint(el.mBox.Min)), New XAttribute("max", FormatPoint(el.mBox.Max))))
                For Each p In el.mParams
                    Dim bip = DirectCast(p.Definition, InternalDefinition).BuiltInParameter
                    Dim pe As New XElement("Parameter")
                    If bip <> BuiltInParameter.INVALID Then pe.SetAttributeValue("bip", bip.ToString())
                    pe.SetAttributeValue("name", p.Definition.Name)
                    pe.SetAttributeValue("storage", p.StorageType.ToString())
                    If p.IsReadOnly Then pe.SetAttributeValue("readOnly", "true")
                    If p.IsShared Then pe.SetAttributeValue("shared", "true")
                    If p.Definition.mGuid <> Guid.Empty Then pe.SetAttributeValue("guid", p.Definition.mGuid.ToString())
                    If p.mValue Is Nothing Then
                        pe.SetAttributeValue("hasValue", "false")
                    ElseIf p.StorageType = StorageType.Double Then
                        pe.Value = FormatDouble(CDbl(p.mValue))
                    Else
                        pe.Value = Convert.ToString(p.mValue, CultureInfo.InvariantCulture)
                    End If
                    e.Add(pe)
                Next
                For Each kv In el.mEntities
                    e.Add(New XElement("Entity", New XAttribute("schema", kv.Key.ToString().ToUpperInvariant()),
                        kv.Value.Select(Function(f) New XElement("Field", New XAttribute("name", f.Key), Convert.ToString(f.Value, CultureInfo.InvariantCulture)))))
                Next
                x.Add(e)
            Next
            x.Add(doc.FamilyXml())
            Return x
        End Function
    End Class

End Namespace
