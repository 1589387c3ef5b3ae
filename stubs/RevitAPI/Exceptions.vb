' Stand-in for the host API's Autodesk.Revit.Exceptions: the exceptions its calls throw.
Namespace Autodesk.Revit.Exceptions

    ''' <summary>
    ''' These derive from .NET's own exception types, so catching System.ArgumentException catches
    ''' them here; Revit's own derive from its ApplicationException instead.
    ''' </summary>
    Public Class ArgumentException
        Inherits System.ArgumentException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ArgumentsInconsistentException
        Inherits ArgumentException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ArgumentNullException
        Inherits System.ArgumentNullException
        Public Sub New(paramName As String)
            MyBase.New(paramName)
        End Sub
    End Class

    Public Class InvalidOperationException
        Inherits System.InvalidOperationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A change to a document made with no transaction open.</summary>
    Public Class ModificationOutsideTransactionException
        Inherits InvalidOperationException
        Public Sub New()
            MyBase.New("Attempt to modify the model outside of transaction.")
        End Sub
    End Class

    ''' <summary>The user cancelled a pick.</summary>
    Public Class OperationCanceledException
        Inherits System.OperationCanceledException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
