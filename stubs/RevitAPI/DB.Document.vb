' Stand-in for the host API's Document and transactions (Autodesk.Revit.DB): a model kept in memory,
' elements by id; Transaction and SubTransaction put the model back as it was at their start when
' rolled back. A committed transaction raises DocumentChanged.
Imports Autodesk.Revit.ApplicationServices

Namespace Autodesk.Revit.DB

    Public Class Document
        Friend ReadOnly Elements As New SortedDictionary(Of Long, Element)
        Friend NextId As Long = 1
        Friend ReadOnly SelectedIds As New List(Of ElementId)
        ''' <summary>The elements last zoomed to (UIDocument.ShowElements).</summary>
        Friend ReadOnly ShownIds As New List(Of ElementId)
        Private ReadOnly mCategories As New Dictionary(Of BuiltInCategory, Category)
        ''' <summary>True while the model is read from its file: changes need no transaction then.</summary>
        Friend Loading As Boolean
        Friend ActiveViewId As ElementId = ElementId.InvalidElementId
        Friend CentralPath As ModelPath
        Friend CloudPath As ModelPath
        Friend mPathName As String = ""
        Friend mTitle As String = ""
        Friend mIsFamily As Boolean
        Friend OpenTransaction As Transaction
        Friend OpenSubTransactions As Integer
        ''' <summary>Ids of elements changed in the open transaction.</summary>
        Friend ReadOnly Touched As New HashSet(Of ElementId)

        Friend Sub New(app As Application)
            Application = app
        End Sub

        Public ReadOnly Property Application As Application
        Public ReadOnly Property PathName As String
            Get
                Return mPathName
            End Get
        End Property
        Public ReadOnly Property Title As String
            Get
                Return mTitle
            End Get
        End Property
        Public ReadOnly Property IsFamilyDocument As Boolean
            Get
                Return mIsFamily
            End Get
        End Property
        Public ReadOnly Property IsWorkshared As Boolean
            Get
                Return CentralPath IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsModelInCloud As Boolean
            Get
                Return CloudPath IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsLinked As Boolean
            Get
                Return mIsLinked
            End Get
        End Property
        ''' <summary>Set on a document opened as a link (RevitLinkInstance.GetLinkDocument).</summary>
        Friend mIsLinked As Boolean
        ''' <summary>The worksets of a workshared model (a new workshared model has the usual two).</summary>
        Friend ReadOnly Worksets As New List(Of Workset) From {New Workset(1, "Shared Levels and Grids", WorksetKind.UserWorkset), New Workset(2, "Workset1", WorksetKind.UserWorkset)}

        ''' <summary>The survey position: the model's ProjectLocation element, or one made at the origin.</summary>
        Public ReadOnly Property ActiveProjectLocation As ProjectLocation
            Get
                Dim pl = Elements.Values.OfType(Of ProjectLocation)().FirstOrDefault()
                Return If(pl, New ProjectLocation() With {.mDoc = Me})
            End Get
        End Property

        ''' <summary>The room whose box holds the point (any phase).</summary>
        Public Function GetRoomAtPoint(point As XYZ) As Autodesk.Revit.DB.Architecture.Room
            Return Elements.Values.OfType(Of Autodesk.Revit.DB.Architecture.Room)().FirstOrDefault(Function(r) r.ContainsPoint(point))
        End Function
        ''' <summary>
        ''' The phase is ignored and every room is searched. Revit looks only at rooms of the given
        ''' phase.
        ''' </summary>
        Public Function GetRoomAtPoint(point As XYZ, phase As Element) As Autodesk.Revit.DB.Architecture.Room
            Return GetRoomAtPoint(point)
        End Function
        Public Function GetSpaceAtPoint(point As XYZ) As Autodesk.Revit.DB.Mechanical.Space
            Return Elements.Values.OfType(Of Autodesk.Revit.DB.Mechanical.Space)().FirstOrDefault(Function(r) r.ContainsPoint(point))
        End Function
        ''' <summary>
        ''' The phase is ignored and every space is searched. Revit looks only at spaces of the
        ''' given phase.
        ''' </summary>
        Public Function GetSpaceAtPoint(point As XYZ, phase As Element) As Autodesk.Revit.DB.Mechanical.Space
            Return GetSpaceAtPoint(point)
        End Function
        ''' <summary>
        ''' This is always False in this stub. Revit returns True when the document can't be
        ''' modified at that moment, for example inside some event handlers.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Anyone can set this in this stub, whereas Revit's IsModified is read-only. Here Commit
        ''' sets it and Save clears it.
        ''' </summary>
        Public Property IsModified As Boolean

        Public Function GetWorksharingCentralModelPath() As ModelPath
            Return CentralPath
        End Function
        Public Function GetCloudModelPath() As ModelPath
            Return CloudPath
        End Function

        Friend mUnits As New Units(UnitTypeId.FeetFractionalInches)
        Public Function GetUnits() As Units
            Return mUnits
        End Function
        Public ReadOnly Property Settings As Settings
            Get
                Return New Settings(Me)
            End Get
        End Property

        Public ReadOnly Property ProjectInformation As ProjectInfo
            Get
                Return Elements.Values.OfType(Of ProjectInfo)().FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property ActiveView As View
            Get
                Return TryCast(GetElement(ActiveViewId), View)
            End Get
        End Property

        Public Function GetElement(id As ElementId) As Element
            If id Is Nothing Then Return Nothing
            Dim el As Element = Nothing
            Elements.TryGetValue(id.Value, el)
            Return el
        End Function

        Public Function GetElement(reference As Reference) As Element
            Return GetElement(reference.ElementId)
        End Function
        ''' <summary>The type that placing an element of a category starts with, by category id.</summary>
        Friend ReadOnly DefaultTypeIds As New Dictionary(Of ElementId, ElementId)
        Public Sub SetDefaultFamilyTypeId(familyCategoryId As ElementId, familyTypeId As ElementId)
            DefaultTypeIds(familyCategoryId) = familyTypeId
        End Sub
        ''' <summary>Creation of elements in the model (see Creation.vb).</summary>
        Public ReadOnly Property Create As Autodesk.Revit.Creation.Document
            Get
                Return New Autodesk.Revit.Creation.Document(Me)
            End Get
        End Property
        ''' <summary>Nothing to bring up to date here (boxes follow every change at once).</summary>
        Public Sub Regenerate()
        End Sub

        Public Function GetElement(uniqueId As String) As Element
            Return Elements.Values.FirstOrDefault(Function(e) e.mUniqueId = uniqueId)
        End Function

        Public Function Delete(elementId As ElementId) As ICollection(Of ElementId)
            Return Delete(New List(Of ElementId) From {elementId})
        End Function

        ''' <summary>Deletes the elements and those that depend on them (owned by a deleted view, of a deleted type, tags of a deleted element, or viewports of a deleted view).</summary>
        Public Function Delete(elementIds As ICollection(Of ElementId)) As ICollection(Of ElementId)
            CheckModifiable()
            Dim gone As New List(Of ElementId)
            Dim queue As New Queue(Of ElementId)(elementIds)
            While queue.Count > 0
                Dim id = queue.Dequeue()
                If Not Elements.ContainsKey(id.Value) Then Continue While
                Elements.Remove(id.Value)
                gone.Add(id)
                For Each dependent In Elements.Values.Where(Function(e) e.mOwnerViewId = id OrElse e.mTypeId = id OrElse (TypeOf e Is IndependentTag AndAlso DirectCast(e, IndependentTag).mTagged.Contains(id)) OrElse (TypeOf e Is Viewport AndAlso DirectCast(e, Viewport).mViewId = id)).ToList()
                    queue.Enqueue(dependent.Id)
                Next
            End While
            Return gone
        End Function

        ''' <summary>
        ''' Loads a family file (a model file with family="true"): a family named after the file, with the
        ''' category of the file's Family element, and the file's types; False when that family is loaded already.
        ''' </summary>
        Public Function LoadFamily(filename As String) As Boolean
            CheckModifiable()
            Dim name = IO.Path.GetFileNameWithoutExtension(filename)
            If Elements.Values.OfType(Of Family)().Any(Function(f) f.mName = name) Then Return False
            Dim file = ModelFile.Load(Application, filename)
            If Not file.IsFamilyDocument Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The file is not a family.")
            AddElement(New Family With {.mName = name, .mCategory = file.Elements.Values.OfType(Of Family)().First().mCategory})
            For Each t In file.Elements.Values.OfType(Of FamilySymbol)()
                DirectCast(t.CopyInto(Me), FamilySymbol).mFamilyName = name
            Next
            Return True
        End Function

        ''' <summary>Writes the model back to its file.</summary>
        Public Sub Save()
            ModelFile.Save(Me, mPathName)
            IsModified = False
        End Sub

        ''' <summary>
        ''' This stub writes even while a transaction is open or when the file already exists.
        ''' Revit's SaveAs throws in both cases unless its options allow overwriting.
        ''' </summary>
        Public Sub SaveAs(filepath As String)
            mPathName = filepath
            mTitle = IO.Path.GetFileNameWithoutExtension(filepath)
            Save()
        End Sub

        Public Function Close() As Boolean
            Return Close(True)
        End Function

        ''' <summary>False once the document has been closed.</summary>
        Public ReadOnly Property IsValidObject As Boolean
            Get
                Return Application.OpenDocuments.Contains(Me)
            End Get
        End Property

        Public Function Close(saveModified As Boolean) As Boolean
            If OpenTransaction IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The document has an open transaction.")
            ' The active document is closed by the host's own window (HostSession.CloseDocument), not through the API.
            If Application.ActiveDocument Is Me Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The active document can't be closed from the API.")
            If saveModified AndAlso IsModified AndAlso mPathName <> "" Then Save()
            Application.CloseDocument(Me)
            Return True
        End Function

        Friend Function GetCategory(bic As BuiltInCategory) As Category
            If bic = BuiltInCategory.INVALID Then Return Nothing
            Dim c As Category = Nothing
            If Not mCategories.TryGetValue(bic, c) Then
                c = New Category(bic, Category.ShownName(bic))
                mCategories(bic) = c
            End If
            Return c
        End Function

        ''' <summary>Puts a new element into the model (with the given id, or the next free one).</summary>
        Friend Function AddElement(el As Element, Optional id As Long = 0) As Element
            CheckModifiable()
            If id <= 0 Then id = NextId
            If Elements.ContainsKey(id) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Element id " & id & " is already used.")
            el.mDoc = Me
            el.mId = New ElementId(id)
            If el.mLocation IsNot Nothing Then el.mLocation.Owner = el
            Elements(id) = el
            NextId = Math.Max(NextId, id + 1)
            Return el
        End Function

        Friend Sub CheckModifiable()
            If Loading Then Return
            If OpenTransaction Is Nothing Then Throw New Autodesk.Revit.Exceptions.ModificationOutsideTransactionException()
        End Sub

        ''' <summary>Called before an element changes: needs an open transaction, and notes the element as modified.</summary>
        Friend Sub Touch(el As Element)
            CheckModifiable()
            If Not Loading Then Touched.Add(el.Id)
        End Sub
    End Class

    ''' <summary>The model as it was at a transaction's start.</summary>
    Friend Class ModelState
        Private ReadOnly mElements As List(Of KeyValuePair(Of Long, Element))
        Private ReadOnly mStates As New List(Of ElementState)
        Private ReadOnly mNextId As Long
        Private ReadOnly mFamily As Xml.Linq.XElement

        Friend Sub New(doc As Document)
            mFamily = New Xml.Linq.XElement("Model", doc.FamilyXml())
            mElements = doc.Elements.ToList()
            For Each kv In mElements
                mStates.Add(kv.Value.Capture())
            Next
            mNextId = doc.NextId
        End Sub

        Friend ReadOnly Property Ids As HashSet(Of ElementId)
            Get
                Return New HashSet(Of ElementId)(mElements.Select(Function(kv) kv.Value.Id))
            End Get
        End Property

        Friend Sub Restore(doc As Document)
            doc.Elements.Clear()
            For i = 0 To mElements.Count - 1
                doc.Elements(mElements(i).Key) = mElements(i).Value
                mElements(i).Value.Restore(mStates(i))
            Next
            doc.NextId = mNextId
            doc.ReadFamilyXml(mFamily)
        End Sub

        Friend Shared Function ShallowCopy(o As Object) As Object
            Return GetType(Object).GetMethod("MemberwiseClone", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(o, Nothing)
        End Function

        ''' <summary>Copies every instance field (of the class and its bases) from one object to another of the same class.</summary>
        Friend Shared Sub CopyFields(source As Object, target As Object)
            Dim t = target.GetType()
            While t IsNot Nothing AndAlso t IsNot GetType(Object)
                For Each f In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    f.SetValue(target, f.GetValue(source))
                Next
                t = t.BaseType
            End While
        End Sub
    End Class

    Public Enum TransactionStatus
        Uninitialized = 0
        Started = 1
        RolledBack = 2
        Committed = 3
        Pending = 4
        [Error] = 5
        Proceed = 6
    End Enum

    ''' <summary>What Transaction and SubTransaction share: the document, the status and the model at the start.</summary>
    Public MustInherit Class TransactionBase
        Friend ReadOnly mDoc As Document
        Friend mName As String
        Friend mStatus As TransactionStatus = TransactionStatus.Uninitialized
        Friend mState As ModelState

        Friend Sub New(document As Document, name As String)
            mDoc = document
            mName = name
        End Sub

        ''' <summary>Keeps the model as it is now and marks the start.</summary>
        Friend Sub MarkStarted()
            mState = New ModelState(mDoc)
            mStatus = TransactionStatus.Started
        End Sub

        ''' <summary>Marks the end (Committed or RolledBack); a rollback first puts the model back as it was at the start.</summary>
        Friend Sub MarkEnded(status As TransactionStatus)
            If status = TransactionStatus.RolledBack Then mState.Restore(mDoc)
            mState = Nothing
            mStatus = status
        End Sub

        Public Function GetStatus() As TransactionStatus
            Return mStatus
        End Function
        Public Function HasStarted() As Boolean
            Return mStatus <> TransactionStatus.Uninitialized
        End Function
        Public Function HasEnded() As Boolean
            Return mStatus = TransactionStatus.Committed OrElse mStatus = TransactionStatus.RolledBack
        End Function
    End Class

    Public Class Transaction
        Inherits TransactionBase
        Implements IDisposable

        Public Sub New(document As Document, name As String)
            MyBase.New(document, name)
        End Sub

        Public Function GetName() As String
            Return mName
        End Function
        Public Sub SetName(name As String)
            mName = name
        End Sub
        ''' <summary>
        ''' This is always True here, whereas Revit's Transaction reports False once it has been
        ''' disposed.
        ''' </summary>
        Public ReadOnly Property IsValidObject As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function Start(name As String) As TransactionStatus
            mName = name
            Return Start()
        End Function

        Public Function Start() As TransactionStatus
            If String.IsNullOrEmpty(mName) Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("A transaction needs a name to start.")
            If mStatus = TransactionStatus.Started Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has already started.")
            If mDoc.OpenTransaction IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("Another transaction is already open in the document.")
            MarkStarted()
            mDoc.OpenTransaction = Me
            mDoc.Touched.Clear()
            Return mStatus
        End Function

        Private Sub CheckOpen()
            If mStatus <> TransactionStatus.Started Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.")
            If mDoc.OpenSubTransactions > 0 Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("A sub-transaction is still open.")
        End Sub

        Private Sub Finish(status As TransactionStatus)
            MarkEnded(status)
            mDoc.OpenTransaction = Nothing
            mDoc.Touched.Clear()
        End Sub

        Public Function Commit() As TransactionStatus
            CheckOpen()
            UpdaterRegistry.RunFor(mDoc, mState.Ids)
            Dim before = mState.Ids
            Dim now = New HashSet(Of ElementId)(mDoc.Elements.Values.Select(Function(e) e.Id))
            Dim added = now.Where(Function(i) Not before.Contains(i)).ToList()
            Dim anyDeleted = before.Any(Function(i) Not now.Contains(i))
            Dim modified = mDoc.Touched.Where(Function(i) now.Contains(i) AndAlso before.Contains(i)).ToList()
            Finish(TransactionStatus.Committed)
            If added.Count + modified.Count > 0 OrElse anyDeleted Then
                mDoc.IsModified = True
                mDoc.Application.RaiseDocumentChanged(New Autodesk.Revit.DB.Events.DocumentChangedEventArgs(mDoc, New List(Of String) From {mName}, added, modified))
            End If
            Return mStatus
        End Function

        Public Function RollBack() As TransactionStatus
            CheckOpen()
            Finish(TransactionStatus.RolledBack)
            Return mStatus
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mStatus = TransactionStatus.Started Then
                mDoc.OpenSubTransactions = 0
                RollBack()
            End If
        End Sub
    End Class

    ''' <summary>A part of an open transaction that can be rolled back alone.</summary>
    Public Class SubTransaction
        Inherits TransactionBase
        Implements IDisposable

        Public Sub New(document As Document)
            MyBase.New(document, Nothing)
        End Sub

        ''' <summary>
        ''' A second Start on a running sub-transaction is not refused here: it takes a new snapshot
        ''' and raises the open count again. Revit throws when the sub-transaction has already
        ''' started.
        ''' </summary>
        Public Function Start() As TransactionStatus
            If mDoc.OpenTransaction Is Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("A sub-transaction needs an open transaction.")
            MarkStarted()
            mDoc.OpenSubTransactions += 1
            Return mStatus
        End Function

        Private Function Finish(status As TransactionStatus) As TransactionStatus
            If mStatus <> TransactionStatus.Started Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The sub-transaction has not been started.")
            MarkEnded(status)
            mDoc.OpenSubTransactions -= 1
            Return mStatus
        End Function

        Public Function Commit() As TransactionStatus
            Return Finish(TransactionStatus.Committed)
        End Function

        Public Function RollBack() As TransactionStatus
            Return Finish(TransactionStatus.RolledBack)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mStatus = TransactionStatus.Started Then RollBack()
        End Sub
    End Class

End Namespace
