' Stand-in for the host API's Autodesk.Revit.DB basics: ids, points and boxes, categories, built-in
' enums, element and document sets, model paths.
Namespace Autodesk.Revit.DB

    Public Class ElementId
        Implements IEquatable(Of ElementId), IComparable(Of ElementId)

        Public Sub New(id As Long)
            Value = id
        End Sub
        Public Sub New(id As Integer)
            Value = id
        End Sub
        Public Sub New(id As BuiltInCategory)
            Value = CLng(id)
        End Sub
        Public Sub New(id As BuiltInParameter)
            Value = CLng(id)
        End Sub

        Public ReadOnly Property Value As Long
        Public ReadOnly Property IntegerValue As Integer
            Get
                Return CInt(Value)
            End Get
        End Property
        Public Shared ReadOnly Property InvalidElementId As New ElementId(-1L)

        Public Overrides Function Equals(obj As Object) As Boolean
            Return Equals(TryCast(obj, ElementId))
        End Function
        Public Overloads Function Equals(other As ElementId) As Boolean Implements IEquatable(Of ElementId).Equals
            Return other IsNot Nothing AndAlso other.Value = Value
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Value.GetHashCode()
        End Function
        Public Function Compare(other As ElementId) As Integer
            Return Value.CompareTo(other.Value)
        End Function
        Private Function CompareTo(other As ElementId) As Integer Implements IComparable(Of ElementId).CompareTo
            Return Compare(other)
        End Function
        Public Overrides Function ToString() As String
            Return Value.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
        Public Shared Operator =(a As ElementId, b As ElementId) As Boolean
            If a Is Nothing Then Return b Is Nothing
            Return a.Equals(b)
        End Operator
        Public Shared Operator <>(a As ElementId, b As ElementId) As Boolean
            Return Not a = b
        End Operator
    End Class

    ''' <summary>A point or vector (internal units: feet).</summary>
    Public Class XYZ
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Shared ReadOnly Property Zero As New XYZ(0, 0, 0)
        Public Shared ReadOnly Property BasisX As New XYZ(1, 0, 0)
        Public Shared ReadOnly Property BasisY As New XYZ(0, 1, 0)
        Public Shared ReadOnly Property BasisZ As New XYZ(0, 0, 1)

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return X
                    Case 1 : Return Y
                    Case 2 : Return Z
                End Select
                Throw New ArgumentOutOfRangeException(NameOf(index))
            End Get
        End Property

        Public Function Add(p As XYZ) As XYZ
            Return New XYZ(X + p.X, Y + p.Y, Z + p.Z)
        End Function
        Public Function Subtract(p As XYZ) As XYZ
            Return New XYZ(X - p.X, Y - p.Y, Z - p.Z)
        End Function
        Public Function Multiply(f As Double) As XYZ
            Return New XYZ(X * f, Y * f, Z * f)
        End Function
        Public Function DistanceTo(p As XYZ) As Double
            Return Subtract(p).GetLength()
        End Function
        Public Function GetLength() As Double
            Return Math.Sqrt(X * X + Y * Y + Z * Z)
        End Function
        Public Function IsAlmostEqualTo(p As XYZ) As Boolean
            Return DistanceTo(p) < 0.000000001
        End Function
        Public Function IsAlmostEqualTo(p As XYZ, tolerance As Double) As Boolean
            Return DistanceTo(p) < tolerance
        End Function
        ''' <summary>The angle to the other vector, 0 to pi.</summary>
        Public Function AngleTo(p As XYZ) As Double
            Return Math.Acos(Math.Max(-1, Math.Min(1, Normalize().DotProduct(p.Normalize()))))
        End Function
        Public Function Normalize() As XYZ
            Dim l = GetLength()
            Return If(l = 0, Me, New XYZ(X / l, Y / l, Z / l))
        End Function
        Public Function DotProduct(p As XYZ) As Double
            Return X * p.X + Y * p.Y + Z * p.Z
        End Function
        Public Function CrossProduct(p As XYZ) As XYZ
            Return New XYZ(Y * p.Z - Z * p.Y, Z * p.X - X * p.Z, X * p.Y - Y * p.X)
        End Function
        Public Function Divide(f As Double) As XYZ
            Return New XYZ(X / f, Y / f, Z / f)
        End Function
        Public Function Negate() As XYZ
            Return New XYZ(-X, -Y, -Z)
        End Function
        Public Shared Operator /(a As XYZ, f As Double) As XYZ
            Return a.Divide(f)
        End Operator
        Public Shared Operator -(a As XYZ) As XYZ
            Return a.Negate()
        End Operator
        Public Shared Operator *(f As Double, a As XYZ) As XYZ
            Return a.Multiply(f)
        End Operator
        Public Shared Operator +(a As XYZ, b As XYZ) As XYZ
            Return a.Add(b)
        End Operator
        Public Shared Operator -(a As XYZ, b As XYZ) As XYZ
            Return a.Subtract(b)
        End Operator
        Public Shared Operator *(a As XYZ, f As Double) As XYZ
            Return a.Multiply(f)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0:0.000000000}, {1:0.000000000}, {2:0.000000000})", X, Y, Z)
        End Function
    End Class

    Public Class BoundingBoxXYZ
        Public Property Min As XYZ = XYZ.Zero
        Public Property Max As XYZ = XYZ.Zero
        Public Property Enabled As Boolean = True
        ''' <summary>Places the box (Min and Max are in its own coordinates).</summary>
        Public Property Transform As Transform = Transform.Identity
        Friend Function Copy() As BoundingBoxXYZ
            Return New BoundingBoxXYZ With {.Min = Min, .Max = Max, .Enabled = Enabled, .Transform = New Transform(Transform)}
        End Function
        ''' <summary>The box's outline in plan at height z: four lines, round from Min.</summary>
        Friend Function PlanOutline(z As Double) As List(Of Curve)
            Dim c = {New XYZ(Min.X, Min.Y, z), New XYZ(Max.X, Min.Y, z), New XYZ(Max.X, Max.Y, z), New XYZ(Min.X, Max.Y, z)}
            Return Enumerable.Range(0, 4).Select(Function(i) CType(New Line(c(i), c((i + 1) Mod 4)), Curve)).ToList()
        End Function
    End Class

    ''' <summary>Built-in categories (numbers of the stand-in's own; callers that cast numbers get them added).</summary>
    Public Enum BuiltInCategory As Integer
        INVALID = -1
        OST_ProjectInformation = -5000001
        OST_Levels = -2000240 ' Project Setup lists levels by this number
        OST_Views = -5000003
        OST_Sheets = -2003100 ' Project Setup lists sheets by this number
        OST_Walls = -2000011 ' the Parameter Transformer's ray cast knows walls, floors and ceilings by these numbers
        OST_Rooms = -5000006
        OST_GenericModel = -5000007
        OST_ElectricalFixtures = -5000008
        OST_LightingFixtures = -2001120 ' MultiTag knows lighting fixtures by this number
        OST_MechanicalEquipment = -5000010
        OST_RvtLinks = -5000011
        OST_VolumeOfInterest = -5000012
        OST_Topography = -5000013
        OST_Grids = -5000014
        OST_Materials = -5000015
        OST_MEPSpaces = -5000016
        OST_TitleBlocks = -5000017
        OST_ElectricalCircuit = -5000018
        OST_Viewports = -5000019
        OST_TextNotes = -5000020
        OST_Floors = -2000032
        OST_Ceilings = -2000038
        OST_Doors = -5000023
        OST_Windows = -5000024
        OST_ElectricalEquipment = -5000025
        OST_Conduit = -5000026
        OST_Wire = -5000027
        OST_DuctCurves = -2008000 ' Display Clashes knows ducts and structural framing by these numbers
        OST_StructuralFraming = -2001320
        OST_PipeCurves = -5000029
        OST_PlaceHolderDucts = -5000130
        OST_PlaceHolderPipes = -5000131
        OST_CableTray = -5000132
        OST_StairsRailing = -5000133
        OST_Lines = -5000030
        OST_ImportObjectStyles = -5000031
        OST_RoomTags = -5000032
        OST_MEPSpaceTags = -5000033
        OST_ElectricalFixtureTags = -5000034
        OST_ElectricalLoadClassifications = -5000190
        OST_LightingFixtureTags = -5000035
        OST_MechanicalEquipmentTags = -5000036
        OST_SwitchSystem = -5000037
        OST_DuctTerminal = -5000101
        OST_DuctAccessory = -5000102
        OST_PanelScheduleGraphics = -5000103
        OST_ScheduleGraphics = -5000104
        OST_GenericAnnotation = -5000105
        OST_RasterImages = -5000106
        OST_DetailComponents = -5000701 ' filled regions and detail items (DraftXL)
        OST_Elev = -5001201 ' Project Setup
        OST_MatchLine = -5001202
        OST_Phases = -5001203
        OST_ProjectBasePoint = -5001204
        OST_Schedules = -5001205
        OST_Sections = -5001206
        OST_SharedBasePoint = -5001207
        OST_Site = -5001208
        OST_Viewers = -5001209
        OST_ViewportBorders = -5001210
        OST_LightingDevices = -5115001 ' ParameterXfmr
        OST_PlumbingFixtures = -5115002
        OST_ConduitRun = -5115003
        OST_Reveals = -5115004
        OST_SWallRectOpening = -5115005
        OST_ArcWallRectOpening = -5115006
        OST_ElecDistributionSys = -5115007
        OST_DuctSystem = -5115008
        OST_PipingSystem = -5115009
        OST_CableTrayFitting = -5000900 ' ParameterXfmr
        OST_ConduitFitting = -5000901
        OST_DuctFitting = -5000902
        OST_FlexDuctCurves = -5000903
        OST_FlexPipeCurves = -5000904
        OST_PipeFitting = -5000905
        OST_RevisionClouds = -5000906
    End Enum

    ''' <summary>Built-in parameters (numbers of the stand-in's own; callers that cast numbers get them added).</summary>
    Public Enum BuiltInParameter As Integer
        INVALID = -1
        ALL_MODEL_MARK = -5100001
        ALL_MODEL_INSTANCE_COMMENTS = -5100002
        PROJECT_NAME = -5100003
        PROJECT_NUMBER = -5100004
        ROOM_NUMBER = -5100005
        CAMERA_SHOW_CROP_REGION = -5100006
        ELEM_TYPE_PARAM = -5100007
        ELEM_FAMILY_PARAM = -5100008
        ELEM_FAMILY_AND_TYPE_PARAM = -5100009
        ELEM_CATEGORY_PARAM = -5100010
        PHASE_CREATED = -5100011
        RBS_ELEC_CIRCUIT_PATH_OFFSET_PARAM = -5100012
        RBS_ELEC_CIRCUIT_PATH_MODE_PARAM = -5100013
        WALL_BASE_CONSTRAINT = -5100014
        WALL_HEIGHT_TYPE = -5100015
        ROOM_NAME = -5100016
        VIEW_NAME = -5100017
        SHEET_NUMBER = -5100018
        SHEET_NAME = -5100019
        ALL_MODEL_TYPE_MARK = -5100101
        INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM = -5100102
        RBS_ELEC_PANEL_NAME = -5100103
        RBS_ELEC_PANEL_TOTALLOAD_PARAM = -5100104
        FAMILY_CONTENT_PART_TYPE = -5100105
        SHEET_SCHEDULED = -5100106
        RBS_ELEC_CIRCUIT_PANEL_PARAM = -5100107
        RBS_ELEC_CIRCUIT_NUMBER = -5100108
        PROJECT_AUTHOR = -5100109
        TEXT_FONT = -5107001 ' text types (DraftXL)
        TEXT_SIZE = -5107002
        TEXT_WIDTH_SCALE = -5107003
        TEXT_TAB_SIZE = -5107004
        TEXT_BACKGROUND = -5107005
        LEADER_ARROWHEAD = -5107006
        TEXT_STYLE_BOLD = -5107007
        TEXT_STYLE_ITALIC = -5107008
        TEXT_STYLE_UNDERLINE = -5107009
        TEXT_NOTE_KEEP_READABLE = -1006503 ' DraftXL sets it on each new note by this number
        VIEW_PHASE = -1012102 ' Project Setup reads the active view's phase by this number
        BASEPOINT_ANGLETON_PARAM = -5112001 ' Project Setup
        BASEPOINT_EASTWEST_PARAM = -5112002
        BASEPOINT_ELEVATION_PARAM = -5112003
        BASEPOINT_NORTHSOUTH_PARAM = -5112004
        DATUM_TEXT = -5112005
        REVISION_CLOUD_REVISION_DATE = -5112006
        REVISION_CLOUD_REVISION_DESCRIPTION = -5112007
        REVISION_CLOUD_REVISION_ISSUED_BY = -5112008
        REVISION_CLOUD_REVISION_ISSUED_TO = -5112009
        REVISION_CLOUD_REVISION_NUM = -5112010
        ROOM_PHASE = -5112011
        SHOW_SKETCH_PLANE = -5112012
        VIEWER_SHEET_NUMBER = -5112013
        VIEWER_VOLUME_OF_INTEREST_CROP = -5112014
        VIEWPORT_DETAIL_NUMBER = -5112015
        VIEWPORT_SHEET_NUMBER = -5112016
        VIEWPORT_VIEW_NAME = -5112017
        VIEW_ASSOCIATED_PARENT_VIEW_ID = -5112018
        VIEW_DEPENDENCY = -5112019
        VIEW_DESCRIPTION = -5112020
        VIEW_PHASE_FILTER = -5112021
        VIEW_TEMPLATE = -5112022
        WALL_ATTR_ROOM_BOUNDING = -5112023
        ELEM_PARTITION_PARAM = -5116001 ' ParameterXfmr
        SCHEDULES_SUMMARY_TABLE_STYLE = -5116002
        ALL_MODEL_FAMILY_NAME = -5116003
        PROJECT_REVISION_NUM_ON_SHEET = -5116004
        SHEET_CURRENT_REVISION_ISSUED_BY = -5116005
        INSTANCE_REFERENCE_LEVEL_PARAM = -5116006
        SCHEDULE_LEVEL_PARAM = -5116007
        RBS_START_LEVEL_PARAM = -5116008
        FAMILY_BASE_LEVEL_PARAM = -5116009
        FAMILY_TOP_LEVEL_PARAM = -5116010
        VIEW_TEMPLATE_FOR_SCHEDULE = -5116011
        VIEW_UNDERLAY_BOTTOM_ID = -5116012
        RBS_FAMILY_CONTENT_DISTRIBUTION_SYSTEM = -5116013
        RBS_FAMILY_CONTENT_SECONDARY_DISTRIBSYS = -5116014
        RBS_ELEC_LOAD_CLASSIFICATION = -5116015
        MATERIAL_ID_PARAM = -5116016
        RBS_ELEC_CIRCUIT_NAME = -5116017
        RBS_ELEC_CIRCUIT_RATING_PARAM = -5116018
        RBS_ELEC_CIRCUIT_FRAME_PARAM = -5116019
        VIEWPORT_SHEET_NAME = -5116020
        RBS_DUCT_PIPE_SYSTEM_TYPE_PARAM = -5116021
        FILLED_REGION_BACKGROUND_FILL_PATTERN_ID = -5109001 ' ParameterXfmr
        FILLED_REGION_FILL_PATTERN_ID = -5109002
        RBS_ELEC_MAX_POLE_BREAKERS = -5109003
        TEXT_ALWAYS_USE_VIEW_DIRECTION_AS_UP = -5109004
        VIEWER_REFERENCING_SHEET = -5109005
        VIEW_ANALYSIS_DISPLAY_STYLE = -5109006
        VIS_GRAPHICS_ANALYSIS_DISPLAY_STYLE = -5109007
    End Enum

    Public Enum CategoryType
        Invalid = 0
        Model = 1
        Annotation = 2
        Internal = 3
        AnalyticalModel = 4
    End Enum

    Public Class Category
        Friend Sub New(bic As BuiltInCategory, name As String)
            BuiltInCategory = bic
            Me.Name = name
            Id = New ElementId(bic)
        End Sub
        Public ReadOnly Property Id As ElementId
        Public ReadOnly Property Name As String
        Public ReadOnly Property BuiltInCategory As BuiltInCategory
        ''' <summary>The category a subcategory belongs to (Nothing for a main category).</summary>
        Public Property Parent As Category
        Public ReadOnly Property SubCategories As New CategoryNameMap
        Public Property AllowsBoundParameters As Boolean = True
        ''' <summary>A category of tags (its enum name ends in "Tags").</summary>
        Public ReadOnly Property IsTagCategory As Boolean
            Get
                Return BuiltInCategory.ToString().EndsWith("Tags")
            End Get
        End Property
        Public Function GetGraphicsStyle(type As GraphicsStyleType) As GraphicsStyle
            ' This stub builds a new style object on each call, not an element of the document,
            ' whereas in Revit the category's graphics style is an element of the document.
            Return New GraphicsStyle() With {.mName = Name, .mCategory = BuiltInCategory, .GraphicsStyleType = type}
        End Function
        Public ReadOnly Property CategoryType As CategoryType
            Get
                ' In this stub every category not listed here gives Model, including tags, text
                ' notes and generic annotations, which Revit reports as Annotation.
                Select Case BuiltInCategory
                    Case BuiltInCategory.OST_ProjectInformation, BuiltInCategory.OST_Views, BuiltInCategory.OST_Sheets : Return CategoryType.Internal
                    Case BuiltInCategory.OST_Levels : Return CategoryType.Annotation
                End Select
                Return CategoryType.Model
            End Get
        End Property

        ''' <summary>The shown name made from the enum name: OST_ElectricalFixtures gives "Electrical Fixtures"; detail components take Revit's name, "Detail Items".</summary>
        Friend Shared Function ShownName(bic As BuiltInCategory) As String
            If bic = BuiltInCategory.OST_DetailComponents Then Return "Detail Items"
            Dim s = bic.ToString()
            If s.StartsWith("OST_") Then s = s.Substring(4)
            Return Text.RegularExpressions.Regex.Replace(s, "(?<=[a-z])(?=[A-Z])", " ")
        End Function
    End Class

    Public Enum GraphicsStyleType
        Projection = 1
        Cut = 2
    End Enum

    ''' <summary>A category's line style (not kept in the model).</summary>
    Public Class GraphicsStyle
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property GraphicsStyleType As GraphicsStyleType
    End Class

    ''' <summary>Categories by name (subcategories).</summary>
    Public Class CategoryNameMap
        Implements IEnumerable
        Friend ReadOnly mItems As New List(Of Category)
        Public Overridable ReadOnly Property Size As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public Function Contains(name As String) As Boolean
            Return mItems.Any(Function(c) c.Name = name)
        End Function
        Public Function Item(name As String) As Category
            Return mItems.FirstOrDefault(Function(c) c.Name = name)
        End Function
        Public Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>The document's categories: every built-in category (a CategoryNameMap of them all).</summary>
    Public Class Categories
        Inherits CategoryNameMap
        Private ReadOnly mDoc As Document
        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub
        Public Function Item(bic As BuiltInCategory) As Category
            Return mDoc.GetCategory(bic)
        End Function
        Public Overrides ReadOnly Property Size As Integer
            Get
                Return [Enum].GetValues(GetType(BuiltInCategory)).Length - 1
            End Get
        End Property
        Public Overrides Function GetEnumerator() As IEnumerator
            Return [Enum].GetValues(GetType(BuiltInCategory)).Cast(Of BuiltInCategory)().Where(Function(b) b <> BuiltInCategory.INVALID).Select(Function(b) mDoc.GetCategory(b)).GetEnumerator()
        End Function
    End Class

    Public Class Settings
        Friend Sub New(doc As Document)
            Categories = New Categories(doc)
        End Sub
        Public ReadOnly Property Categories As Categories
    End Class

    ''' <summary>The shown names of built-in parameters.</summary>
    Public NotInheritable Class LabelUtils
        Private Sub New()
        End Sub
        Private Shared ReadOnly Labels As New Dictionary(Of BuiltInParameter, String) From {
            {BuiltInParameter.ALL_MODEL_MARK, "Mark"}, {BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, "Comments"},
            {BuiltInParameter.ELEM_TYPE_PARAM, "Type"}, {BuiltInParameter.ELEM_FAMILY_PARAM, "Family"},
            {BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM, "Family and Type"}, {BuiltInParameter.ELEM_CATEGORY_PARAM, "Category"},
            {BuiltInParameter.PHASE_CREATED, "Phase Created"}, {BuiltInParameter.ROOM_NUMBER, "Number"}, {BuiltInParameter.ROOM_NAME, "Name"},
            {BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_OFFSET_PARAM, "Path Offset"}, {BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_MODE_PARAM, "Path Mode"},
            {BuiltInParameter.WALL_BASE_CONSTRAINT, "Base Constraint"}, {BuiltInParameter.WALL_HEIGHT_TYPE, "Top Constraint"},
            {BuiltInParameter.PROJECT_NAME, "Project Name"}, {BuiltInParameter.PROJECT_NUMBER, "Project Number"},
            {BuiltInParameter.VIEW_NAME, "View Name"}, {BuiltInParameter.SHEET_NUMBER, "Sheet Number"}, {BuiltInParameter.SHEET_NAME, "Sheet Name"},
            {BuiltInParameter.ALL_MODEL_TYPE_MARK, "Type Mark"}, {BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM, "Level"},
            {BuiltInParameter.RBS_ELEC_PANEL_NAME, "Panel Name"}, {BuiltInParameter.RBS_ELEC_PANEL_TOTALLOAD_PARAM, "Total Connected Load"},
            {BuiltInParameter.FAMILY_CONTENT_PART_TYPE, "Part Type"}, {BuiltInParameter.SHEET_SCHEDULED, "Appears In Sheet List"},
            {BuiltInParameter.RBS_ELEC_CIRCUIT_PANEL_PARAM, "Panel"}, {BuiltInParameter.RBS_ELEC_CIRCUIT_NUMBER, "Circuit Number"}, {BuiltInParameter.PROJECT_AUTHOR, "Author"},
            {BuiltInParameter.RBS_ELEC_CIRCUIT_NAME, "Load Name"}, {BuiltInParameter.RBS_ELEC_CIRCUIT_RATING_PARAM, "Rating"}, {BuiltInParameter.RBS_ELEC_CIRCUIT_FRAME_PARAM, "Frame"}, {BuiltInParameter.ELEM_PARTITION_PARAM, "Workset"}}
        ''' <summary>The label of a built-in parameter: its known label, else its enum name in words ("" for a number with no name).</summary>
        Public Shared Function GetLabelFor(bip As BuiltInParameter) As String
            Dim s As String = Nothing
            If Labels.TryGetValue(bip, s) Then Return s
            If Not [Enum].IsDefined(GetType(BuiltInParameter), bip) Then Return ""
            ' Parameters missing from the table get a label built from the enum name, which can
            ' differ from Revit's own. For example, VIEW_PHASE becomes "VIEW PHASE", then "view
            ' phase", then "View Phase", while Revit shows "Phase".
            Return Globalization.CultureInfo.InvariantCulture.TextInfo.ToTitleCase(bip.ToString().Replace("_PARAM", "").Replace("_", " ").ToLowerInvariant())
        End Function
    End Class

    ''' <summary>What the sets (ElementSet, DocumentSet, ParameterSet, FamilyParameterSet, ...) share: their items in order, counted and enumerated.</summary>
    Public MustInherit Class ItemSet(Of T)
        Implements IEnumerable
        Friend ReadOnly mItems As List(Of T)
        Friend Sub New()
            mItems = New List(Of T)
        End Sub
        Friend Sub New(items As IEnumerable(Of T))
            mItems = New List(Of T)(items)
        End Sub
        ''' <summary>Adds the item unless it is there already.</summary>
        Friend Function InsertItem(item As T) As Boolean
            If mItems.Contains(item) Then Return False
            mItems.Add(item)
            Return True
        End Function
        Public ReadOnly Property Size As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mItems.Count = 0
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>What ParameterSetIterator, FamilyParameterSetIterator and ConnectorSetIterator share: MoveNext, then Current.</summary>
    Public MustInherit Class ItemSetIterator(Of T)
        Implements IEnumerator
        Private ReadOnly mItems As List(Of T)
        Private mIndex As Integer = -1
        Friend Sub New(items As List(Of T))
            mItems = items
        End Sub
        Public ReadOnly Property Current As Object Implements IEnumerator.Current
            Get
                Return mItems(mIndex)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mItems.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub
    End Class

    Public Class ElementSet
        Inherits ItemSet(Of Element)
        Public Function Insert(element As Element) As Boolean
            Return InsertItem(element)
        End Function
        Public Function [Erase](element As Element) As Integer
            Return If(mItems.Remove(element), 1, 0)
        End Function
        Public Function Contains(element As Element) As Boolean
            Return mItems.Contains(element)
        End Function
        Public Sub Clear()
            mItems.Clear()
        End Sub
    End Class

    Public Class DocumentSet
        Inherits ItemSet(Of Document)
        Public Function Insert(doc As Document) As Boolean
            Return InsertItem(doc)
        End Function
    End Class

    ''' <summary>Where a model lives: a file path, or a server/cloud path (ServerPath True).</summary>
    Public Class ModelPath
        Friend ReadOnly UserVisiblePath As String
        Friend ProjectGuid As Guid
        Friend ModelGuid As Guid

        Friend Sub New(path As String, serverPath As Boolean)
            UserVisiblePath = path
            Me.ServerPath = serverPath
        End Sub
        Public ReadOnly Property ServerPath As Boolean
        Public Property Region As String = ""
        Public ReadOnly Property Empty As Boolean
            Get
                Return String.IsNullOrEmpty(UserVisiblePath)
            End Get
        End Property
        Public Function GetProjectGUID() As Guid
            Return ProjectGuid
        End Function
        Public Function GetModelGUID() As Guid
            Return ModelGuid
        End Function
    End Class

    Public Class FilePath
        Inherits ModelPath
        Public Sub New(path As String)
            MyBase.New(path, False)
        End Sub
    End Class

    Public NotInheritable Class ModelPathUtils
        Private Sub New()
        End Sub
        Public Shared Function ConvertModelPathToUserVisiblePath(path As ModelPath) As String
            Return path.UserVisiblePath
        End Function
        ''' <summary>A path starting with RSN:// (a model server) or "cloud:" gives a server path.</summary>
        Public Shared Function ConvertUserVisiblePathToModelPath(path As String) As ModelPath
            Dim server = path.StartsWith("RSN://", StringComparison.OrdinalIgnoreCase) OrElse path.StartsWith("cloud:", StringComparison.OrdinalIgnoreCase)
            Return If(server, New ModelPath(path, True), New FilePath(path))
        End Function
    End Class

End Namespace
