' Stand-in for System.DirectoryServices.AccountManagement (a directory's users, found through a domain
' context). There is no directory server on this machine: opening a domain context fails as it does
' on a machine that can't reach one (PrincipalServerDownException), and callers take their error path.
Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Machine = 0
        Domain = 1
        ApplicationDirectory = 2
    End Enum

    Public Enum IdentityType
        SamAccountName = 0
        Name = 1
        UserPrincipalName = 2
        DistinguishedName = 3
        Sid = 4
        Guid = 5
    End Enum

    Public Class PrincipalServerDownException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PrincipalContext
        Implements IDisposable

        Public Sub New(contextType As ContextType, name As String)
            If contextType <> ContextType.Machine Then Throw New PrincipalServerDownException("The server could not be contacted.")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A directory entry; a machine context holds no users here, so nothing is found.</summary>
    Public MustInherit Class Principal
        Implements IDisposable

        Protected Sub New()
        End Sub

        ''' <summary>The attribute's values: none, as nothing is read from a directory here.</summary>
        Protected Function ExtensionGet(attribute As String) As Object()
            Return New Object() {}
        End Function

        Protected Shared Function FindByIdentityWithType(context As PrincipalContext, principalType As Type, identityType As IdentityType, identityValue As String) As Principal
            If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UserPrincipal
        Inherits Principal

        Public Sub New(context As PrincipalContext)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class DirectoryRdnPrefixAttribute
        Inherits Attribute
        Public Sub New(rdnPrefix As String)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class DirectoryObjectClassAttribute
        Inherits Attribute
        Public Sub New(objectClass As String)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class DirectoryPropertyAttribute
        Inherits Attribute
        Public Sub New(schemaAttributeName As String)
        End Sub
    End Class

End Namespace
