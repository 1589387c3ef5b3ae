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
            Me.ContextType = contextType
            Me.Name = name
            If contextType <> ContextType.Machine Then Throw New PrincipalServerDownException("The server could not be contacted.")
        End Sub

        Public ReadOnly Property ContextType As ContextType
        Public ReadOnly Property Name As String

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A directory entry; a machine context holds no users here, so nothing is found.</summary>
    Public MustInherit Class Principal
        Implements IDisposable

        Private ReadOnly mExtensions As New Dictionary(Of String, Object())

        Protected Sub New()
        End Sub

        Public Property Context As PrincipalContext

        Protected Function ExtensionGet(attribute As String) As Object()
            Dim values As Object() = Nothing
            Return If(mExtensions.TryGetValue(attribute, values), values, New Object() {})
        End Function

        Protected Sub ExtensionSet(attribute As String, value As Object)
            mExtensions(attribute) = New Object() {value}
        End Sub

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
            Me.Context = context
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class DirectoryRdnPrefixAttribute
        Inherits Attribute
        Public Sub New(rdnPrefix As String)
            Me.RdnPrefix = rdnPrefix
        End Sub
        Public ReadOnly Property RdnPrefix As String
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class DirectoryObjectClassAttribute
        Inherits Attribute
        Public Sub New(objectClass As String)
            Me.ObjectClass = objectClass
        End Sub
        Public ReadOnly Property ObjectClass As String
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class DirectoryPropertyAttribute
        Inherits Attribute
        Public Sub New(schemaAttributeName As String)
            Me.SchemaAttributeName = schemaAttributeName
        End Sub
        Public ReadOnly Property SchemaAttributeName As String
    End Class

End Namespace
