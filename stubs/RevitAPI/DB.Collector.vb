' Stand-in for the host API's FilteredElementCollector and element filters (Autodesk.Revit.DB):
' the document's elements narrowed by class, category, element/type, owner view and id set.
Namespace Autodesk.Revit.DB

    Public MustInherit Class ElementFilter
        Friend MustOverride Function Passes(el As Element) As Boolean
    End Class

    Public Class ElementClassFilter
        Inherits ElementFilter
        Private ReadOnly mType As Type
        Private ReadOnly mInverted As Boolean
        Public Sub New(type As Type)
            Me.New(type, False)
        End Sub
        Public Sub New(type As Type, inverted As Boolean)
            mType = type
            mInverted = inverted
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Return mType.IsInstanceOfType(el) <> mInverted
        End Function
    End Class

    Public Class ElementCategoryFilter
        Inherits ElementFilter
        Private ReadOnly mCategory As Long
        Public Sub New(category As BuiltInCategory)
            mCategory = category
        End Sub
        Public Sub New(categoryId As ElementId)
            mCategory = categoryId.Value
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Return el.mCategory <> BuiltInCategory.INVALID AndAlso CLng(el.mCategory) = mCategory
        End Function
    End Class

    Public Class ElementMulticategoryFilter
        Inherits ElementFilter
        Private ReadOnly mCategories As HashSet(Of Long)
        Public Sub New(categories As ICollection(Of BuiltInCategory))
            mCategories = New HashSet(Of Long)(categories.Select(Function(c) CLng(c)))
        End Sub
        Public Sub New(categoryIds As ICollection(Of ElementId))
            mCategories = New HashSet(Of Long)(categoryIds.Select(Function(c) c.Value))
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Return el.mCategory <> BuiltInCategory.INVALID AndAlso mCategories.Contains(CLng(el.mCategory))
        End Function
    End Class

    ''' <summary>Elements that no view owns (the collector's WhereElementIsViewIndependent).</summary>
    Friend Class ElementOwnerViewFilter
        Inherits ElementFilter
        Friend Overrides Function Passes(el As Element) As Boolean
            Return el.mOwnerViewId = ElementId.InvalidElementId
        End Function
    End Class

    Public Class LogicalAndFilter
        Inherits ElementFilter
        Private ReadOnly mFilters As List(Of ElementFilter)
        Public Sub New(filter1 As ElementFilter, filter2 As ElementFilter)
            mFilters = New List(Of ElementFilter) From {filter1, filter2}
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Return mFilters.All(Function(f) f.Passes(el))
        End Function
    End Class

    Public Class LogicalOrFilter
        Inherits ElementFilter
        Private ReadOnly mFilters As List(Of ElementFilter)
        Public Sub New(filter1 As ElementFilter, filter2 As ElementFilter)
            mFilters = New List(Of ElementFilter) From {filter1, filter2}
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Return mFilters.Any(Function(f) f.Passes(el))
        End Function
    End Class

    Public Class FilteredElementCollector
        Implements IEnumerable(Of Element)
        Private ReadOnly mDoc As Document
        Private ReadOnly mFilters As New List(Of ElementFilter)
        Private ReadOnly mIds As HashSet(Of ElementId)
        Private ReadOnly mViewId As ElementId

        Public Sub New(document As Document)
            mDoc = document
        End Sub

        ''' <summary>Elements seen in a view: those the view owns, and the model elements (not types, families, views or levels), but for the categories the view hides.</summary>
        Public Sub New(document As Document, viewId As ElementId)
            mDoc = document
            If TypeOf document.GetElement(viewId) IsNot View Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a view's.")
            mViewId = viewId
        End Sub

        Public Sub New(document As Document, elementIds As ICollection(Of ElementId))
            mDoc = document
            If elementIds.Count = 0 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id set is empty.")
            mIds = New HashSet(Of ElementId)(elementIds)
        End Sub

        ''' <summary>
        ''' Visibility here depends only on hidden categories, the owner view and, for a schedule,
        ''' its category. Crop regions, phases and elements hidden one by one play no part, whereas
        ''' Revit's view collector returns only what the view actually shows.
        ''' </summary>
        Private Function InView(el As Element) As Boolean
            If el.mCategory <> BuiltInCategory.INVALID AndAlso DirectCast(mDoc.GetElement(mViewId), View).mHidden.Contains(New ElementId(el.mCategory)) Then Return False ' its category is hidden there
            If el.mOwnerViewId <> ElementId.InvalidElementId Then Return el.mOwnerViewId = mViewId
            Dim schedule = TryCast(mDoc.GetElement(mViewId), ViewSchedule) ' a schedule lists the elements of its category
            If schedule IsNot Nothing AndAlso schedule.Definition.mCategory <> BuiltInCategory.INVALID AndAlso el.mCategory <> schedule.Definition.mCategory Then Return False
            Return Not (TypeOf el Is ElementType OrElse TypeOf el Is Family OrElse TypeOf el Is View OrElse TypeOf el Is Level OrElse TypeOf el Is ProjectInfo) AndAlso el.mCategory <> BuiltInCategory.INVALID
        End Function

        ''' <summary>
        ''' A collector built from the document alone, with no filter added, yields every element
        ''' here. Revit refuses to iterate such a collector and throws an InvalidOperationException.
        ''' </summary>
        Private Function Items() As IEnumerable(Of Element)
            Dim all As IEnumerable(Of Element) = mDoc.Elements.Values.ToList()
            If mIds IsNot Nothing Then all = all.Where(Function(e) mIds.Contains(e.Id))
            If mViewId IsNot Nothing Then all = all.Where(AddressOf InView)
            For Each f In mFilters
                Dim filter = f
                all = all.Where(Function(e) filter.Passes(e))
            Next
            Return all
        End Function

        Public Function WherePasses(filter As ElementFilter) As FilteredElementCollector
            mFilters.Add(filter)
            Return Me
        End Function
        Public Function OfClass(type As Type) As FilteredElementCollector
            Return WherePasses(New ElementClassFilter(type))
        End Function
        Public Function OfCategory(category As BuiltInCategory) As FilteredElementCollector
            Return WherePasses(New ElementCategoryFilter(category))
        End Function
        Public Function OfCategoryId(categoryId As ElementId) As FilteredElementCollector
            Return WherePasses(New ElementCategoryFilter(categoryId))
        End Function
        Public Function WhereElementIsElementType() As FilteredElementCollector
            Return WherePasses(New ElementClassFilter(GetType(ElementType)))
        End Function
        Public Function WhereElementIsNotElementType() As FilteredElementCollector
            Return WherePasses(New ElementClassFilter(GetType(ElementType), True))
        End Function
        ''' <summary>Elements no view owns.</summary>
        Public Function WhereElementIsViewIndependent() As FilteredElementCollector
            Return WherePasses(New ElementOwnerViewFilter())
        End Function

        Public Function ToElements() As IList(Of Element)
            Return Items().ToList()
        End Function
        Public Function ToElementIds() As ICollection(Of ElementId)
            Return Items().Select(Function(e) e.Id).ToList()
        End Function
        Public Function FirstElement() As Element
            Return Items().FirstOrDefault()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Element) Implements IEnumerable(Of Element).GetEnumerator
            Return Items().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
