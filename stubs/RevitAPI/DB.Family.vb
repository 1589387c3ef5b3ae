' Stand-in for the host API's family editing, shared parameters and parameter bindings (Autodesk.Revit.DB):
' a family document's FamilyManager (parameters, types, formulas, values per type), shared parameter
' files (written and read in the host's tab-separated text format), project parameter bindings,
' schedules' fields, and editing a project's family as a document and loading it back.
Imports System.Xml.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.DB

    Public Enum BuiltInParameterGroup As Integer
        INVALID = -1
        PG_ADSK_MODEL_PROPERTIES = -5000100
        PG_AELECTRICAL = -5000101
        PG_ANALYSIS_RESULTS = -5000102
        PG_ANALYTICAL_ALIGNMENT = -5000103
        PG_ANALYTICAL_MODEL = -5000104
        PG_ANALYTICAL_PROPERTIES = -5000105
        PG_AREA = -5000106
        PG_CONCEPTUAL_ENERGY_DATA = -5000107
        PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES = -5000108
        PG_CONSTRAINTS = -5000109
        PG_CONSTRUCTION = -5000110
        PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION = -5000111
        PG_CONTINUOUSRAIL_END_TOP_EXTENSION = -5000112
        PG_COUPLER_ARRAY = -5000113
        PG_DATA = -5000114
        PG_DISPLAY = -5000115
        PG_ELECTRICAL = -5000116
        PG_ELECTRICAL_CIRCUITING = -5000117
        PG_ELECTRICAL_LIGHTING = -5000118
        PG_ELECTRICAL_LOADS = -5000119
        PG_ENERGY_ANALYSIS = -5000120
        PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL = -5000121
        PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS = -5000122
        PG_ENERGY_ANALYSIS_DETAILED_MODEL = -5000123
        PG_FIRE_PROTECTION = -5000124
        PG_FITTING = -5000125
        PG_FLEXIBLE = -5000126
        PG_FORCES = -5000127
        PG_GENERAL = -5000128
        PG_GEOMETRY = -5000129
        PG_GRAPHICS = -5000130
        PG_GREEN_BUILDING = -5000131
        PG_IDENTITY_DATA = -5000132
        PG_IFC = -5000133
        PG_INSULATION = -5000134
        PG_LENGTH = -5000135
        PG_LIGHT_PHOTOMETRICS = -5000136
        PG_LINING = -5000137
        PG_MATERIALS = -5000138
        PG_MECHANICAL = -5000139
        PG_MECHANICAL_AIRFLOW = -5000140
        PG_MECHANICAL_LOADS = -5000141
        PG_MOMENTS = -5000142
        PG_NODES = -5000143
        PG_OVERALL_LEGEND = -5000144
        PG_PATTERN = -5000145
        PG_PATTERN_APPLICATION = -5000146
        PG_PHASING = -5000147
        PG_PLUMBING = -5000148
        PG_PRIMARY_END = -5000149
        PG_PROFILE = -5000150
        PG_PROFILE_1 = -5000151
        PG_PROFILE_2 = -5000152
        PG_RAILING_SYSTEM_FAMILY_HANDRAILS = -5000153
        PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN = -5000154
        PG_RAILING_SYSTEM_FAMILY_TOP_RAIL = -5000155
        PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS = -5000156
        PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER = -5000157
        PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT = -5000158
        PG_RAILING_SYSTEM_SEGMENT_POSTS = -5000159
        PG_RAILING_SYSTEM_SEGMENT_U_GRID = -5000160
        PG_RAILING_SYSTEM_SEGMENT_V_GRID = -5000161
        PG_REBAR_ARRAY = -5000162
        PG_REBAR_SYSTEM_LAYERS = -5000163
        PG_RELEASES_MEMBER_FORCES = -5000164
        PG_ROTATION_ABOUT = -5000165
        PG_ROUTE_ANALYSIS = -5000166
        PG_SECONDARY_END = -5000167
        PG_SET = -5000168
        PG_SLAB_SHAPE_EDIT = -5000169
        PG_SPLIT_PROFILE_DIMENSIONS = -5000170
        PG_STAIRS_CALCULATOR_RULES = -5000171
        PG_STAIRS_OPEN_END_CONNECTION = -5000172
        PG_STAIRS_SUPPORTS = -5000173
        PG_STAIRS_TREADS_RISERS = -5000174
        PG_STAIRS_WINDERS = -5000175
        PG_STAIR_RISERS = -5000176
        PG_STAIR_STRINGERS = -5000177
        PG_STAIR_TREADS = -5000178
        PG_STRUCTURAL = -5000179
        PG_STRUCTURAL_ANALYSIS = -5000180
        PG_SUPPORT = -5000181
        PG_SYSTEMTYPE_RISEDROP = -5000182
        PG_TERMINTATION = -5000183
        PG_TEXT = -5000184
        PG_TITLE = -5000185
        PG_TRANSLATION_IN = -5000186
        PG_TRUSS_FAMILY_BOTTOM_CHORD = -5000187
        PG_TRUSS_FAMILY_DIAG_WEB = -5000188
        PG_TRUSS_FAMILY_TOP_CHORD = -5000189
        PG_TRUSS_FAMILY_VERT_WEB = -5000190
        PG_VIEW_CAMERA = -5000191
        PG_VIEW_EXTENTS = -5000192
        PG_VISIBILITY = -5000193
    End Enum

    Public NotInheritable Class SpecUtils
        Private Sub New()
        End Sub
        ''' <summary>Every spec SpecTypeId names (its nested classes too).</summary>
        Public Shared Function GetAllSpecs() As List(Of ForgeTypeId)
            Dim types = {GetType(SpecTypeId), GetType(SpecTypeId.String), GetType(SpecTypeId.Int), GetType(SpecTypeId.Boolean), GetType(SpecTypeId.Reference)}
            Return types.SelectMany(Function(t) t.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)).Select(Function(p) DirectCast(p.GetValue(Nothing), ForgeTypeId)).ToList()
        End Function
        ''' <summary>The spec of a type id, or of a legacy shared-parameter-file name (TEXT, LENGTH, YESNO...).</summary>
        Friend Shared Function FromFileName(name As String) As ForgeTypeId
            Dim all = GetAllSpecs()
            Dim byId = all.FirstOrDefault(Function(s) s.TypeId = name)
            If byId IsNot Nothing Then Return byId
            Select Case name.ToUpperInvariant()
                Case "TEXT" : Return SpecTypeId.String.Text
                Case "INTEGER" : Return SpecTypeId.Int.Integer
                Case "YESNO" : Return SpecTypeId.Boolean.YesNo
                Case "MATERIAL" : Return SpecTypeId.Reference.Material
            End Select
            Return If(all.FirstOrDefault(Function(s) s.TypeId.ToUpperInvariant() = "AUTODESK.SPEC.AEC:" & name.ToUpperInvariant() & "-2.0.0"), New ForgeTypeId(name))
        End Function
        ''' <summary>How values of the spec are kept.</summary>
        Friend Shared Function StorageOf(spec As ForgeTypeId) As StorageType
            If spec = SpecTypeId.String.Text OrElse spec = SpecTypeId.String.MultilineText OrElse spec = SpecTypeId.String.Url Then Return StorageType.String
            If spec = SpecTypeId.Int.Integer OrElse spec = SpecTypeId.Int.NumberOfPoles OrElse spec = SpecTypeId.Boolean.YesNo Then Return StorageType.Integer
            If spec IsNot Nothing AndAlso spec.TypeId.StartsWith("autodesk.spec.reference") Then Return StorageType.ElementId
            Return StorageType.Double
        End Function
    End Class

    ''' <summary>A shared parameter's definition from a shared parameter file.</summary>
    Public Class ExternalDefinition
        Inherits Definition
        Friend Sub New(name As String, group As DefinitionGroup)
            MyBase.New(name)
            OwnerGroup = group
        End Sub
        Public Property GUID As Guid
        Public ReadOnly Property OwnerGroup As DefinitionGroup
        Public Property Visible As Boolean = True
        Public Property Description As String = ""
        Public Property UserModifiable As Boolean = True
        Public Property HideWhenNoValue As Boolean
    End Class

    Public Class ExternalDefinitionCreationOptions
        Public Sub New(name As String, dataType As ForgeTypeId)
            Me.Name = name
            Me.Type = dataType
        End Sub
        Public Property Name As String
        Public Property Type As ForgeTypeId
        Public Property GUID As Guid = Guid.Empty
        Public Property Visible As Boolean = True
        Public Property Description As String = ""
        Public Property UserModifiable As Boolean = True
        Public Property HideWhenNoValue As Boolean
    End Class

    ''' <summary>
    ''' A shared parameter file, read from and written back to its text file: "# " comment lines, then
    ''' tab-separated *META/META, *GROUP/GROUP (ID, NAME) and *PARAM/PARAM (GUID, NAME, DATATYPE, DATACATEGORY,
    ''' GROUP, VISIBLE, DESCRIPTION, USERMODIFIABLE, HIDEWHENNOVALUE) lines, in UTF-16. DATATYPE is a spec's type
    ''' id or a legacy name (TEXT, LENGTH, YESNO...).
    ''' </summary>
    Public Class DefinitionFile
        Friend Sub New(fileName As String)
            Me.Filename = fileName
            Groups = New DefinitionGroups(Me)
            For Each line In IO.File.ReadAllLines(fileName)
                Dim f = line.Split(ControlChars.Tab)
                If f(0) = "GROUP" AndAlso f.Length >= 3 Then
                    Groups.Add(New DefinitionGroup(Me, f(2), CInt(f(1))))
                ElseIf f(0) = "PARAM" AndAlso f.Length >= 6 Then
                    Dim g = Groups.mItems.FirstOrDefault(Function(x) x.Id = CInt(f(5)))
                    Dim d As New ExternalDefinition(f(2), g) With {.GUID = Guid.Parse(f(1)), .Visible = Field(f, 6, "1") = "1",
                        .Description = Field(f, 7, ""), .UserModifiable = Field(f, 8, "1") = "1", .HideWhenNoValue = Field(f, 9, "0") = "1"}
                    d.mDataType = SpecUtils.FromFileName(f(3))
                    If g IsNot Nothing Then g.Definitions.mItems.Add(d)
                End If
            Next
        End Sub
        Private Shared Function Field(f As String(), i As Integer, fallback As String) As String
            Return If(f.Length > i, f(i), fallback)
        End Function
        Public ReadOnly Property Filename As String
        Public ReadOnly Property Groups As DefinitionGroups

        ''' <summary>Writes the file as the host writes it.</summary>
        Friend Sub Save()
            Dim lines As New List(Of String) From {"# This is a Revit shared parameter file.", "# Do not edit manually.",
                "*META" & vbTab & "VERSION" & vbTab & "MINVERSION", "META" & vbTab & "2" & vbTab & "1", "*GROUP" & vbTab & "ID" & vbTab & "NAME"}
            lines.AddRange(Groups.mItems.Select(Function(g) "GROUP" & vbTab & g.Id & vbTab & g.Name))
            lines.Add(String.Join(vbTab, {"*PARAM", "GUID", "NAME", "DATATYPE", "DATACATEGORY", "GROUP", "VISIBLE", "DESCRIPTION", "USERMODIFIABLE", "HIDEWHENNOVALUE"}))
            For Each g In Groups.mItems
                For Each d In g.Definitions.mItems
                    lines.Add(String.Join(vbTab, {"PARAM", d.GUID.ToString(), d.Name, d.GetDataType().TypeId, "", CStr(g.Id), If(d.Visible, "1", "0"), d.Description, If(d.UserModifiable, "1", "0"), If(d.HideWhenNoValue, "1", "0")}))
                Next
            Next
            IO.File.WriteAllLines(Filename, lines, Text.Encoding.Unicode)
        End Sub
    End Class

    Public Class DefinitionGroups
        Implements IEnumerable
        Friend ReadOnly mItems As New List(Of DefinitionGroup)
        Private ReadOnly mFile As DefinitionFile
        Friend Sub New(file As DefinitionFile)
            mFile = file
        End Sub
        Friend Sub Add(g As DefinitionGroup)
            mItems.Add(g)
        End Sub
        Default Public ReadOnly Property Item(name As String) As DefinitionGroup
            Get
                Return mItems.FirstOrDefault(Function(g) g.Name = name)
            End Get
        End Property
        Public Function Create(name As String) As DefinitionGroup
            If Item(name) IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The group """ & name & """ already exists.")
            Dim g As New DefinitionGroup(mFile, name, If(mItems.Count = 0, 1, mItems.Max(Function(x) x.Id) + 1))
            mItems.Add(g)
            mFile.Save()
            Return g
        End Function
        Public ReadOnly Property Size As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public Class DefinitionGroup
        Friend ReadOnly Id As Integer
        Friend Sub New(file As DefinitionFile, name As String, id As Integer)
            Me.Name = name
            Me.Id = id
            Definitions = New Definitions(file, Me)
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Definitions As Definitions
    End Class

    Public Class Definitions
        Implements IEnumerable
        Friend ReadOnly mItems As New List(Of ExternalDefinition)
        Private ReadOnly mFile As DefinitionFile
        Private ReadOnly mGroup As DefinitionGroup
        Friend Sub New(file As DefinitionFile, group As DefinitionGroup)
            mFile = file : mGroup = group
        End Sub
        Default Public ReadOnly Property Item(name As String) As Definition
            Get
                Return mItems.FirstOrDefault(Function(d) d.Name = name)
            End Get
        End Property
        ''' <summary>Adds a definition (a new GUID unless the options give one) and writes the file.</summary>
        Public Function Create(options As ExternalDefinitionCreationOptions) As Definition
            If mFile.Groups.mItems.Any(Function(g) g.Definitions.Item(options.Name) IsNot Nothing) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("A definition named """ & options.Name & """ already exists.")
            Dim d As New ExternalDefinition(options.Name, mGroup) With {.GUID = If(options.GUID = Guid.Empty, Guid.NewGuid(), options.GUID),
                .Visible = options.Visible, .Description = options.Description, .UserModifiable = options.UserModifiable, .HideWhenNoValue = options.HideWhenNoValue}
            d.mDataType = options.Type
            mItems.Add(d)
            mFile.Save()
            Return d
        End Function
        Public ReadOnly Property Size As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>A parameter of a family document, with its formula; its values are kept per family type.</summary>
    Public Class FamilyParameter
        Friend mDefinition As Definition
        Friend mInstance As Boolean
        Friend mFormula As String
        Friend mGuid As Guid = Guid.Empty
        Friend mUserModifiable As Boolean = True
        Friend Sub New(definition As Definition, isInstance As Boolean, guid As Guid)
            mDefinition = definition : mInstance = isInstance : mGuid = guid
        End Sub
        Public ReadOnly Property Definition As Definition
            Get
                Return mDefinition
            End Get
        End Property
        Public ReadOnly Property Id As ElementId = ElementId.InvalidElementId
        Public ReadOnly Property IsInstance As Boolean
            Get
                Return mInstance
            End Get
        End Property
        Public ReadOnly Property IsShared As Boolean
            Get
                Return mGuid <> Guid.Empty
            End Get
        End Property
        Public ReadOnly Property GUID As Guid
            Get
                If Not IsShared Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is not shared.")
                Return mGuid
            End Get
        End Property
        Public ReadOnly Property Formula As String
            Get
                Return mFormula
            End Get
        End Property
        Public ReadOnly Property IsDeterminedByFormula As Boolean
            Get
                Return Not String.IsNullOrEmpty(mFormula)
            End Get
        End Property
        Public ReadOnly Property UserModifiable As Boolean
            Get
                Return mUserModifiable
            End Get
        End Property
        Public ReadOnly Property StorageType As StorageType
            Get
                Return SpecUtils.StorageOf(mDefinition.GetDataType())
            End Get
        End Property
        Public Function GetUnitTypeId() As ForgeTypeId
            If StorageType <> StorageType.Double Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter has no unit.")
            Return If(mDefinition.GetDataType() = SpecTypeId.Length, UnitTypeId.Feet, UnitTypeId.General)
        End Function
    End Class

    Public Class FamilyParameterSet
        Inherits ItemSet(Of FamilyParameter)
        Friend Sub New(items As IEnumerable(Of FamilyParameter))
            MyBase.New(items)
        End Sub
        Public Shadows Function GetEnumerator() As FamilyParameterSetIterator
            Return New FamilyParameterSetIterator(mItems)
        End Function
    End Class

    Public Class FamilyParameterSetIterator
        Inherits ItemSetIterator(Of FamilyParameter)
        Friend Sub New(items As List(Of FamilyParameter))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>A type of a family document: a name and a value for each parameter.</summary>
    Public Class FamilyType
        Friend ReadOnly Values As New Dictionary(Of FamilyParameter, Object)
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Private Function Value(p As FamilyParameter) As Object
            Dim v As Object = Nothing
            Values.TryGetValue(p, v)
            Return v
        End Function
        Public Function HasValue(p As FamilyParameter) As Boolean
            Return Value(p) IsNot Nothing
        End Function
        Public Function AsDouble(p As FamilyParameter) As Double?
            Return If(Value(p) Is Nothing, New Double?, CDbl(Value(p)))
        End Function
        Public Function AsInteger(p As FamilyParameter) As Integer?
            Return If(Value(p) Is Nothing, New Integer?, CInt(Value(p)))
        End Function
        Public Function AsString(p As FamilyParameter) As String
            Return If(Value(p) Is Nothing, Nothing, CStr(Value(p)))
        End Function
        Public Function AsElementId(p As FamilyParameter) As ElementId
            Return If(TryCast(Value(p), ElementId), ElementId.InvalidElementId)
        End Function
        Public Function AsValueString(p As FamilyParameter) As String
            Dim v = Value(p)
            Return If(v Is Nothing, Nothing, Convert.ToString(v, Globalization.CultureInfo.CurrentCulture))
        End Function
    End Class

    Public Class FamilyTypeSet
        Inherits ItemSet(Of FamilyType)
        Friend Sub New(items As IEnumerable(Of FamilyType))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>
    ''' A family document's parameters and types. Kept with the document; saved in its model file as
    ''' FamilyParameter and FamilyType elements of the Model (see ModelFile.vb).
    ''' </summary>
    Public Class FamilyManager
        Friend ReadOnly mDoc As Document
        Friend ReadOnly Params As New List(Of FamilyParameter)
        Friend ReadOnly TypeList As New List(Of FamilyType)
        Friend mCurrent As FamilyType
        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        Public ReadOnly Property Parameters As FamilyParameterSet
            Get
                Return New FamilyParameterSet(Params)
            End Get
        End Property
        Public ReadOnly Property Types As FamilyTypeSet
            Get
                Return New FamilyTypeSet(TypeList)
            End Get
        End Property
        Public Property CurrentType As FamilyType
            Get
                Return mCurrent
            End Get
            Set(value As FamilyType)
                mCurrent = value
            End Set
        End Property
        Public ReadOnly Property Parameter(name As String) As FamilyParameter
            Get
                Return Params.FirstOrDefault(Function(p) p.Definition.Name = name)
            End Get
        End Property
        Public ReadOnly Property Parameter(guid As Guid) As FamilyParameter
            Get
                Return Params.FirstOrDefault(Function(p) p.IsShared AndAlso p.mGuid = guid)
            End Get
        End Property
        Public ReadOnly Property Parameter(definition As Definition) As FamilyParameter
            Get
                Return Params.FirstOrDefault(Function(p) p.Definition Is definition OrElse p.Definition.Name = definition.Name)
            End Get
        End Property

        Private Sub Check(Optional name As String = Nothing)
            mDoc.CheckModifiable()
            If Not mDoc.IsFamilyDocument Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The document is not a family document.")
            If name IsNot Nothing AndAlso Parameter(name) IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("A parameter named """ & name & """ already exists.")
            mDoc.Touch(mDoc.ProjectInformation) ' the family's data has no element here: so the change counts, and the commit marks the document modified
        End Sub
        Private Shared Function Copy(def As Definition, name As String, group As BuiltInParameterGroup) As Definition
            Return New Definition(name) With {.mDataType = def.GetDataType(), .mGroup = group}
        End Function

        Public Function AddParameter(familyDefinition As ExternalDefinition, parameterGroup As BuiltInParameterGroup, isInstance As Boolean) As FamilyParameter
            Check(familyDefinition.Name)
            If Parameter(familyDefinition.GUID) IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The shared parameter is already in the family.")
            Dim p As New FamilyParameter(Copy(familyDefinition, familyDefinition.Name, parameterGroup), isInstance, familyDefinition.GUID) With {.mUserModifiable = familyDefinition.UserModifiable}
            Params.Add(p)
            Return p
        End Function
        Public Function AddParameter(parameterName As String, parameterGroup As BuiltInParameterGroup, specTypeId As ForgeTypeId, isInstance As Boolean) As FamilyParameter
            Check(parameterName)
            Dim p As New FamilyParameter(New Definition(parameterName) With {.mDataType = specTypeId, .mGroup = parameterGroup}, isInstance, Guid.Empty)
            Params.Add(p)
            Return p
        End Function
        ''' <summary>Replaces a parameter by a family parameter of the new name (values and formula kept).</summary>
        Public Function ReplaceParameter(currentParameter As FamilyParameter, parameterName As String, parameterGroup As BuiltInParameterGroup, isInstance As Boolean) As FamilyParameter
            Check(parameterName)
            currentParameter.mDefinition = Copy(currentParameter.Definition, parameterName, parameterGroup)
            currentParameter.mInstance = isInstance
            currentParameter.mGuid = Guid.Empty
            Return currentParameter
        End Function
        ''' <summary>Replaces a parameter by a shared one (values and formula kept).</summary>
        Public Function ReplaceParameter(currentParameter As FamilyParameter, familyDefinition As ExternalDefinition, parameterGroup As BuiltInParameterGroup, isInstance As Boolean) As FamilyParameter
            Check(If(familyDefinition.Name = currentParameter.Definition.Name, Nothing, familyDefinition.Name))
            currentParameter.mDefinition = Copy(familyDefinition, familyDefinition.Name, parameterGroup)
            currentParameter.mInstance = isInstance
            currentParameter.mGuid = familyDefinition.GUID
            Return currentParameter
        End Function
        Public Sub RenameParameter(familyParameter As FamilyParameter, name As String)
            Check(name)
            If familyParameter.IsShared Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("A shared parameter can't be renamed.")
            familyParameter.mDefinition = Copy(familyParameter.Definition, name, familyParameter.Definition.ParameterGroup)
        End Sub
        Public Sub RemoveParameter(familyParameter As FamilyParameter)
            Check()
            Params.Remove(familyParameter)
            For Each t In TypeList
                t.Values.Remove(familyParameter)
            Next
        End Sub
        ''' <summary>Sets the formula (kept as written; it is not evaluated here).</summary>
        Public Sub SetFormula(familyParameter As FamilyParameter, formula As String)
            Check()
            familyParameter.mFormula = formula
        End Sub
        Public Sub MakeInstance(familyParameter As FamilyParameter)
            Check()
            familyParameter.mInstance = True
        End Sub
        Public Sub MakeType(familyParameter As FamilyParameter)
            Check()
            familyParameter.mInstance = False
        End Sub
        Public Function NewType(typeName As String) As FamilyType
            Check()
            If TypeList.Any(Function(x) x.Name = typeName) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("A type named """ & typeName & """ already exists.")
            Dim t As New FamilyType(typeName)
            If mCurrent IsNot Nothing Then
                For Each kv In mCurrent.Values
                    t.Values(kv.Key) = kv.Value
                Next
            End If
            TypeList.Add(t)
            mCurrent = t
            Return t
        End Function
        Private Sub SetValue(p As FamilyParameter, storage As StorageType, value As Object)
            Check()
            If mCurrent Is Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The family has no current type.")
            If p.StorageType <> storage Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The parameter's storage type is " & p.StorageType.ToString() & ".")
            If p.IsDeterminedByFormula Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The parameter's value is set by its formula.")
            mCurrent.Values(p) = value
        End Sub
        Public Sub [Set](familyParameter As FamilyParameter, value As Double)
            SetValue(familyParameter, StorageType.Double, value)
        End Sub
        Public Sub [Set](familyParameter As FamilyParameter, value As Integer)
            If familyParameter.StorageType = StorageType.Double Then SetValue(familyParameter, StorageType.Double, CDbl(value)) Else SetValue(familyParameter, StorageType.Integer, value)
        End Sub
        Public Sub [Set](familyParameter As FamilyParameter, value As String)
            SetValue(familyParameter, StorageType.String, value)
        End Sub
        Public Sub [Set](familyParameter As FamilyParameter, value As ElementId)
            SetValue(familyParameter, StorageType.ElementId, value)
        End Sub

        ''' <summary>The parameters and types as model-file elements (see ModelFile.vb).</summary>
        Friend Function ToXml() As List(Of XElement)
            Dim list As New List(Of XElement)
            For Each p In Params
                Dim x As New XElement("FamilyParameter", New XAttribute("name", p.Definition.Name), New XAttribute("instance", If(p.IsInstance, "true", "false")),
                    New XAttribute("group", p.Definition.ParameterGroup.ToString()), New XAttribute("spec", p.Definition.GetDataType().TypeId))
                If p.IsShared Then x.SetAttributeValue("guid", p.mGuid.ToString())
                If p.mFormula IsNot Nothing Then x.SetAttributeValue("formula", p.mFormula)
                If Not p.mUserModifiable Then x.SetAttributeValue("userModifiable", "false")
                list.Add(x)
            Next
            For Each t In TypeList
                list.Add(New XElement("FamilyType", New XAttribute("name", t.Name), If(t Is mCurrent, New XAttribute("current", "true"), Nothing),
                    t.Values.Where(Function(kv) kv.Value IsNot Nothing).Select(Function(kv) New XElement("Value", New XAttribute("parameter", kv.Key.Definition.Name),
                        If(TypeOf kv.Value Is Double, ModelFile.FormatDouble(CDbl(kv.Value)), Convert.ToString(kv.Value, Globalization.CultureInfo.InvariantCulture))))))
            Next
            Return list
        End Function

        Friend Sub ReadXml(model As XElement)
            Params.Clear() : TypeList.Clear() : mCurrent = Nothing
            For Each x In model.Elements("FamilyParameter")
                Params.Add(New FamilyParameter(New Definition(CStr(x.Attribute("name"))) With {.mDataType = SpecUtils.FromFileName(CStr(x.Attribute("spec"))),
                    .mGroup = CType([Enum].Parse(GetType(BuiltInParameterGroup), If(CStr(x.Attribute("group")), "INVALID")), BuiltInParameterGroup)},
                    CStr(x.Attribute("instance")) = "true", If(x.Attribute("guid") Is Nothing, Guid.Empty, Guid.Parse(CStr(x.Attribute("guid"))))) With {
                    .mFormula = CStr(x.Attribute("formula")), .mUserModifiable = CStr(x.Attribute("userModifiable")) <> "false"})
            Next
            For Each x In model.Elements("FamilyType")
                Dim t As New FamilyType(CStr(x.Attribute("name")))
                For Each v In x.Elements("Value")
                    Dim p = Parameter(CStr(v.Attribute("parameter")))
                    If p Is Nothing Then Continue For
                    Select Case p.StorageType
                        Case StorageType.Double : t.Values(p) = ModelFile.ParseDouble(v.Value)
                        Case StorageType.Integer : t.Values(p) = Integer.Parse(v.Value, Globalization.CultureInfo.InvariantCulture)
                        Case StorageType.ElementId : t.Values(p) = ModelFile.ParseId(v.Value)
                        Case Else : t.Values(p) = v.Value
                    End Select
                Next
                TypeList.Add(t)
                If CStr(x.Attribute("current")) = "true" OrElse mCurrent Is Nothing Then mCurrent = t
            Next
        End Sub
    End Class

    Public Class CategorySet
        Inherits ItemSet(Of Category)
        Friend Sub New()
        End Sub
        Public Function Insert(category As Category) As Boolean
            If Contains(category) Then Return False
            Return InsertItem(category)
        End Function
        Public Function Contains(category As Category) As Boolean
            Return mItems.Any(Function(c) c.Id = category.Id)
        End Function
    End Class

    Public MustInherit Class Binding
    End Class

    Public MustInherit Class ElementBinding
        Inherits Binding
        Friend Sub New(categories As CategorySet)
            Me.Categories = categories
        End Sub
        Public Property Categories As CategorySet
    End Class

    Public Class InstanceBinding
        Inherits ElementBinding
        Public Sub New(categories As CategorySet)
            MyBase.New(categories)
        End Sub
    End Class

    Public Class TypeBinding
        Inherits ElementBinding
        Public Sub New(categories As CategorySet)
            MyBase.New(categories)
        End Sub
    End Class

    ''' <summary>
    ''' The project's parameter bindings: a definition bound as instance or type parameter to categories.
    ''' The elements of those categories (their types, for a type binding) carry the parameter.
    ''' </summary>
    Public Class BindingMap
        Friend ReadOnly mDoc As Document
        Friend ReadOnly Items As New List(Of KeyValuePair(Of Definition, ElementBinding))
        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub
        Private Function IndexOf(key As Definition) As Integer
            Return Items.FindIndex(Function(kv) kv.Key Is key OrElse kv.Key.Name = key.Name)
        End Function
        ''' <summary>The definition as the model keeps it (not the file's object).</summary>
        Private Shared Function Kept(key As Definition, group As BuiltInParameterGroup) As Definition
            Dim ext = TryCast(key, ExternalDefinition)
            Dim d As New Definition(key.Name) With {.mDataType = key.GetDataType(), .mGroup = group}
            If ext IsNot Nothing Then d.mGuid = ext.GUID Else d.mGuid = key.mGuid
            Return d
        End Function
        Public Function Insert(key As Definition, item As Binding, parameterGroup As BuiltInParameterGroup) As Boolean
            mDoc.CheckModifiable()
            If IndexOf(key) >= 0 Then Return False
            Items.Add(New KeyValuePair(Of Definition, ElementBinding)(Kept(key, parameterGroup), DirectCast(item, ElementBinding)))
            Return True
        End Function
        Public Function Insert(key As Definition, item As Binding) As Boolean
            Return Insert(key, item, BuiltInParameterGroup.PG_DATA)
        End Function
        Public Function ReInsert(key As Definition, item As Binding, parameterGroup As BuiltInParameterGroup) As Boolean
            mDoc.CheckModifiable()
            Dim i = IndexOf(key)
            If i < 0 Then Return False
            Items(i) = New KeyValuePair(Of Definition, ElementBinding)(Kept(key, parameterGroup), DirectCast(item, ElementBinding))
            Return True
        End Function
        Public Function ReInsert(key As Definition, item As Binding) As Boolean
            Dim i = IndexOf(key)
            Return ReInsert(key, item, If(i < 0, BuiltInParameterGroup.PG_DATA, Items(i).Key.ParameterGroup))
        End Function
        Public Function Remove(key As Definition) As Boolean
            mDoc.CheckModifiable()
            Dim i = IndexOf(key)
            If i < 0 Then Return False
            Items.RemoveAt(i)
            Return True
        End Function
        Public Function Contains(key As Definition) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public ReadOnly Property Item(key As Definition) As Binding
            Get
                Dim i = IndexOf(key)
                Return If(i < 0, Nothing, Items(i).Value)
            End Get
        End Property
        Public ReadOnly Property Size As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function ForwardIterator() As DefinitionBindingMapIterator
            Return New DefinitionBindingMapIterator(Me)
        End Function
        Public Function GetEnumerator() As IEnumerator
            Return Items.Select(Function(kv) kv.Value).GetEnumerator()
        End Function

        ''' <summary>The bindings as model-file elements: Binding name, guid, spec, group, kind (Instance or Type), categories.</summary>
        Friend Function ToXml() As List(Of XElement)
            Return Items.Select(Function(kv) New XElement("Binding", New XAttribute("name", kv.Key.Name), New XAttribute("guid", kv.Key.mGuid.ToString()),
                New XAttribute("spec", kv.Key.GetDataType().TypeId), New XAttribute("group", kv.Key.ParameterGroup.ToString()),
                New XAttribute("kind", If(TypeOf kv.Value Is TypeBinding, "Type", "Instance")),
                New XAttribute("categories", String.Join(" ", kv.Value.Categories.mItems.Select(Function(c) c.BuiltInCategory.ToString()))))).ToList()
        End Function
        Friend Sub ReadXml(model As XElement)
            Items.Clear()
            For Each x In model.Elements("Binding")
                Dim d As New Definition(CStr(x.Attribute("name"))) With {.mDataType = SpecUtils.FromFileName(CStr(x.Attribute("spec"))),
                    .mGroup = CType([Enum].Parse(GetType(BuiltInParameterGroup), If(CStr(x.Attribute("group")), "PG_DATA")), BuiltInParameterGroup),
                    .mGuid = If(x.Attribute("guid") Is Nothing, Guid.Empty, Guid.Parse(CStr(x.Attribute("guid"))))}
                Dim cats As New CategorySet
                For Each c In If(CStr(x.Attribute("categories")), "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    cats.Insert(mDoc.GetCategory(CType([Enum].Parse(GetType(BuiltInCategory), c), BuiltInCategory)))
                Next
                Items.Add(New KeyValuePair(Of Definition, ElementBinding)(d, If(CStr(x.Attribute("kind")) = "Type", DirectCast(New TypeBinding(cats), ElementBinding), New InstanceBinding(cats))))
            Next
        End Sub
    End Class

    Public Class DefinitionBindingMapIterator
        Private ReadOnly mMap As BindingMap
        Private mIndex As Integer = -1
        Friend Sub New(map As BindingMap)
            mMap = map
        End Sub
        Public Function MoveNext() As Boolean
            mIndex += 1
            Return mIndex < mMap.Items.Count
        End Function
        Public Sub Reset()
            mIndex = -1
        End Sub
        Public ReadOnly Property Key As Definition
            Get
                Return mMap.Items(mIndex).Key
            End Get
        End Property
        Public ReadOnly Property Current As Object
            Get
                Return mMap.Items(mIndex).Value
            End Get
        End Property
    End Class

    Public Enum FamilySource
        Project = 0
        Family = 1
    End Enum

    Public Interface IFamilyLoadOptions
        Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean
        Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean
    End Interface

    ''' <summary>A shared parameter kept in a project (what schedule fields of shared parameters point to).</summary>
    Public Class SharedParameterElement
        Inherits Element
        Friend mGuid As Guid
        Friend Sub New()
        End Sub
        Public ReadOnly Property GuidValue As Guid
            Get
                Return mGuid
            End Get
        End Property
        Public Function GetDefinition() As Definition
            Return New Definition(mName) With {.mGuid = mGuid}
        End Function
        Friend Overrides Sub ReadXml(x As XElement)
            mGuid = Guid.Parse(CStr(x.Attribute("guid")))
        End Sub
        Friend Overrides Sub WriteXml(x As XElement)
            x.SetAttributeValue("guid", mGuid.ToString())
        End Sub
    End Class

    Public Class ScheduleFieldId
        Friend Sub New(index As Integer)
            IntegerValue = index
        End Sub
        Public ReadOnly Property IntegerValue As Integer
    End Class

    ''' <summary>What a schedule field shows: a parameter (a built-in one by its number, a shared one by its SharedParameterElement's id).</summary>
    Public Class SchedulableField
        Friend Sub New(parameterId As ElementId, name As String)
            Me.ParameterId = parameterId
            mName = name
        End Sub
        Private ReadOnly mName As String
        Public ReadOnly Property ParameterId As ElementId
        Public Function GetName(document As Document) As String
            Dim el = If(document Is Nothing, Nothing, document.GetElement(ParameterId))
            Return If(el Is Nothing, mName, el.Name)
        End Function
    End Class

    Public Class ScheduleField
        Friend mField As SchedulableField
        Friend Sub New(field As SchedulableField)
            mField = field
        End Sub
        Public ReadOnly Property ParameterId As ElementId
            Get
                Return mField.ParameterId
            End Get
        End Property
        Public ReadOnly Property ColumnHeading As String
            Get
                Return mField.GetName(Nothing)
            End Get
        End Property
        Public Function GetName() As String
            Return mField.GetName(Nothing)
        End Function
        Public Function GetSchedulableField() As SchedulableField
            Return mField
        End Function
    End Class

    Public Class ScheduleDefinition
        Friend ReadOnly Fields As New List(Of ScheduleField)
        Friend mCategory As BuiltInCategory = BuiltInCategory.INVALID
        Public ReadOnly Property CategoryId As ElementId
            Get
                Return New ElementId(mCategory)
            End Get
        End Property
        Public Function GetFieldOrder() As IList(Of ScheduleFieldId)
            Return Enumerable.Range(0, Fields.Count).Select(Function(i) New ScheduleFieldId(i)).ToList()
        End Function
        Public Function GetField(fieldId As ScheduleFieldId) As ScheduleField
            Return Fields(fieldId.IntegerValue)
        End Function
        Public Function GetField(index As Integer) As ScheduleField
            Return Fields(index)
        End Function
        Public Function GetFieldCount() As Integer
            Return Fields.Count
        End Function
    End Class

    ''' <summary>
    ''' A schedule: its scheduleCategory (the ScheduleDefinition's) and fields, each a Field element with parameter
    ''' (an id: a built-in parameter's number, or a SharedParameterElement's id) and name; it lists the
    ''' model's elements of its category.
    ''' </summary>
    Public Class ViewSchedule
        Inherits View
        Friend ReadOnly mDefinition As New ScheduleDefinition
        Friend Sub New()
        End Sub
        Public ReadOnly Property Definition As ScheduleDefinition
            Get
                Return mDefinition
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As XElement)
            MyBase.ReadXml(x)
            Dim c = CStr(x.Attribute("scheduleCategory"))
            If c IsNot Nothing Then mDefinition.mCategory = CType([Enum].Parse(GetType(BuiltInCategory), c), BuiltInCategory)
            For Each f In x.Elements("Field")
                mDefinition.Fields.Add(New ScheduleField(New SchedulableField(ModelFile.ParseId(CStr(f.Attribute("parameter"))), CStr(f.Attribute("name")))))
            Next
        End Sub
        Friend Overrides Sub WriteXml(x As XElement)
            MyBase.WriteXml(x)
            If mDefinition.mCategory <> BuiltInCategory.INVALID Then x.SetAttributeValue("scheduleCategory", mDefinition.mCategory.ToString())
            For Each f In mDefinition.Fields
                x.Add(New XElement("Field", New XAttribute("parameter", f.ParameterId.ToString()), New XAttribute("name", f.GetName())))
            Next
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.DB

    Partial Public Class Document
        Private mFamilyManager As FamilyManager
        Private mBindings As BindingMap
        ''' <summary>The family documents of the project's families (by family name), as EditFamily opens them.</summary>
        Friend ReadOnly FamilyDocs As New Dictionary(Of String, XElement)

        ''' <summary>The family's parameters and types (Nothing in a project).</summary>
        Public ReadOnly Property FamilyManager As FamilyManager
            Get
                If Not mIsFamily Then Return Nothing
                If mFamilyManager Is Nothing Then mFamilyManager = New FamilyManager(Me)
                Return mFamilyManager
            End Get
        End Property
        Public ReadOnly Property ParameterBindings As BindingMap
            Get
                If mBindings Is Nothing Then mBindings = New DefinitionBindingMap(Me) ' the project's bindings are by definition
                Return mBindings
            End Get
        End Property

        ''' <summary>Opens the family's document (a family never edited gets one with a type for each of its symbols).</summary>
        Public Function EditFamily(family As Family) As Document
            If mIsFamily Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("EditFamily needs a project document.")
            If OpenTransaction IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The document has an open transaction.")
            Dim x As XElement = Nothing
            If Not FamilyDocs.TryGetValue(family.Name, x) Then
                x = New XElement("Model", New XAttribute("family", "true"),
                    family.GetFamilySymbolIds().Select(Function(i) New XElement("FamilyType", New XAttribute("name", GetElement(i).Name))))
            End If
            Dim d = ModelFile.Load(Application, x, "")
            d.mIsFamily = True
            d.mTitle = family.Name
            d.mPathName = ""
            Application.OpenDocuments.Add(d)
            Return d
        End Function

        ''' <summary>
        ''' Loads this family document into the project: the project keeps it for EditFamily, makes the Family and a
        ''' symbol for each type where missing, gives the symbols the type parameters (with each type's values) and the
        ''' family's instances the instance parameters they lack.
        ''' </summary>
        Public Function LoadFamily(targetDocument As Document, familyLoadOptions As IFamilyLoadOptions) As Family
            If Not mIsFamily Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The document is not a family document.")
            If targetDocument.OpenTransaction IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The target document has an open transaction.")
            Dim name = mTitle
            If targetDocument.FamilyDocs.ContainsKey(name) Then
                Dim overwrite As Boolean = True
                If Not familyLoadOptions.OnFamilyFound(True, overwrite) Then Return Nothing
            End If
            Dim fm = FamilyManager
            Dim t As New Transaction(targetDocument, "Load Family")
            t.Start()
            targetDocument.FamilyDocs(name) = ModelFile.ToXml(Me)
            Dim symbols = targetDocument.Elements.Values.OfType(Of FamilySymbol)().Where(Function(s) s.mFamilyName = name).ToList()
            Dim fam = targetDocument.Elements.Values.OfType(Of Family)().FirstOrDefault(Function(f) f.mName = name)
            If fam Is Nothing Then fam = DirectCast(targetDocument.AddElement(New Family() With {.mName = name, .mCategory = If(symbols.Count = 0, BuiltInCategory.INVALID, symbols(0).mCategory)}), Family)
            For Each ft In fm.TypeList.Where(Function(x) Not symbols.Any(Function(s) s.mName = x.Name)).ToList()
                symbols.Add(DirectCast(targetDocument.AddElement(New FamilySymbol() With {.mName = ft.Name, .mFamilyName = name, .mCategory = fam.mCategory}), FamilySymbol))
            Next
            For Each s In symbols
                Dim ft = fm.TypeList.FirstOrDefault(Function(x) x.Name = s.mName)
                For Each p In fm.Params.Where(Function(x) Not x.IsInstance)
                    Dim v As Object = Nothing
                    If ft IsNot Nothing Then ft.Values.TryGetValue(p, v)
                    s.SetFamilyValue(p, v)
                Next
            Next
            For Each inst In targetDocument.Elements.Values.OfType(Of FamilyInstance)().Where(Function(i) symbols.Any(Function(s) s.Id = i.mTypeId)).ToList()
                For Each p In fm.Params.Where(Function(x) x.IsInstance AndAlso inst.LookupParameter(x.Definition.Name) Is Nothing)
                    inst.SetFamilyValue(p, Nothing)
                Next
            Next
            t.Commit()
            Return fam
        End Function

        ''' <summary>The family data, bindings and family documents as model-file elements (see ModelFile.vb).</summary>
        Friend Function FamilyXml() As List(Of XElement)
            Dim list As New List(Of XElement)
            If mFamilyManager IsNot Nothing Then list.AddRange(mFamilyManager.ToXml())
            If mBindings IsNot Nothing Then list.AddRange(mBindings.ToXml())
            list.AddRange(FamilyDocs.Select(Function(kv) New XElement("FamilyDocument", New XAttribute("family", kv.Key), kv.Value)))
            Return list
        End Function
        Friend Sub ReadFamilyXml(model As XElement)
            If mIsFamily Then FamilyManager.ReadXml(model)
            ParameterBindings.ReadXml(model)
            FamilyDocs.Clear()
            For Each x In model.Elements("FamilyDocument")
                FamilyDocs(CStr(x.Attribute("family"))) = x.Element("Model")
            Next
        End Sub
    End Class

    Partial Public Class Element
        ''' <summary>Gives the element the parameters bound to its category (instance bindings to elements, type bindings to types) that it lacks.</summary>
        Friend Sub BindParameters()
            If mDoc Is Nothing OrElse mCategory = BuiltInCategory.INVALID OrElse mDoc.IsFamilyDocument Then Return
            For Each kv In mDoc.ParameterBindings.Items
                If (TypeOf kv.Value Is TypeBinding) <> (TypeOf Me Is ElementType) Then Continue For
                If Not kv.Value.Categories.mItems.Any(Function(c) c.BuiltInCategory = mCategory) Then Continue For
                If mParams.Any(Function(p) p.Definition.Name = kv.Key.Name) Then Continue For
                AddDefined(kv.Key, kv.Key.mGuid, Nothing)
            Next
        End Sub
        ''' <summary>Adds a parameter of the definition's name, spec, group and GUID.</summary>
        Private Function AddDefined(def As Definition, guid As Guid, value As Object) As Parameter
            Dim p = AddParameter(def.Name, BuiltInParameter.INVALID, SpecUtils.StorageOf(def.GetDataType()), value, False)
            p.IsShared = guid <> Guid.Empty
            p.Definition.mDataType = def.GetDataType()
            p.Definition.mGroup = def.ParameterGroup
            p.Definition.mGuid = guid
            Return p
        End Function
        ''' <summary>Sets (adding it when missing) the value a loaded family gives the element.</summary>
        Friend Sub SetFamilyValue(fp As FamilyParameter, value As Object)
            Dim p = LookupParameter(fp.Definition.Name)
            If p Is Nothing Then
                mDoc.Touch(Me)
                AddDefined(fp.Definition, fp.mGuid, value)
            Else
                mDoc.Touch(Me)
                p.mValue = value
            End If
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>The shared parameter file in use ("" when none is set).</summary>
        Public Property SharedParametersFilename As String = ""
        ''' <summary>Reads the shared parameter file in use (Nothing when none is set or the file is missing).</summary>
        Public Function OpenSharedParameterFile() As DefinitionFile
            If String.IsNullOrEmpty(SharedParametersFilename) OrElse Not IO.File.Exists(SharedParametersFilename) Then Return Nothing
            Return New DefinitionFile(SharedParametersFilename)
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.Creation

    Partial Public Class Application
        Public Function NewCategorySet() As CategorySet
            Return New CategorySet()
        End Function
        Public Function NewInstanceBinding(categorySet As CategorySet) As InstanceBinding
            Return New InstanceBinding(categorySet)
        End Function
        Public Function NewTypeBinding(categorySet As CategorySet) As TypeBinding
            Return New TypeBinding(categorySet)
        End Function
    End Class

End Namespace
