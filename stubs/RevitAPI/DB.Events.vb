' Stand-in for the host API's Autodesk.Revit.DB.Events: the event arguments the host raises.
Namespace Autodesk.Revit.DB.Events

    Public MustInherit Class RevitAPIEventArgs
        Inherits EventArgs
    End Class

    Public Class DocumentOpenedEventArgs
        Inherits RevitAPIEventArgs
        Friend Sub New(doc As Document)
            Document = doc
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    Public Class ApplicationInitializedEventArgs
        Inherits RevitAPIEventArgs
    End Class

    ''' <summary>Raised after a transaction is committed: the ids added and modified in it.</summary>
    Public Class DocumentChangedEventArgs
        Inherits RevitAPIEventArgs
        Private ReadOnly mDoc As Document
        Private ReadOnly mAdded, mModified As ICollection(Of ElementId)
        Private ReadOnly mNames As IList(Of String)

        Friend Sub New(doc As Document, names As IList(Of String), added As ICollection(Of ElementId), modified As ICollection(Of ElementId))
            mDoc = doc : mNames = names : mAdded = added : mModified = modified
        End Sub
        Public Function GetDocument() As Document
            Return mDoc
        End Function
        ''' <summary>
        ''' Gives back the collection the constructor got; Revit's DocumentChangedEventArgs also
        ''' reports deleted element ids, which this stub has no method for.
        ''' </summary>
        Public Function GetAddedElementIds() As ICollection(Of ElementId)
            Return mAdded
        End Function
        Public Function GetModifiedElementIds() As ICollection(Of ElementId)
            Return mModified
        End Function
        Public Function GetTransactionNames() As IList(Of String)
            Return mNames
        End Function
    End Class

End Namespace
