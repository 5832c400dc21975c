Imports System.Configuration

Namespace CustomSettings
    ''' <summary>
    ''' Base of the settings providers: names the application and company whose settings they
    ''' keep, and tells user-scoped settings from application-scoped ones.
    ''' </summary>
    Public MustInherit Class cBaseSettingsProvider
        Inherits SettingsProvider

        Public Overrides Property ApplicationName() As String
            Get
                Return System.Windows.Forms.Application.ProductName
            End Get
            Set(ByVal value As String)
                ' The name always comes from the running application.
            End Set
        End Property

        Protected Function GetCompanyName() As String
            Return System.Windows.Forms.Application.CompanyName
        End Function

        Protected Function IsUserScoped(ByVal prop As SettingsProperty) As Boolean
            Return prop.Attributes.ContainsKey(GetType(UserScopedSettingAttribute))
        End Function

    End Class

End Namespace
