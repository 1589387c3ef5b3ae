' Stand-in for more of the host API's element classes (Autodesk.Revit.DB): curve-based elements, tags and
' text, viewports, links and imports (with their external file references), floors, ceilings, project
' locations, worksets and worksharing information.
Namespace Autodesk.Revit.DB

    ''' <summary>Where a line-based element lies: its curve.</summary>
    Public Class LocationCurve
        Inherits Location
        Private mCurve As Curve
        Friend Sub New(curve As Curve)
            mCurve = curve
        End Sub
        Public Property Curve As Curve
            Get
                Return mCurve
            End Get
            Set(value As Curve)
                If Owner IsNot Nothing Then Owner.Document.Touch(Owner)
                mCurve = value
            End Set
        End Property
        Public Overrides Function Move(translation As XYZ) As Boolean
            Curve = mCurve.CreateTransformed(Transform.CreateTranslation(translation))
            If Owner IsNot Nothing Then Owner.MoveBox(translation)
            Return True
        End Function
    End Class

    Public Class CurveElement
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>The line style the curve is drawn with.</summary>
        Public Property LineStyle As Element
        Public ReadOnly Property GeometryCurve As Curve
            Get
                Dim lc = TryCast(mLocation, LocationCurve)
                Return If(lc Is Nothing, Nothing, lc.Curve)
            End Get
        End Property
    End Class

    Public Class DetailCurve
        Inherits CurveElement
        Friend Sub New()
        End Sub
    End Class

    Public Class ModelCurve
        Inherits CurveElement
        Friend Sub New()
        End Sub
    End Class

    Public Class SketchPlane
        Inherits Element
        Friend mPlane As Plane
        Friend Sub New()
        End Sub
        Public Shared Function Create(document As Document, plane As Plane) As SketchPlane
            Return DirectCast(document.AddElement(New SketchPlane With {.mPlane = plane, .mName = "Sketch Plane"}), SketchPlane)
        End Function
        Public Function GetPlane() As Plane
            Return mPlane
        End Function
    End Class

    Public Class Phase
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class PhaseFilter
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>Moves, copies and rotates elements (by their location).</summary>
    Public NotInheritable Class ElementTransformUtils
        Private Sub New()
        End Sub
        Public Shared Sub MoveElement(document As Document, elementToMove As ElementId, translation As XYZ)
            Dim el = document.GetElement(elementToMove)
            If el Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The element does not exist.")
            document.Touch(el)
            If el.mLocation IsNot Nothing Then
                el.mLocation.Move(translation)
            Else
                el.MoveBox(translation)
            End If
            Dim vp = TryCast(el, Viewport)
            If vp IsNot Nothing Then vp.mCenter = vp.mCenter + translation
        End Sub
        Public Shared Sub RotateElement(document As Document, elementToRotate As ElementId, axis As Line, angle As Double)
            ' An id with no element is not checked here, unlike MoveElement above. Revit rejects
            ' such an id with an ArgumentException.
            Dim el = document.GetElement(elementToRotate)
            document.Touch(el)
            Dim t = Transform.CreateRotationAtPoint(axis.Direction, angle, axis.Origin)
            Dim lp = TryCast(el.mLocation, LocationPoint)
            If lp IsNot Nothing Then
                Dim moved = t.OfPoint(lp.Point)
                Dim r As New LocationPoint(moved, lp.Rotation + angle) With {.Owner = el}
                el.mLocation = r
            End If
            Dim lc = TryCast(el.mLocation, LocationCurve)
            If lc IsNot Nothing Then lc.Curve = lc.Curve.CreateTransformed(t)
        End Sub
        ''' <summary>Copies the elements from another document (or view) into the document; returns the new ids.</summary>
        Public Shared Function CopyElements(sourceDocument As Document, elementsToCopy As ICollection(Of ElementId), destinationDocument As Document, transform As Transform, options As CopyPasteOptions) As ICollection(Of ElementId)
            ' Only the transform's origin is applied, as a move. Its rotation and the options,
            ' including any duplicate type names handler, are ignored. Revit applies the whole
            ' transform and calls the handler.
            Dim ids As New List(Of ElementId)
            For Each i In elementsToCopy
                Dim c = sourceDocument.GetElement(i).CopyInto(destinationDocument)
                ids.Add(c.Id)
                If transform IsNot Nothing Then MoveElement(destinationDocument, c.Id, transform.Origin)
            Next
            Return ids
        End Function
        Public Shared Function CopyElements(sourceView As View, elementsToCopy As ICollection(Of ElementId), destinationView As View, additionalTransform As Transform, options As CopyPasteOptions) As ICollection(Of ElementId)
            Dim ids = CopyElements(sourceView.Document, elementsToCopy, destinationView.Document, additionalTransform, options)
            For Each i In ids
                Dim el = destinationView.Document.GetElement(i)
                If el.mOwnerViewId <> ElementId.InvalidElementId Then el.mOwnerViewId = destinationView.Id
            Next
            Return ids
        End Function
    End Class

    Public Class CopyPasteOptions
        Friend mHandler As IDuplicateTypeNamesHandler
        Public Sub SetDuplicateTypeNamesHandler(handler As IDuplicateTypeNamesHandler)
            mHandler = handler
        End Sub
    End Class

    Public Enum DuplicateTypeAction
        Abort
        UseDestinationTypes
    End Enum

    Public Class DuplicateTypeNamesHandlerArgs
    End Class

    Public Interface IDuplicateTypeNamesHandler
        Function OnDuplicateTypeNamesFound(args As DuplicateTypeNamesHandlerArgs) As DuplicateTypeAction
    End Interface

    Public Class WallType
        Inherits ElementType
        Friend Sub New()
        End Sub
        ''' <summary>One layer: the type's "Width" and "Structural Material" parameters.</summary>
        Public Function GetCompoundStructure() As CompoundStructure
            Dim w = LookupParameter("Width"), m = LookupParameter("Structural Material")
            Return New CompoundStructure With {.mLayers = {New CompoundStructureLayer With {.Width = If(w Is Nothing, 0, w.AsDouble()), .MaterialId = If(m Is Nothing, ElementId.InvalidElementId, m.AsElementId())}}}
        End Function
    End Class

    Public Class CompoundStructure
        Friend mLayers As IList(Of CompoundStructureLayer)
        Friend Sub New()
        End Sub
        Public Function GetLayers() As IList(Of CompoundStructureLayer)
            Return mLayers
        End Function
    End Class

    Public Class CompoundStructureLayer
        Public Property MaterialId As ElementId = ElementId.InvalidElementId
        Public Property Width As Double
    End Class

    Public Class WallSweep
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>The walls the sweep runs along (its host).</summary>
        Public Function GetHostIds() As IList(Of ElementId)
            Dim h = mDoc.Elements.Values.OfType(Of Wall)().Where(Function(w) w.mBox IsNot Nothing AndAlso mBox IsNot Nothing AndAlso New Outline(w.mBox.Min, w.mBox.Max).Contains((mBox.Min + mBox.Max) / 2, 0.5))
            Return h.Select(Function(w) w.Id).ToList()
        End Function
    End Class

    Public Class Floor
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property FloorType As FloorType
            Get
                Return TryCast(mDoc.GetElement(mTypeId), FloorType)
            End Get
            Set(value As FloorType)
                ChangeTypeId(value.Id)
            End Set
        End Property
    End Class

    Public Class FloorType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Ceiling
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class Opening
        Inherits Element
        Friend mHostId As ElementId = ElementId.InvalidElementId
        Friend Sub New()
        End Sub
        Public ReadOnly Property Host As Element
            Get
                Return mDoc.GetElement(mHostId)
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mHostId = ModelFile.ParseId(CStr(x.Attribute("host")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            If mHostId <> ElementId.InvalidElementId Then x.SetAttributeValue("host", mHostId.ToString())
        End Sub
    End Class

    Public Class FilledRegion
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class RevisionCloud
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class Panel
        Inherits FamilyInstance
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A placed element with a transform (links, imports).</summary>
    Public Class Instance
        Inherits Element
        Friend Sub New()
        End Sub
        Public Function GetTotalTransform() As Transform
            Dim lp = TryCast(mLocation, LocationPoint)
            If lp Is Nothing Then Return Transform.Identity
            Return Transform.CreateTranslation(lp.Point).Multiply(Transform.CreateRotation(XYZ.BasisZ, lp.Rotation))
        End Function
        Public Function GetTransform() As Transform
            Return GetTotalTransform()
        End Function
    End Class

    Public Class ImportInstance
        Inherits Instance
        Friend Sub New()
        End Sub
        Public ReadOnly Property IsLinked As Boolean
            Get
                Return TypeOf mDoc.GetElement(mTypeId) Is CADLinkType
            End Get
        End Property
        ''' <summary>An import's own category, named after its file ("Plan.dwg"); else the one it was given.</summary>
        Public Overrides ReadOnly Property Category As Category
            Get
                Dim t = TryCast(mDoc.GetElement(mTypeId), LinkType)
                If t Is Nothing OrElse t.mPath = "" Then Return MyBase.Category
                Return New Category(BuiltInCategory.OST_ImportObjectStyles, t.mPath.Substring(t.mPath.LastIndexOfAny({"\"c, "/"c}) + 1))
            End Get
        End Property
    End Class

    Public Class TextElement
        Inherits Element
        Friend mText As String = ""
        Friend Sub New()
        End Sub
        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mDoc.Touch(Me)
                mText = value
            End Set
        End Property
        Public Property Coord As XYZ
            Get
                Dim lp = TryCast(mLocation, LocationPoint)
                Return If(lp Is Nothing, XYZ.Zero, lp.Point)
            End Get
            Set(value As XYZ)
                DirectCast(mLocation, LocationPoint).Point = value
            End Set
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mText = If(CStr(x.Attribute("text")), "")
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("text", mText)
        End Sub
    End Class

    Public Class TextNote
        Inherits TextElement
        Friend Sub New()
        End Sub
    End Class

    Public Enum TagMode
        TM_ADDBY_CATEGORY = 0
    End Enum

    Public Enum TagOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum LeaderEndCondition
        Attached = 0
        Free = 1
    End Enum

    ''' <summary>
    ''' An element a tag refers to: a local one (HostElementId), or one inside a linked model (LinkedElementId)
    ''' through its link instance (LinkInstanceId); the ids that don't apply are invalid.
    ''' </summary>
    Public Class LinkElementId
        Public Sub New(hostElementId As ElementId)
            Me.HostElementId = hostElementId
        End Sub
        Public Sub New(linkInstanceId As ElementId, linkedElementId As ElementId)
            Me.LinkInstanceId = linkInstanceId
            Me.LinkedElementId = linkedElementId
        End Sub
        Public ReadOnly Property HostElementId As ElementId = ElementId.InvalidElementId
        Public ReadOnly Property LinkInstanceId As ElementId = ElementId.InvalidElementId
        Public ReadOnly Property LinkedElementId As ElementId = ElementId.InvalidElementId
    End Class

    ''' <summary>
    ''' A tag in a view (OwnerViewId) of local elements, or of an element of a linked model through its link
    ''' instance (mLink), at its head position. Its category is the tag category of the tagged element's.
    ''' </summary>
    Public Class IndependentTag
        Inherits Element
        Friend mTagged As New List(Of ElementId)
        Friend mLink As ElementId = ElementId.InvalidElementId
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Tags the referenced element in the view with the first loaded tag type of its category's tag category
        ''' (for OST_Doors, OST_DoorTags); throws when the element can't be tagged or no such type is loaded.
        ''' </summary>
        Public Shared Function Create(document As Document, ownerDBViewId As ElementId, referenceToTag As Reference, addLeader As Boolean, tagMode As TagMode, tagOrientation As TagOrientation, pnt As XYZ) As IndependentTag
            Dim linked = referenceToTag.LinkedElementId <> ElementId.InvalidElementId
            Dim el = If(linked, DirectCast(document.GetElement(referenceToTag.ElementId), RevitLinkInstance).GetLinkDocument().GetElement(referenceToTag.LinkedElementId), document.GetElement(referenceToTag.ElementId))
            Dim bic As BuiltInCategory
            If el Is Nothing OrElse Not [Enum].TryParse(el.mCategory.ToString().TrimEnd("s"c) & "Tags", bic) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The element can't be tagged.")
            Dim tagType = document.Elements.Values.OfType(Of FamilySymbol)().FirstOrDefault(Function(t) t.mCategory = bic)
            If tagType Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("No tag type of the category is loaded.")
            ' The tagMode and tagOrientation arguments are ignored and no orientation is stored,
            ' unlike Revit, which sets the tag's orientation.
            Dim tag As New IndependentTag With {.mCategory = bic, .mTypeId = tagType.Id, .mOwnerViewId = ownerDBViewId, .mLocation = New LocationPoint(pnt, 0), .mName = tagType.Name, .mLink = If(linked, referenceToTag.ElementId, ElementId.InvalidElementId)}
            tag.mTagged.Add(If(linked, referenceToTag.LinkedElementId, el.Id))
            tag.mBox = New BoundingBoxXYZ With {.Min = pnt - New XYZ(0.75, 0.25, 0), .Max = pnt + New XYZ(0.75, 0.25, 0)} ' its text, 1.5 by 0.5 ft
            document.AddElement(tag)
            tag.HasLeader = addLeader
            Return tag
        End Function
        ''' <summary>The tagged local elements (the invalid id for an element of a linked model).</summary>
        Public Function GetTaggedLocalElementIds() As HashSet(Of ElementId)
            If mLink <> ElementId.InvalidElementId Then Return New HashSet(Of ElementId) From {ElementId.InvalidElementId}
            Return New HashSet(Of ElementId)(mTagged)
        End Function
        Public Function GetTaggedElementIds() As HashSet(Of LinkElementId)
            Return New HashSet(Of LinkElementId)(mTagged.Select(Function(i) If(mLink <> ElementId.InvalidElementId, New LinkElementId(mLink, i), New LinkElementId(i))))
        End Function
        ''' <summary>A tag type of the tag's own category.</summary>
        Public Function IsValidType(typeId As ElementId) As Boolean
            Dim t = TryCast(mDoc.GetElement(typeId), FamilySymbol)
            Return t IsNot Nothing AndAlso t.mCategory = mCategory
        End Function
        Public Property HasLeader As Boolean
        Public Property LeaderEndCondition As LeaderEndCondition
        Public Property TagHeadPosition As XYZ
            Get
                Dim lp = TryCast(mLocation, LocationPoint)
                Return If(lp Is Nothing, XYZ.Zero, lp.Point)
            End Get
            Set(value As XYZ)
                DirectCast(mLocation, LocationPoint).Point = value
            End Set
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mTagged.AddRange(ModelFile.ParseIds(CStr(x.Attribute("tagged"))))
            mLink = ModelFile.ParseId(CStr(x.Attribute("link")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            If mTagged.Count > 0 Then x.SetAttributeValue("tagged", ModelFile.FormatIds(mTagged))
            If mLink <> ElementId.InvalidElementId Then x.SetAttributeValue("link", mLink.ToString())
        End Sub
    End Class

    ''' <summary>A view placed on a sheet (the viewport's OwnerViewId is the sheet), around its centre.</summary>
    Public Class Viewport
        Inherits Element
        Friend mViewId As ElementId = ElementId.InvalidElementId
        Friend mCenter As XYZ = XYZ.Zero
        Friend Sub New()
        End Sub
        Public ReadOnly Property ViewId As ElementId
            Get
                Return mViewId
            End Get
        End Property
        Public ReadOnly Property SheetId As ElementId
            Get
                Return mOwnerViewId
            End Get
        End Property
        ''' <summary>Places the view on the sheet at the point (a view may stand on one sheet only).</summary>
        Public Shared Function Create(document As Document, viewSheetId As ElementId, viewId As ElementId, point As XYZ) As Viewport
            If Not CanAddViewToSheet(document, viewSheetId, viewId) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The view can't be added to the sheet.")
            Dim v = document.GetElement(viewId)
            Dim vp As New Viewport With {.mViewId = viewId, .mCenter = point, .mOwnerViewId = viewSheetId, .mCategory = BuiltInCategory.OST_Viewports, .mName = v.Name}
            Return DirectCast(document.AddElement(vp), Viewport)
        End Function
        Public Shared Function CanAddViewToSheet(document As Document, viewSheetId As ElementId, viewId As ElementId) As Boolean
            ' Any view already shown by a viewport is refused, legends included. Revit lets a
            ' legend view stand on several sheets.
            Return TypeOf document.GetElement(viewSheetId) Is ViewSheet AndAlso TypeOf document.GetElement(viewId) Is View AndAlso
                Not document.Elements.Values.OfType(Of Viewport)().Any(Function(p) p.mViewId = viewId)
        End Function
        Public Function GetBoxCenter() As XYZ
            Return mCenter
        End Function
        ''' <summary>The box on the sheet: the element's box when it has one, else one foot square around the centre.</summary>
        Public Function GetBoxOutline() As Outline
            If mBox IsNot Nothing Then
                Dim h = (mBox.Max - mBox.Min) / 2
                Return New Outline(mCenter - h, mCenter + h)
            End If
            Return New Outline(mCenter - New XYZ(0.5, 0.5, 0), mCenter + New XYZ(0.5, 0.5, 0))
        End Function
        Public Function GetProjectionToSheetTransform() As Transform
            ' This is only a translation to the centre. In Revit the transform also carries the
            ' view's scale.
            Return Transform.CreateTranslation(mCenter)
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mViewId = ModelFile.ParseId(CStr(x.Attribute("viewId")))
            Dim c = CStr(x.Attribute("center"))
            If c IsNot Nothing Then mCenter = ModelFile.ParsePoint(c)
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("viewId", mViewId.ToString())
            x.SetAttributeValue("center", ModelFile.FormatPoint(mCenter))
        End Sub
    End Class

    ''' <summary>A schedule on a sheet (OwnerViewId); model file: titleblockRevision="true" for a title block's revision schedule.</summary>
    Public Class ScheduleSheetInstance
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property IsTitleblockRevisionSchedule As Boolean
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            IsTitleblockRevisionSchedule = ModelFile.IsTrue(x.Attribute("titleblockRevision"))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            If IsTitleblockRevisionSchedule Then x.SetAttributeValue("titleblockRevision", "true")
        End Sub
    End Class

    ''' <summary>The model's survey position: its transform from project to shared coordinates (the identity here).</summary>
    Public Class ProjectLocation
        Inherits Element
        Friend Sub New()
        End Sub
        Public Function GetTotalTransform() As Transform
            Return Transform.Identity
        End Function
    End Class

    Public Enum ExternalFileReferenceType
        CADLink = 0
        DWFMarkup = 1
        Decal = 2
        KeynoteTable = 3
        RevitLink = 4
        AssemblyCodeTable = 5
    End Enum

    Public Enum PathType
        Relative = 0
        Absolute = 1
        Server = 2
        Content = 3
        Cloud = 4
    End Enum

    ''' <summary>A link's type: the linked file (path kept in the type's "path" value).</summary>
    Public Class LinkType
        Inherits ElementType
        Friend mPath As String = ""
        Friend Sub New()
        End Sub
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            mPath = If(CStr(x.Attribute("path")), "")
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            x.SetAttributeValue("path", mPath)
        End Sub
        Public Function GetExternalFileReference() As ExternalFileReference
            Return New ExternalFileReference(Me)
        End Function
    End Class

    Public Class CADLinkType
        Inherits LinkType
        Friend Sub New()
        End Sub
        ''' <summary>Reads the linked file again (it must exist).</summary>
        Public Function Reload() As LinkLoadResult
            ' Only the file's existence is checked and nothing is read again. Revit's Reload
            ' reloads the link's contents.
            If Not IO.File.Exists(mPath) Then Return New LinkLoadResult(LinkLoadResultType.LinkNotFound)
            Return New LinkLoadResult(LinkLoadResultType.LinkLoaded)
        End Function
    End Class

    Public Class RevitLinkType
        Inherits LinkType
        Friend Sub New()
        End Sub
        ''' <summary>The link's phases mapped to the host's (none kept here).</summary>
        Public Function GetPhaseMap() As IDictionary(Of ElementId, ElementId)
            Return New Dictionary(Of ElementId, ElementId)
        End Function
    End Class

    Public Enum LinkLoadResultType
        LinkLoaded = 0
        LinkNotFound = 1
    End Enum

    Public Class LinkLoadResult
        Friend Sub New(t As LinkLoadResultType)
            LoadResult = t
        End Sub
        Public ReadOnly Property LoadResult As LinkLoadResultType
    End Class

    ''' <summary>A placed Revit link: its document (opened from the type's path when first asked).</summary>
    Public Class RevitLinkInstance
        Inherits Instance
        Friend Sub New()
        End Sub
        Public Function GetLinkDocument() As Document
            Dim t = TryCast(mDoc.GetElement(mTypeId), RevitLinkType)
            If t Is Nothing OrElse t.mPath = "" Then Return Nothing
            Dim d = mDoc.Application.OpenDocuments.FirstOrDefault(Function(o) String.Equals(o.PathName, t.mPath, StringComparison.OrdinalIgnoreCase))
            If d Is Nothing AndAlso IO.File.Exists(t.mPath) Then
                d = ModelFile.Load(mDoc.Application, t.mPath)
                d.mIsLinked = True
                mDoc.Application.OpenDocuments.Add(d)
            End If
            Return d
        End Function
    End Class

    Public Class ExternalFileReference
        Private ReadOnly mType As LinkType
        Friend Sub New(t As LinkType)
            mType = t
        End Sub
        Public ReadOnly Property ExternalFileReferenceType As ExternalFileReferenceType
            Get
                Return If(TypeOf mType Is RevitLinkType, ExternalFileReferenceType.RevitLink, ExternalFileReferenceType.CADLink)
            End Get
        End Property
        Public ReadOnly Property PathType As PathType
            Get
                ' This is always Absolute, whatever the stored path. Revit reports how the link's
                ' path is kept: relative, absolute, server and so on.
                Return PathType.Absolute
            End Get
        End Property
        Public Function GetPath() As ModelPath
            Return ModelPathUtils.ConvertUserVisiblePathToModelPath(mType.mPath)
        End Function
        Public Function GetAbsolutePath() As ModelPath
            ' This gives the same path as GetPath, with nothing resolved. In Revit a relative or
            ' server path is resolved to an absolute one.
            Return GetPath()
        End Function
    End Class

    Public NotInheritable Class ExternalFileUtils
        Private Sub New()
        End Sub
        ''' <summary>The ids of the link types (the elements that refer to outside files).</summary>
        Public Shared Function GetAllExternalFileReferences(doc As Document) As ICollection(Of ElementId)
            ' Only link types count here, so keynote tables, assembly code tables and decals are
            ' never returned, unlike in Revit.
            Return doc.Elements.Values.OfType(Of LinkType)().Select(Function(e) e.Id).ToList()
        End Function
        Public Shared Function GetExternalFileReference(doc As Document, elementId As ElementId) As ExternalFileReference
            Dim t = TryCast(doc.GetElement(elementId), LinkType)
            Return If(t Is Nothing, Nothing, t.GetExternalFileReference())
        End Function
    End Class

    Public Enum WorksetKind
        OtherWorkset = 0
        Other = 0
        UserWorkset = 1
        FamilyWorkset = 2
        StandardWorkset = 3
        ViewWorkset = 4
    End Enum

    Public Class WorksetId
        Public Sub New(id As Integer)
            IntegerValue = id
        End Sub
        Public ReadOnly Property IntegerValue As Integer
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, WorksetId)
            Return o IsNot Nothing AndAlso o.IntegerValue = IntegerValue
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return IntegerValue
        End Function
        Public Overrides Function ToString() As String
            Return IntegerValue.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A workset of a workshared model (kept by the document).</summary>
    Public Class Workset
        Friend Sub New(id As Integer, name As String, kind As WorksetKind)
            Me.Id = New WorksetId(id)
            Me.Name = name
            Me.Kind = kind
        End Sub
        Public ReadOnly Property Id As WorksetId
        Public Property Name As String
        Public ReadOnly Property Kind As WorksetKind
        ''' <summary>
        ''' Owner is always empty here. UniqueId is a new GUID for each Workset object built, so it
        ''' is not stable across loads. Revit gives the owning user's name and a lasting id.
        ''' </summary>
        Public ReadOnly Property Owner As String = ""
        Public ReadOnly Property UniqueId As Guid = Guid.NewGuid()
    End Class

    Public Class FilteredWorksetCollector
        Implements IEnumerable(Of Workset)
        Private ReadOnly mDoc As Document
        Private mKind As WorksetKind?
        Public Sub New(document As Document)
            mDoc = document
        End Sub
        Public Function OfKind(kind As WorksetKind) As FilteredWorksetCollector
            mKind = kind
            Return Me
        End Function
        Public Function GetEnumerator() As IEnumerator(Of Workset) Implements IEnumerable(Of Workset).GetEnumerator
            Return mDoc.Worksets.Where(Function(w) Not mKind.HasValue OrElse w.Kind = mKind.Value).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Enum CheckoutStatus
        OwnedByCurrentUser = 0
        OwnedByOtherUser = 1
        NotOwned = 2
    End Enum

    Public Class WorksharingTooltipInfo
        Friend Sub New()
        End Sub
        Public Property Creator As String = ""
        Public Property Owner As String = ""
        Public Property LastChangedBy As String = ""
    End Class

    Public NotInheritable Class WorksharingUtils
        Private Sub New()
        End Sub
        ''' <summary>Who made, owns and last changed the element (kept in the element's "Creator", "Owner", "LastChangedBy" values when given).</summary>
        Public Shared Function GetWorksharingTooltipInfo(document As Document, elementId As ElementId) As WorksharingTooltipInfo
            Dim info As New WorksharingTooltipInfo
            Dim el = document.GetElement(elementId)
            If el IsNot Nothing Then
                info.Creator = Element.TextOf(el.LookupParameter("Creator"))
                info.Owner = Element.TextOf(el.LookupParameter("Owner"))
                info.LastChangedBy = Element.TextOf(el.LookupParameter("LastChangedBy"))
            End If
            Return info
        End Function
        ''' <summary>Takes the elements for the current user: gives back those now owned by the user.</summary>
        Public Shared Function CheckoutElements(document As Document, elementsToCheckout As ICollection(Of ElementId)) As ICollection(Of ElementId)
            ' No ownership changes here: the ids not owned by another user are simply returned.
            ' Revit takes ownership of them for the current user.
            Return elementsToCheckout.Where(Function(i) GetCheckoutStatus(document, i) <> CheckoutStatus.OwnedByOtherUser).ToList()
        End Function
        Public Shared Function GetCheckoutStatus(document As Document, elementId As ElementId) As CheckoutStatus
            Dim owner = GetWorksharingTooltipInfo(document, elementId).Owner
            If owner = "" Then Return CheckoutStatus.NotOwned
            Return If(owner = document.Application.Username, CheckoutStatus.OwnedByCurrentUser, CheckoutStatus.OwnedByOtherUser)
        End Function
    End Class

End Namespace
