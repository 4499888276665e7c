' Stand-in for the site's profile store: Mono's SqliteProfileProvider fails on every save and the
' SqlProfileProvider needs SQL Server. Keeps each user's profile values in the memory of the site.
Imports System.Collections.Concurrent
Imports System.Configuration
Imports System.Web.Profile

Public Class StubProfileProvider
    Inherits ProfileProvider

    ''' <summary>
    ''' Values live only in this process's memory, keyed as user name + "/" + property name, and are
    ''' lost when the site restarts, unlike SqlProfileProvider, which keeps them in its database.
    ''' </summary>
    Private Shared ReadOnly _values As New ConcurrentDictionary(Of String, Object)

    Public Overrides Property ApplicationName() As String

    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim values As New SettingsPropertyValueCollection()
        For Each setting As SettingsProperty In collection
            Dim value As New SettingsPropertyValue(setting)
            Dim stored As Object = Nothing
            If _values.TryGetValue(context("UserName") & "/" & setting.Name, stored) Then
                value.PropertyValue = stored
            End If
            values.Add(value)
        Next
        Return values
    End Function

    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)
        For Each value As SettingsPropertyValue In collection
            _values(context("UserName") & "/" & value.Name) = value.PropertyValue
        Next
    End Sub

    Public Overrides Function DeleteProfiles(ByVal profiles As ProfileInfoCollection) As Integer
        ' Every delete, count and search member here throws NotSupportedException, whereas
        ' SqlProfileProvider carries them out against its store.
        Throw New NotSupportedException()
    End Function

    Public Overrides Function DeleteProfiles(ByVal usernames() As String) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function DeleteInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetNumberOfInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetAllProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetAllInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function FindProfilesByUserName(ByVal authenticationOption As ProfileAuthenticationOption, ByVal usernameToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function FindInactiveProfilesByUserName(ByVal authenticationOption As ProfileAuthenticationOption, ByVal usernameToMatch As String, ByVal userInactiveSinceDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

End Class
