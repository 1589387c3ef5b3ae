' Stand-in for the host API's Autodesk.Revit.Attributes: the attributes that add-in classes carry.
Namespace Autodesk.Revit.Attributes

    Public Enum TransactionMode
        Automatic = 0
        Manual = 1
        [ReadOnly] = 2
    End Enum

    Public Enum RegenerationOption
        Automatic = 0
        Manual = 1
    End Enum

    Public Enum JournalingMode
        NoCommandData = 0
        UsingCommandData = 1
    End Enum

    <AttributeUsage(AttributeTargets.Class, Inherited:=False)>
    Public Class TransactionAttribute
        Inherits Attribute
        ''' <summary>
        ''' The mode is not kept. Revit's attribute exposes it again as its Mode property, but this
        ''' stub has no such property.
        ''' </summary>
        Public Sub New(mode As TransactionMode)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class, Inherited:=False)>
    Public Class RegenerationAttribute
        Inherits Attribute
        Public Sub New([option] As RegenerationOption)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class, Inherited:=False)>
    Public Class JournalingAttribute
        Inherits Attribute
        Public Sub New(mode As JournalingMode)
        End Sub
    End Class

End Namespace
