' Stand-in for the host API's elements (Autodesk.Revit.DB): Element and its parameters, location and
' bounding box, and the element classes the model holds. Every change goes through the document's
' open transaction (see DB.Document.vb), which can roll it back.
Imports Autodesk.Revit.DB.ExtensibleStorage

Namespace Autodesk.Revit.DB

    Public Enum StorageType
        None = 0
        [Integer] = 1
        [Double] = 2
        [String] = 3
        ElementId = 4
    End Enum

    Public Class Definition
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
        ''' <summary>The spec (Nothing: taken from the parameter's storage), group and GUID (a shared parameter's) of the definition.</summary>
        Friend mDataType As ForgeTypeId
        Friend mGroup As BuiltInParameterGroup = BuiltInParameterGroup.INVALID
        Friend mGuid As Guid
        Public Function GetDataType() As ForgeTypeId
            Return If(mDataType, New ForgeTypeId(""))
        End Function
        Public ReadOnly Property ParameterGroup As BuiltInParameterGroup
            Get
                Return mGroup
            End Get
        End Property
    End Class

    Public Class InternalDefinition
        Inherits Definition
        Friend Sub New(name As String, bip As BuiltInParameter)
            MyBase.New(name)
            BuiltInParameter = bip
        End Sub
        Public ReadOnly Property BuiltInParameter As BuiltInParameter
    End Class

    ''' <summary>A value of an element: built-in ones are found by their BuiltInParameter, the others by name.</summary>
    Public Class Parameter
        Friend mValue As Object

        Friend Sub New(element As Element, name As String, bip As BuiltInParameter, storage As StorageType, value As Object, isReadOnly As Boolean)
            Me.Element = element
            Definition = New InternalDefinition(name, bip)
            Definition.mDataType = If(storage = StorageType.String, SpecTypeId.String.Text, If(storage = StorageType.Integer, SpecTypeId.Int.Integer, If(storage = StorageType.Double, SpecTypeId.Number, Nothing)))
            StorageType = storage
            mValue = value
            Me.IsReadOnly = isReadOnly
        End Sub

        Public ReadOnly Property Element As Element
        Public ReadOnly Property Definition As Definition
        Public ReadOnly Property StorageType As StorageType
        Public ReadOnly Property IsReadOnly As Boolean
        Public Property IsShared As Boolean
        ''' <summary>A shared parameter's GUID (see Definition).</summary>
        Public ReadOnly Property GUID As Guid
            Get
                If Not IsShared Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is not shared.")
                Return Definition.mGuid
            End Get
        End Property
        ''' <summary>
        ''' UserModifiable is always True in this stub, while Revit gives False for parameters the
        ''' user cannot edit, such as ones driven by a formula.
        ''' </summary>
        Public ReadOnly Property UserModifiable As Boolean = True
        Public ReadOnly Property HasValue As Boolean
            Get
                Return mValue IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Id As ElementId
            Get
                Dim bip = DirectCast(Definition, InternalDefinition).BuiltInParameter
                If bip = BuiltInParameter.INVALID AndAlso IsShared Then ' a shared parameter's id is its SharedParameterElement's
                    Dim spe = Element.Document.Elements.Values.OfType(Of SharedParameterElement)().FirstOrDefault(Function(e) e.mGuid = Definition.mGuid)
                    If spe IsNot Nothing Then Return spe.Id
                End If
                Return If(bip <> BuiltInParameter.INVALID, New ElementId(bip), ElementId.InvalidElementId)
            End Get
        End Property

        Public Function AsString() As String
            Return If(StorageType = StorageType.String, CStr(mValue), Nothing)
        End Function
        Public Function AsInteger() As Integer
            Return If(StorageType = StorageType.Integer AndAlso mValue IsNot Nothing, CInt(mValue), 0)
        End Function
        Public Function AsDouble() As Double
            Return If(StorageType = StorageType.Double AndAlso mValue IsNot Nothing, CDbl(mValue), 0.0)
        End Function
        Public Function AsElementId() As ElementId
            Return If(StorageType = StorageType.ElementId AndAlso mValue IsNot Nothing, DirectCast(mValue, ElementId), ElementId.InvalidElementId)
        End Function
        ''' <summary>The unit of a number value: lengths in feet (the internal unit); other storage has none.</summary>
        Public Function GetUnitTypeId() As ForgeTypeId
            ' Every Double parameter gives feet here, whatever its spec (angles and areas too),
            ' while Revit gives the parameter's own display unit.
            If StorageType <> StorageType.Double Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter has no unit.")
            Return UnitTypeId.Feet
        End Function
        ''' <summary>The value as shown to the user: numbers plainly, element ids as the element's name.</summary>
        Public Function AsValueString() As String
            If mValue Is Nothing Then Return Nothing
            Select Case StorageType
                ' A number comes out plainly in internal units and the current culture, while
                ' Revit's AsValueString formats it with the project's units and unit symbols.
                Case StorageType.Double : Return CDbl(mValue).ToString("0.###", Globalization.CultureInfo.CurrentCulture)
                Case StorageType.ElementId
                    Dim el = Element.Document.GetElement(DirectCast(mValue, ElementId))
                    Return If(el Is Nothing, "", el.Name)
                Case Else : Return CStr(mValue)
            End Select
        End Function

        Private Function SetValue(storage As StorageType, value As Object) As Boolean
            If IsReadOnly Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is read-only.")
            If storage <> StorageType Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The parameter's storage type is " & StorageType.ToString() & ".")
            Element.Document.Touch(Element)
            mValue = value
            If DirectCast(Definition, InternalDefinition).BuiltInParameter = BuiltInParameter.DATUM_TEXT Then Element.mName = CStr(value) ' a datum's (scope box's) name
            Return True
        End Function
        Public Function [Set](value As String) As Boolean
            Return SetValue(StorageType.String, value)
        End Function
        Public Function [Set](value As Integer) As Boolean
            If StorageType = StorageType.Double Then Return SetValue(StorageType.Double, CDbl(value))
            Return SetValue(StorageType.Integer, value)
        End Function
        Public Function [Set](value As Double) As Boolean
            Return SetValue(StorageType.Double, value)
        End Function
        Public Function [Set](value As ElementId) As Boolean
            Return SetValue(StorageType.ElementId, value)
        End Function
    End Class

    Public Class ParameterSet
        Inherits ItemSet(Of Parameter)
        Friend Sub New(items As IEnumerable(Of Parameter))
            MyBase.New(items)
        End Sub
        Public Shadows Function GetEnumerator() As ParameterSetIterator
            Return New ParameterSetIterator(mItems)
        End Function
        Public Function ForwardIterator() As ParameterSetIterator
            Return New ParameterSetIterator(mItems)
        End Function
    End Class

    ''' <summary>Walks a ParameterSet: MoveNext, then Current.</summary>
    Public Class ParameterSetIterator
        Inherits ItemSetIterator(Of Parameter)
        Friend Sub New(items As List(Of Parameter))
            MyBase.New(items)
        End Sub
    End Class

    Public MustInherit Class Location
        ''' <summary>The element the location belongs to (set when the element is put into a document).</summary>
        Friend Owner As Element
        Public Overridable Function Move(translation As XYZ) As Boolean
            Return False
        End Function
    End Class

    Public Class LocationPoint
        Inherits Location
        Private mPoint As XYZ
        Private mRotation As Double
        Friend Sub New(point As XYZ, rotation As Double)
            mPoint = point : mRotation = rotation
        End Sub
        Public Property Point As XYZ
            Get
                Return mPoint
            End Get
            Set(value As XYZ)
                If Owner IsNot Nothing Then Owner.Document.Touch(Owner)
                mPoint = value
            End Set
        End Property
        Public ReadOnly Property Rotation As Double
            Get
                Return mRotation
            End Get
        End Property
        Public Overrides Function Move(translation As XYZ) As Boolean
            Point = mPoint.Add(translation)
            If Owner IsNot Nothing Then Owner.MoveBox(translation)
            Return True
        End Function
    End Class

    ''' <summary>What a transaction keeps of an element to put it back on roll-back.</summary>
    Friend Class ElementState
        Friend Shell As Element
        Friend Params As List(Of Parameter)
        Friend ParamValues As List(Of Object)
        Friend LocationShell As Object
        Friend Entities As Dictionary(Of Guid, Dictionary(Of String, Object))
    End Class

    Public Class Element
        Friend mDoc As Document
        Friend mId As ElementId = ElementId.InvalidElementId
        Friend mUniqueId As String = Guid.NewGuid().ToString()
        Friend mName As String = ""
        Friend mCategory As BuiltInCategory = BuiltInCategory.INVALID
        Friend mTypeId As ElementId = ElementId.InvalidElementId
        Friend mLevelId As ElementId = ElementId.InvalidElementId
        Friend mOwnerViewId As ElementId = ElementId.InvalidElementId
        Friend mLocation As Location
        Friend mBox As BoundingBoxXYZ
        Friend mParams As New List(Of Parameter)
        ''' <summary>Extensible-storage values: schema GUID to field name to value.</summary>
        Friend mEntities As New Dictionary(Of Guid, Dictionary(Of String, Object))

        Friend Sub New()
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return mDoc
            End Get
        End Property
        Public ReadOnly Property Id As ElementId
            Get
                Return mId
            End Get
        End Property
        Public ReadOnly Property UniqueId As String
            Get
                Return mUniqueId
            End Get
        End Property
        Public ReadOnly Property IsValidObject As Boolean
            Get
                Return mDoc IsNot Nothing AndAlso mDoc.GetElement(mId) Is Me
            End Get
        End Property

        Public Overridable Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mDoc.Touch(Me)
                mName = value
            End Set
        End Property

        Public Overridable ReadOnly Property Category As Category
            Get
                If mCategory = BuiltInCategory.INVALID Then Return Nothing
                Return mDoc.GetCategory(mCategory)
            End Get
        End Property

        Public ReadOnly Property LevelId As ElementId
            Get
                Return mLevelId
            End Get
        End Property
        Public ReadOnly Property OwnerViewId As ElementId
            Get
                Return mOwnerViewId
            End Get
        End Property
        Public ReadOnly Property ViewSpecific As Boolean
            Get
                Return mOwnerViewId <> ElementId.InvalidElementId
            End Get
        End Property
        Public ReadOnly Property Location As Location
            Get
                Return mLocation
            End Get
        End Property

        Public Function GetTypeId() As ElementId
            Return mTypeId
        End Function
        Friend mPinned As Boolean
        Public Property Pinned As Boolean
            Get
                Return mPinned
            End Get
            Set(value As Boolean)
                mDoc.Touch(Me)
                mPinned = value
            End Set
        End Property
        ''' <summary>The types the element may change to: the types of its category (and class of its type).</summary>
        Public Function GetValidTypes() As ICollection(Of ElementId)
            Dim own = mDoc.GetElement(mTypeId)
            Return mDoc.Elements.Values.OfType(Of ElementType)().Where(Function(t) t.mCategory = mCategory AndAlso (own Is Nothing OrElse t.GetType() Is own.GetType())).Select(Function(t) t.Id).ToList()
        End Function
        ''' <summary>The element's geometry: its box as one solid (empty when it has no box).</summary>
        Public ReadOnly Property Geometry(options As Options) As GeometryElement
            Get
                ' The options are ignored and the geometry is only the bounding box as one solid,
                ' while Revit returns the element's real geometry as shaped by the options' detail
                ' level and view.
                Dim g As New GeometryElement
                If mBox IsNot Nothing Then g.mObjects.Add(New Solid(mBox) With {.mElement = Me, .mBox = mBox.Copy()})
                Return g
            End Get
        End Property
        ''' <summary>The face of the element's box that the reference names (Nothing for none).</summary>
        Public Function GetGeometryObjectFromReference(reference As Reference) As GeometryObject
            If mBox Is Nothing OrElse reference.FaceIndex < 0 Then Return Nothing
            Return PlanarFace.OfBox(Me, mBox, reference.FaceIndex)
        End Function
        Public Function ChangeTypeId(typeId As ElementId) As ElementId
            mDoc.Touch(Me)
            mTypeId = typeId
            Return Id
        End Function

        ''' <summary>The element's box in model coordinates (the same in every view here); Nothing when it has none.</summary>
        Public ReadOnly Property BoundingBox(view As View) As BoundingBoxXYZ
            Get
                ' The view is ignored, so every view gets the same model box, while Revit gives
                ' the box as seen in that view and can give Nothing when the element is not
                ' visible there.
                Return If(mBox Is Nothing, Nothing, mBox.Copy())
            End Get
        End Property

        Public ReadOnly Property Parameter(parameterId As BuiltInParameter) As Parameter
            Get
                BindParameters()
                Return mParams.FirstOrDefault(Function(p) DirectCast(p.Definition, InternalDefinition).BuiltInParameter = parameterId AndAlso parameterId <> BuiltInParameter.INVALID)
            End Get
        End Property

        Public Function LookupParameter(name As String) As Parameter
            BindParameters()
            Return mParams.FirstOrDefault(Function(p) p.Definition.Name = name)
        End Function

        Public Function GetParameters(name As String) As IList(Of Parameter)
            BindParameters()
            Return mParams.Where(Function(p) p.Definition.Name = name).ToList()
        End Function

        Public ReadOnly Property Parameters As ParameterSet
            Get
                BindParameters()
                Return New ParameterSet(mParams)
            End Get
        End Property

        ''' <summary>
        ''' A copy of the element (values, place, box) added to the document as a new element; into another document
        ''' it takes that document's type of the same class, family and name, or a copy of its own type.
        ''' </summary>
        Friend Function CopyInto(document As Document) As Element
            Dim c = DirectCast(MemberwiseClone(), Element)
            c.mUniqueId = Guid.NewGuid().ToString()
            Dim t = If(document Is mDoc, Nothing, TryCast(mDoc.GetElement(mTypeId), ElementType))
            If t IsNot Nothing Then c.mTypeId = If(document.Elements.Values.OfType(Of ElementType)().FirstOrDefault(Function(e) e.GetType() Is t.GetType() AndAlso e.mFamilyName = t.mFamilyName AndAlso e.mName = t.mName), t.CopyInto(document)).Id
            c.mParams = New List(Of Parameter)
            If mLocation IsNot Nothing Then c.mLocation = DirectCast(ModelState.ShallowCopy(mLocation), Location)
            If mBox IsNot Nothing Then c.mBox = mBox.Copy()
            c.mEntities = mEntities.ToDictionary(Function(kv) kv.Key, Function(kv) New Dictionary(Of String, Object)(kv.Value))
            document.AddElement(c)
            For Each p In mParams
                Dim cp = c.AddParameter(p.Definition.Name, DirectCast(p.Definition, InternalDefinition).BuiltInParameter, p.StorageType, p.mValue, p.IsReadOnly)
                cp.IsShared = p.IsShared
                cp.Definition.mGuid = p.Definition.mGuid
            Next
            Return c
        End Function

        ''' <summary>Adds a parameter while the model is built (model file, creation calls).</summary>
        Friend Function AddParameter(name As String, bip As BuiltInParameter, storage As StorageType, value As Object, isReadOnly As Boolean) As Parameter
            Dim p As New Parameter(Me, name, bip, storage, value, isReadOnly)
            mParams.Add(p)
            Return p
        End Function
        ''' <summary>The String value of the parameter ("" when there is none).</summary>
        Friend Shared Function TextOf(p As Parameter) As String
            Return If(p Is Nothing, "", p.AsString())
        End Function
        ''' <summary>Sets a String value, adding the parameter (this name, this built-in one) when the element has none.</summary>
        Friend Sub SetOrAddText(p As Parameter, name As String, bip As BuiltInParameter, value As String)
            If p Is Nothing Then
                mDoc.Touch(Me)
                AddParameter(name, bip, StorageType.String, value, False)
            Else
                p.Set(value)
            End If
        End Sub

        Public Function GetEntity(schema As Schema) As Entity
            Dim values As Dictionary(Of String, Object) = Nothing
            If schema Is Nothing OrElse Not mEntities.TryGetValue(schema.GUID, values) Then Return New Entity()
            Return New Entity(schema, values)
        End Function

        Public Sub SetEntity(entity As Entity)
            mDoc.Touch(Me)
            mEntities(entity.Schema.GUID) = New Dictionary(Of String, Object)(entity.Values)
        End Sub
        Public Function DeleteEntity(schema As Schema) As Boolean
            mDoc.Touch(Me)
            Return mEntities.Remove(schema.GUID)
        End Function

        ''' <summary>Moves the element's box (when it has one) by the translation.</summary>
        Friend Sub MoveBox(translation As XYZ)
            If mBox IsNot Nothing Then mBox = New BoundingBoxXYZ With {.Min = mBox.Min + translation, .Max = mBox.Max + translation}
        End Sub

        ''' <summary>Class-specific values read from and written to the model file (see ModelFile.vb).</summary>
        Friend Overridable Sub ReadXml(x As Xml.Linq.XElement)
        End Sub
        Friend Overridable Sub WriteXml(x As Xml.Linq.XElement)
        End Sub

        Friend Overridable Function Capture() As ElementState
            Dim s As New ElementState
            s.Shell = DirectCast(MemberwiseClone(), Element)
            s.Params = New List(Of Parameter)(mParams)
            s.ParamValues = mParams.Select(Function(p) p.mValue).ToList()
            If mLocation IsNot Nothing Then s.LocationShell = ModelState.ShallowCopy(mLocation)
            s.Entities = mEntities.ToDictionary(Function(kv) kv.Key, Function(kv) New Dictionary(Of String, Object)(kv.Value))
            Return s
        End Function

        Friend Overridable Sub Restore(s As ElementState)
            ModelState.CopyFields(s.Shell, Me)
            mParams = New List(Of Parameter)(s.Params)
            For i = 0 To s.Params.Count - 1
                s.Params(i).mValue = s.ParamValues(i)
            Next
            If mLocation IsNot Nothing AndAlso s.LocationShell IsNot Nothing Then ModelState.CopyFields(s.LocationShell, mLocation)
            mEntities = s.Entities.ToDictionary(Function(kv) kv.Key, Function(kv) New Dictionary(Of String, Object)(kv.Value))
        End Sub
    End Class

    Public Class ElementType
        Inherits Element
        Friend mFamilyName As String = ""
        Friend Sub New()
        End Sub
        Public ReadOnly Property FamilyName As String
            Get
                Return mFamilyName
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mFamilyName = If(CStr(x.Attribute("family")), "")
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            If mFamilyName <> "" Then x.SetAttributeValue("family", mFamilyName)
        End Sub
    End Class

    Public Class FamilySymbol
        Inherits ElementType
        Friend Sub New()
        End Sub
        ''' <summary>The family of the symbol: the Family element of that name (made when the model has none).</summary>
        Public ReadOnly Property Family As Family
            Get
                Dim f = mDoc.Elements.Values.OfType(Of Family)().FirstOrDefault(Function(e) e.mName = mFamilyName)
                ' When the document holds no Family of that name, this stub returns a new Family
                ' that is never added to the document and keeps an invalid id, while in Revit a
                ' symbol's family always exists in its document.
                Return If(f, New Family() With {.mDoc = mDoc, .mName = mFamilyName, .mCategory = mCategory})
            End Get
        End Property
        ''' <summary>
        ''' IsActive is always True and Activate does nothing in this stub, while in Revit an
        ''' inactive symbol must be activated before instances can be placed with it.
        ''' </summary>
        Public ReadOnly Property IsActive As Boolean = True
        Public Sub Activate()
        End Sub
    End Class

    Public Class Family
        Inherits Element
        Friend Sub New()
        End Sub
        Public ReadOnly Property FamilyCategory As Category
            Get
                Return Category
            End Get
        End Property
        Public ReadOnly Property IsInPlace As Boolean
        Public Function GetFamilySymbolIds() As ISet(Of ElementId)
            Return New HashSet(Of ElementId)(mDoc.Elements.Values.OfType(Of FamilySymbol)().Where(Function(s) s.mFamilyName = mName).Select(Function(s) s.Id))
        End Function
    End Class

    Public Class FamilyInstance
        Inherits Instance
        Friend mHostId As ElementId = ElementId.InvalidElementId
        Friend Sub New()
        End Sub
        Public ReadOnly Property Symbol As FamilySymbol
            Get
                Return TryCast(mDoc.GetElement(mTypeId), FamilySymbol)
            End Get
        End Property
        Public ReadOnly Property Host As Element
            Get
                Return mDoc.GetElement(mHostId)
            End Get
        End Property
        ''' <summary>The MEP side of the instance (its circuits).</summary>
        Public ReadOnly Property MEPModel As MEPModel
            Get
                Return New MEPModel(Me)
            End Get
        End Property
        Private Function Point() As XYZ
            Dim lp = TryCast(mLocation, LocationPoint)
            Return If(lp Is Nothing, Nothing, lp.Point)
        End Function
        ''' <summary>The room that holds the instance's point.</summary>
        Public ReadOnly Property Room As Autodesk.Revit.DB.Architecture.Room
            Get
                Dim p = Point()
                Return If(p Is Nothing, Nothing, mDoc.GetRoomAtPoint(p))
            End Get
        End Property
        Public ReadOnly Property Space As Autodesk.Revit.DB.Mechanical.Space
            Get
                Dim p = Point()
                Return If(p Is Nothing, Nothing, mDoc.GetSpaceAtPoint(p))
            End Get
        End Property
        Public ReadOnly Property FacingOrientation As XYZ
            Get
                Return Transform.CreateRotation(XYZ.BasisZ, Rotation()).OfVector(XYZ.BasisY)
            End Get
        End Property
        Public ReadOnly Property HandOrientation As XYZ
            Get
                Return Transform.CreateRotation(XYZ.BasisZ, Rotation()).OfVector(XYZ.BasisX)
            End Get
        End Property
        Private Function Rotation() As Double
            Dim lp = TryCast(mLocation, LocationPoint)
            Return If(lp Is Nothing, 0, lp.Rotation)
        End Function
        ''' <summary>
        ''' Mirrored, FacingFlipped, CanFlipFacing and CanFlipWorkPlane are never set, so they are
        ''' always False here, while Revit reports the instance's actual state.
        ''' </summary>
        Public ReadOnly Property Mirrored As Boolean
        Public ReadOnly Property FacingFlipped As Boolean
        Public ReadOnly Property CanFlipFacing As Boolean
        Public ReadOnly Property CanFlipWorkPlane As Boolean
        Public Property IsWorkPlaneFlipped As Boolean
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mHostId = ModelFile.ParseId(CStr(x.Attribute("host")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            If mHostId <> ElementId.InvalidElementId Then x.SetAttributeValue("host", mHostId.ToString())
        End Sub
    End Class

    Public Class ProjectInfo
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>The Author parameter (PROJECT_AUTHOR).</summary>
        Public Property Author As String
            Get
                Return TextOf(Parameter(BuiltInParameter.PROJECT_AUTHOR))
            End Get
            Set(value As String)
                SetOrAddText(Parameter(BuiltInParameter.PROJECT_AUTHOR), "Author", BuiltInParameter.PROJECT_AUTHOR, value)
            End Set
        End Property
    End Class

    Public Class Level
        Inherits Element
        Friend mElevation As Double
        Friend Sub New()
        End Sub
        Public ReadOnly Property Elevation As Double
            Get
                Return mElevation
            End Get
        End Property
        ''' <summary>The elevation from the project base point (the same as Elevation here).</summary>
        Public ReadOnly Property ProjectElevation As Double
            Get
                Return mElevation
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mElevation = ModelFile.ParseDouble(CStr(x.Attribute("elevation")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("elevation", ModelFile.FormatDouble(mElevation))
        End Sub
    End Class

    Public Class Wall
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property WallType As WallType
            Get
                Return TryCast(mDoc.GetElement(mTypeId), WallType)
            End Get
            Set(value As WallType)
                ChangeTypeId(value.Id)
            End Set
        End Property
        ''' <summary>The wall's thickness: its "Width" value, else the type's.</summary>
        Public ReadOnly Property Width As Double
            Get
                Dim p = If(LookupParameter("Width"), If(WallType Is Nothing, Nothing, WallType.LookupParameter("Width")))
                Return If(p Is Nothing, 0, p.AsDouble())
            End Get
        End Property
    End Class

    ''' <summary>The accessor names of Element's indexed properties, as C#-style callers write them.</summary>
    <Runtime.CompilerServices.Extension>
    Public Module ElementAccessors
        <Runtime.CompilerServices.Extension>
        Public Function get_BoundingBox(element As Element, view As View) As BoundingBoxXYZ
            Return element.BoundingBox(view)
        End Function
        <Runtime.CompilerServices.Extension>
        Public Function get_Geometry(element As Element, options As Options) As GeometryElement
            Return element.Geometry(options)
        End Function
    End Module

End Namespace
