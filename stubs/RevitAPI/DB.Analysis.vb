' Stand-in for the host API's Autodesk.Revit.DB.Analysis (analysis visualisation): a view's field manager keeps the
' registered result schemas and the faces given values; a display style is an element of the document.
Namespace Autodesk.Revit.DB.Analysis

    Public Class SpatialFieldManager
        Private Shared ReadOnly Managers As New System.Runtime.CompilerServices.ConditionalWeakTable(Of View, SpatialFieldManager)
        Private ReadOnly mSchemas As New List(Of AnalysisResultSchema)
        ''' <summary>The faces given values (index = primitive id), with the values and the schema index.</summary>
        Friend ReadOnly mPrimitives As New List(Of Tuple(Of Face, FieldValues, Integer))
        Private Sub New()
        End Sub
        Public Shared Function GetSpatialFieldManager(view As View) As SpatialFieldManager
            Dim m As SpatialFieldManager = Nothing
            Managers.TryGetValue(view, m)
            Return m
        End Function
        ''' <summary>
        ''' numberOfMeasurements is ignored here. Revit keeps it on the manager as the number of
        ''' values that every point must carry.
        ''' </summary>
        Public Shared Function CreateSpatialFieldManager(view As View, numberOfMeasurements As Integer) As SpatialFieldManager
            Dim m As New SpatialFieldManager
            Managers.Add(view, m)
            Return m
        End Function
        Public Property ResultsVisibleInView As Boolean
        ''' <summary>The manager is no element of the stand-in's model.</summary>
        Public ReadOnly Property Id As ElementId = ElementId.InvalidElementId
        ''' <summary>Removes the primitives (the registered schemas stay).</summary>
        Public Sub Clear()
            mPrimitives.Clear()
        End Sub
        Public Function GetRegisteredResults() As IList(Of Integer)
            Return Enumerable.Range(0, mSchemas.Count).ToList()
        End Function
        Public Function GetResultSchema(idx As Integer) As AnalysisResultSchema
            Return mSchemas(idx)
        End Function
        Public Function RegisterResult(resultSchema As AnalysisResultSchema) As Integer
            mSchemas.Add(resultSchema)
            Return mSchemas.Count - 1
        End Function
        ''' <summary>
        ''' The transform is ignored in this stub. Revit uses it to place the face's results in the
        ''' view.
        ''' </summary>
        Public Function AddSpatialFieldPrimitive(face As Face, trf As Transform) As Integer
            mPrimitives.Add(Tuple.Create(face, CType(Nothing, FieldValues), -1))
            Return mPrimitives.Count - 1
        End Function
        ''' <summary>
        ''' The domain points are dropped and never checked against the values. Revit requires as
        ''' many values as points, and as many measurements per value as the manager was created
        ''' with.
        ''' </summary>
        Public Sub UpdateSpatialFieldPrimitive(idx As Integer, fieldDomainPoints As FieldDomainPoints, fieldValues As FieldValues, resultIndex As Integer)
            mPrimitives(idx) = Tuple.Create(mPrimitives(idx).Item1, fieldValues, resultIndex)
        End Sub
        ''' <summary>How many faces carry values (what the view shows coloured).</summary>
        Public ReadOnly Property PrimitiveCount As Integer
            Get
                Return mPrimitives.Count
            End Get
        End Property
    End Class

    Public Class AnalysisResultSchema
        Public Sub New(name As String, description As String)
            Me.Name = name : Me.Description = description
        End Sub
        Public Property Name As String
        Public Property Description As String
    End Class

    Public MustInherit Class FieldDomainPoints
    End Class
    Public Class FieldDomainPointsByUV
        Inherits FieldDomainPoints
        Public Sub New(points As IList(Of UV))
            Me.Points = points
        End Sub
        Public ReadOnly Property Points As IList(Of UV)
    End Class
    Public Class ValueAtPoint
        Public Sub New(values As IList(Of Double))
            Me.Values = values
        End Sub
        Public ReadOnly Property Values As IList(Of Double)
    End Class
    Public Class FieldValues
        Public Sub New(values As IList(Of ValueAtPoint))
            Me.Values = values
        End Sub
        Public ReadOnly Property Values As IList(Of ValueAtPoint)
    End Class

    Public Enum AnalysisDisplayStyleColorSettingsType
        GradientColor = 0
        SolidColorRanges = 1
    End Enum
    Public Class AnalysisDisplayColoredSurfaceSettings
        Public Property ShowGridLines As Boolean
        Public Property GridColor As Color
        Public Property Transparency As Integer
    End Class
    Public Class AnalysisDisplayColorEntry
        Public Sub New(color As Color, value As Double)
            Me.Color = color : Me.Value = value
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Value As Double
    End Class
    Public Class AnalysisDisplayColorSettings
        Public Property ColorSettingsType As AnalysisDisplayStyleColorSettingsType
        Public Property MinColor As Color
        Public Property MaxColor As Color
        Friend mIntermediate As IList(Of AnalysisDisplayColorEntry) = New List(Of AnalysisDisplayColorEntry)
        Public Sub SetIntermediateColors(map As IList(Of AnalysisDisplayColorEntry))
            mIntermediate = map
        End Sub
    End Class
    Public Class AnalysisDisplayLegendSettings
        Public Property NumberOfSteps As Integer
        Public Property ColorRangeHeight As Integer
        Public Property ShowLegend As Boolean
    End Class

    Public Class AnalysisDisplayStyle
        Inherits Element
        Friend mSurface As AnalysisDisplayColoredSurfaceSettings
        Friend mColors As AnalysisDisplayColorSettings
        Friend mLegend As AnalysisDisplayLegendSettings
        Public Shared Function FindByName(document As Document, name As String) As ElementId
            Dim st = document.Elements.Values.OfType(Of AnalysisDisplayStyle).FirstOrDefault(Function(s) s.Name = name)
            Return If(st Is Nothing, ElementId.InvalidElementId, st.Id)
        End Function
        Public Shared Function CreateAnalysisDisplayStyle(document As Document, name As String, coloredSurfaceSettings As AnalysisDisplayColoredSurfaceSettings, colorSettings As AnalysisDisplayColorSettings, legendSettings As AnalysisDisplayLegendSettings) As AnalysisDisplayStyle
            Dim st As New AnalysisDisplayStyle With {.mSurface = coloredSurfaceSettings, .mColors = colorSettings, .mLegend = legendSettings}
            st.mName = name
            document.AddElement(st)
            Return st
        End Function
        Public Sub SetColoredSurfaceSettings(settings As AnalysisDisplayColoredSurfaceSettings)
            mSurface = settings
        End Sub
        Public Sub SetColorSettings(settings As AnalysisDisplayColorSettings)
            mColors = settings
        End Sub
        Public Sub SetLegendSettings(settings As AnalysisDisplayLegendSettings)
            mLegend = settings
        End Sub
    End Class

End Namespace
