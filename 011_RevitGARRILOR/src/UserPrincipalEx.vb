Imports System.DirectoryServices.AccountManagement

''' <summary>
''' A directory user with the "company" attribute, which GeneralTools.GetOperatingUnit reads.
''' </summary>
<DirectoryRdnPrefix("CN")>
<DirectoryObjectClass("user")>
Public Class UserPrincipalEx
    Inherits UserPrincipal

    Public Sub New(ByVal context As PrincipalContext)
        MyBase.New(context)
    End Sub

    <DirectoryProperty("company")>
    Public ReadOnly Property company As String
        Get
            ' The property reads the attribute's value list and accepts exactly one value; an
            ' attribute with no values or several gives "".
            Dim Values As Object() = ExtensionGet("company")
            If Values.Length <> 1 Then Return ""
            Return CStr(Values(0))
        End Get
    End Property

    ''' <summary>
    ''' This shadows the base lookup: passing this type makes the directory build a UserPrincipalEx,
    ''' so callers can read company from the result.
    ''' </summary>
    Public Shared Shadows Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As UserPrincipalEx
        Return CType(FindByIdentityWithType(context, GetType(UserPrincipalEx), identityType, identityValue), UserPrincipalEx)
    End Function

End Class
