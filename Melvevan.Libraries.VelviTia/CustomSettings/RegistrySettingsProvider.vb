Imports System
Imports System.Configuration
Imports System.Collections.Specialized
Imports System.Collections
Imports Microsoft.Win32

Namespace CustomSettings
    ''' <summary>
    ''' Writes each setting as a named value under Software\company\application in the registry.
    ''' </summary>
    Public Class RegistrySettingsProvider
        Inherits cBaseSettingsProvider

        ''' <summary>
        ''' Initialize the settings provider.
        ''' </summary>
        ''' <param name="name">Our settings provider name.</param>
        ''' <param name="col">Collection of settings provider properties.</param>
        Public Overloads Overrides Sub Initialize(ByVal name As [String], ByVal col As Collections.Specialized.NameValueCollection)
            MyBase.Initialize(ApplicationName, col)
        End Sub

        ''' <summary>
        ''' Set the property values.
        ''' </summary>
        ''' <param name="context">Current settings context.</param>
        ''' <param name="propvals">Collection of current property values.</param>
        Public Overloads Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
            For Each prop As SettingsPropertyValue In propvals
                ' Null values are skipped, so an earlier value under the same name stays in the
                ' registry unchanged. Application-scoped settings are read-only and never written.
                If Not IsNothing(prop.SerializedValue) AndAlso IsUserScoped(prop.Property) Then
                    Using rk As RegistryKey = GetRegKey(prop.Property)
                        rk.SetValue(prop.Name, prop.SerializedValue)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>
        ''' Get the property values.
        ''' </summary>
        ''' <param name="context">Current settings context.</param>
        ''' <param name="props">Collection of settings properties.</param>
        ''' <returns>The collection of property values.</returns>
        Public Overloads Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal props As SettingsPropertyCollection) As SettingsPropertyValueCollection
            ' Create a new collection of settingsproperty values.
            Dim svc As SettingsPropertyValueCollection = New SettingsPropertyValueCollection

            For Each prop As SettingsProperty In props
                Dim spv As SettingsPropertyValue = New SettingsPropertyValue(prop)
                spv.IsDirty = False
                ' GetValue returns Nothing when the name is absent, and GetRegKey returns Nothing
                ' when the machine-wide key is absent, so a property that was never saved gets no
                ' serialized value.
                Using rk As RegistryKey = GetRegKey(prop)
                    If Not IsNothing(rk) Then spv.SerializedValue = rk.GetValue(prop.Name)
                End Using
                svc.Add(spv)
            Next

            ' Return the values.
            Return svc
        End Function

        ''' <summary>
        ''' Get the registry key.
        ''' </summary>
        ''' <param name="prop">Current settings property.</param>
        ''' <returns>Microsoft.Win32.Registry key.</returns>
        Private Function GetRegKey(ByVal prop As SettingsProperty) As Microsoft.Win32.RegistryKey
            Dim rk As Microsoft.Win32.RegistryKey
            ' If the property has a UserScoped attribute,
            ' the use the current (HKEY_CURRENT_USER) registry.
            ' Otherwise, use the local machine (HKEY_LOCAL_MACHINE) registry.
            If IsUserScoped(prop) Then
                rk = Microsoft.Win32.Registry.CurrentUser
            Else
                ' Writing under HKEY_LOCAL_MACHINE normally needs administrative rights, so the
                ' machine-wide key is only opened for reading, and is Nothing when it is absent.
                rk = Microsoft.Win32.Registry.LocalMachine
                Return rk.OpenSubKey(GetSubKeyPath())
            End If
            ' CreateSubKey opens the key if it exists and creates it otherwise, so even reading
            ' creates the user's key.
            Return rk.CreateSubKey(GetSubKeyPath())
        End Function

        ''' <summary>
        ''' Get our registry subkey path.
        ''' </summary>
        ''' <returns>Returns the registry subkey path.</returns>
        Private Function GetSubKeyPath() As String
            ' For example, "Software\" + company + "\" + application. Both parts come from the
            ' base provider.
            Return "Software\" & GetCompanyName() & "\" & ApplicationName
        End Function
    End Class

End Namespace
