' Stand-in for the host API's dynamic model updaters (Autodesk.Revit.DB): IUpdater, UpdaterId, UpdaterData
' and UpdaterRegistry, with triggers on element ids or on a filter. As in the host, a transaction that
' commits first runs each enabled updater whose triggers its added or modified elements meet, inside itself.
Namespace Autodesk.Revit.DB

    Public Class AddInId
        Private ReadOnly mGuid As Guid
        Public Sub New(val As Guid)
            mGuid = val
        End Sub
        Public Function GetGUID() As Guid
            Return mGuid
        End Function
    End Class

    Public Class UpdaterId
        Private ReadOnly mKey As String
        Public Sub New(addInId As AddInId, updaterGuid As Guid)
            mKey = addInId.GetGUID().ToString() & "/" & updaterGuid.ToString()
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is UpdaterId AndAlso DirectCast(obj, UpdaterId).mKey = mKey
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mKey.GetHashCode()
        End Function
    End Class

    ''' <summary>
    ''' Only one priority is defined in this stub, while Revit's ChangePriority has many more, and
    ''' Revit uses them to order the updaters it runs.
    ''' </summary>
    Public Enum ChangePriority
        GridsLevelsReferencePlanes = 1
    End Enum

    ''' <summary>What a trigger reacts to: any change, or only added elements.</summary>
    Public Class ChangeType
        Friend ReadOnly AdditionOnly As Boolean
        Friend Sub New(additionOnly As Boolean)
            Me.AdditionOnly = additionOnly
        End Sub
    End Class

    Partial Public Class Element
        Public Shared Function GetChangeTypeAny() As ChangeType
            Return New ChangeType(False)
        End Function
        Public Shared Function GetChangeTypeElementAddition() As ChangeType
            Return New ChangeType(True)
        End Function
    End Class

    Public Interface IUpdater
        Sub Execute(data As UpdaterData)
        Function GetAdditionalInformation() As String
        Function GetChangePriority() As ChangePriority
        Function GetUpdaterId() As UpdaterId
        Function GetUpdaterName() As String
    End Interface

    ''' <summary>
    ''' This stub's UpdaterData gives only added and modified ids, whereas Revit's also offers
    ''' GetDeletedElementIds for deleted elements.
    ''' </summary>
    Public Class UpdaterData
        Private ReadOnly mDoc As Document
        Private ReadOnly mAdded, mModified As List(Of ElementId)
        Friend Sub New(doc As Document, added As List(Of ElementId), modified As List(Of ElementId))
            mDoc = doc : mAdded = added : mModified = modified
        End Sub
        Public Function GetDocument() As Document
            Return mDoc
        End Function
        Public Function GetAddedElementIds() As ICollection(Of ElementId)
            Return New List(Of ElementId)(mAdded)
        End Function
        Public Function GetModifiedElementIds() As ICollection(Of ElementId)
            Return New List(Of ElementId)(mModified)
        End Function
    End Class

    Public NotInheritable Class UpdaterRegistry
        Private Class Registered
            Public Updater As IUpdater
            Public Enabled As Boolean = True
            Public ReadOnly Triggers As New List(Of Trigger)
        End Class
        Private Class Trigger
            Public Doc As Document
            Public Ids As HashSet(Of ElementId)
            Public Filter As ElementFilter
            Public Change As ChangeType
        End Class
        Private Shared ReadOnly mUpdaters As New Dictionary(Of UpdaterId, Registered)

        ''' <summary>
        ''' The isOptional argument is ignored in this stub; in Revit it decides whether opening a
        ''' document that holds this updater's changes without the updater warns the user.
        ''' </summary>
        Public Shared Sub RegisterUpdater(updater As IUpdater, isOptional As Boolean)
            If mUpdaters.ContainsKey(updater.GetUpdaterId()) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The updater is already registered.")
            mUpdaters(updater.GetUpdaterId()) = New Registered With {.Updater = updater}
        End Sub
        Public Shared Function IsUpdaterRegistered(id As UpdaterId) As Boolean
            Return mUpdaters.ContainsKey(id)
        End Function
        Public Shared Sub UnregisterUpdater(id As UpdaterId)
            If Not mUpdaters.Remove(id) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The updater is not registered.")
        End Sub
        Public Shared Sub EnableUpdater(id As UpdaterId)
            Find(id).Enabled = True
        End Sub
        Public Shared Sub DisableUpdater(id As UpdaterId)
            Find(id).Enabled = False
        End Sub
        Public Shared Sub AddTrigger(id As UpdaterId, doc As Document, elementIds As ICollection(Of ElementId), change As ChangeType)
            Find(id).Triggers.Add(New Trigger With {.Doc = doc, .Ids = New HashSet(Of ElementId)(elementIds), .Change = change})
        End Sub
        Public Shared Sub AddTrigger(id As UpdaterId, doc As Document, filter As ElementFilter, change As ChangeType)
            Find(id).Triggers.Add(New Trigger With {.Doc = doc, .Filter = filter, .Change = change})
        End Sub
        Private Shared Function Find(id As UpdaterId) As Registered
            If Not mUpdaters.ContainsKey(id) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The updater is not registered.")
            Return mUpdaters(id)
        End Function

        ''' <summary>Runs, in the committing transaction, the enabled updaters whose triggers meet its changes.</summary>
        Friend Shared Sub RunFor(doc As Document, before As HashSet(Of ElementId))
            Dim now = doc.Elements.Values.Select(Function(e) e.Id).ToList()
            Dim added = now.Where(Function(i) Not before.Contains(i)).ToList()
            Dim modified = doc.Touched.Where(Function(i) before.Contains(i) AndAlso now.Contains(i)).ToList()
            For Each r In mUpdaters.Values.ToList()
                If Not r.Enabled Then Continue For
                Dim meets = Function(i As ElementId, isNew As Boolean) r.Triggers.Any(Function(t) t.Doc Is doc AndAlso (isNew OrElse Not t.Change.AdditionOnly) AndAlso
                    If(t.Ids IsNot Nothing, t.Ids.Contains(i), t.Filter.Passes(doc.GetElement(i))))
                Dim a = added.Where(Function(i) meets(i, True)).ToList()
                Dim m = modified.Where(Function(i) meets(i, False)).ToList()
                If a.Count + m.Count > 0 Then r.Updater.Execute(New UpdaterData(doc, a, m))
            Next
        End Sub
    End Class

End Namespace
