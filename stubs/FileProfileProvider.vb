' Stand-in for the profile store (ASP.NET's SQL Server profile database, which can't be had). It
' keeps each user's values as attributes of <profile user="name"> in App_Data/profiles.xml under
' the site's folder, where a test or a person can set them.
Public Class FileProfileProvider
    Inherits ProfileProvider

    Private Shared ReadOnly Gate As New Object

    Public Overrides Property ApplicationName As String

    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal properties As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim values As New SettingsPropertyValueCollection
        Dim profile As XElement = Find(Load(), context)
        For Each setting As SettingsProperty In properties
            Dim value As New SettingsPropertyValue(setting)
            If profile IsNot Nothing AndAlso profile.Attribute(setting.Name) IsNot Nothing Then
                ' Each value is converted from the attribute text with Convert.ChangeType, and the
                ' property's SerializeAs setting is ignored, which SqlProfileProvider honours.
                value.PropertyValue = Convert.ChangeType(profile.Attribute(setting.Name).Value, setting.PropertyType)
                value.IsDirty = False
            End If
            values.Add(value)
        Next
        Return values
    End Function

    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal values As SettingsPropertyValueCollection)
        SyncLock Gate
            Dim profiles As XElement = Load()
            Dim profile As XElement = Find(profiles, context)
            If profile Is Nothing Then
                profile = <profile user=<%= context("UserName") %>/>
                profiles.Add(profile)
            End If
            For Each value As SettingsPropertyValue In values
                If value.IsDirty Then profile.SetAttributeValue(value.Name, value.PropertyValue)
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(ProfilesFile))
            ' The whole file is rewritten and no activity dates are kept, unlike
            ' SqlProfileProvider, which records each profile's last activity and update times.
            profiles.Save(ProfilesFile)
        End SyncLock
    End Sub

    Private Shared ReadOnly Property ProfilesFile As String
        Get
            Return Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "App_Data", "profiles.xml")
        End Get
    End Property

    Private Shared Function Load() As XElement
        Return If(File.Exists(ProfilesFile), XElement.Load(ProfilesFile), <profiles/>)
    End Function

    Private Shared Function Find(ByVal profiles As XElement, ByVal context As SettingsContext) As XElement
        Return profiles.<profile>.FirstOrDefault(Function(p) p.@user = CStr(context("UserName")))
    End Function

    ' Managing profiles is not part of the site.
    Public Overrides Function DeleteProfiles(ByVal profiles As ProfileInfoCollection) As Integer
        ' Throws here, unlike SqlProfileProvider, which deletes the given profiles and returns how
        ' many it removed.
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
