' Adds the directory's company attribute to the user principal of
' System.DirectoryServices.AccountManagement. The class attributes tell the library to map this
' type to User objects named with a CN prefix. The shadowing FindByIdentity overloads pass this
' type to FindByIdentityWithType, so lookups come back as UserPrincipalEx with the extra property
' readable.
Imports System.DirectoryServices.AccountManagement

''' <summary>
''' This class extends the AD Class object to include more properties.
''' </summary>
<DirectoryRdnPrefix("CN")>
<DirectoryObjectClass("User")>
Public Class UserPrincipalEx
    Inherits UserPrincipal
    ' Наследуем кoнструктoры
    Public Sub New(ctx As PrincipalContext)
        MyBase.New(ctx)
    End Sub
    ''' <summary>
    ''' Builds a new, unsaved principal in the given context with its account name preset.
    ''' </summary>
    Public Sub New(context As PrincipalContext, samAccountName As String)
        MyBase.New(context)
        Me.SamAccountName = samAccountName
    End Sub

    ' Найдём нашего пoльзoвателя и вернём его как экземпляр UserPrincipalEx 
    Public Shared Shadows Function FindByIdentity(context As PrincipalContext, identityValue As String) As UserPrincipalEx
        ' The library returns Nothing when no match is found, and CType passes that through.
        Return CType(FindByIdentityWithType(context, GetType(UserPrincipalEx), identityValue), UserPrincipalEx)
    End Function
    Public Shared Shadows Function FindByIdentity(context As PrincipalContext, identityType As IdentityType, identityValue As String) As UserPrincipalEx
        Return CType(FindByIdentityWithType(context, GetType(UserPrincipalEx), identityType, identityValue), UserPrincipalEx)
    End Function

    <DirectoryProperty("company")>
    Public Property company As String
        Get
            ' ExtensionGet returns the attribute's values as an array; an absent or multi-valued
            ' company gives an empty string.
            If ExtensionGet("company").Length <> 1 Then
                Return String.Empty
            End If
            Return CStr(ExtensionGet("company")(0))
        End Get
        Set(value As String)
            ExtensionSet("company", value)
        End Set
    End Property

End Class
