' Persists settings to a user.config XML file under the roaming application data folder, in a
' subfolder per company and application. Initialize builds the path once, so SetPropertyValues and
' GetPropertyValues depend on it having run. Saving replaces the file with one row per serialized
' value, and loading reads those rows back and pairs them with the requested properties by Name.
' Both methods get their table from CreateDataTable, so the columns written always match the
' columns read.
Imports System.Configuration

Namespace CustomSettings
    Public Class UserFileSettingsProvider
        Inherits cBaseSettingsProvider

        Private m_sFile As String

        Public Overloads Overrides Sub Initialize(ByVal name As [String], ByVal col As Collections.Specialized.NameValueCollection)
            MyBase.Initialize(ApplicationName, col)
            m_sFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            m_sFile = IO.Path.Combine(m_sFile, GetCompanyName())
            m_sFile = IO.Path.Combine(m_sFile, ApplicationName)
            m_sFile = IO.Path.Combine(m_sFile, "user.config")
        End Sub

        Public Overloads Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
            Dim dtStore As DataTable = CreateDataTable()
            Dim row As DataRow
            For Each prop As SettingsPropertyValue In propvals
                ' Properties whose serialized value is Nothing are dropped, so after this save
                ' they load with no stored value.
                If Not IsNothing(prop.SerializedValue) Then
                    row = dtStore.NewRow
                    row("SerializedValue") = prop.SerializedValue
                    row("Name") = prop.Name
                    ' Name is the table's primary key, so two values with the same name make Add
                    ' throw before anything is written.
                    dtStore.Rows.Add(row)
                End If
            Next
            ' The folders are created first, because the file cannot be written into a directory
            ' that does not exist yet.
            IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(m_sFile))
            If System.IO.File.Exists(m_sFile) Then
                System.IO.File.Delete(m_sFile)
            End If
            dtStore.WriteXml(m_sFile)
        End Sub

        Public Overloads Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal props As SettingsPropertyCollection) As SettingsPropertyValueCollection

            Dim svc As SettingsPropertyValueCollection = New SettingsPropertyValueCollection()
            Dim dtStore As DataTable = CreateDataTable()

            If System.IO.File.Exists(m_sFile) Then
                Try
                    ' Any read error is ignored. Rows not loaded simply fail the lookup below, and
                    ' the file is left as it is.
                    dtStore.ReadXml(m_sFile)
                Catch
                End Try
            End If

            Dim prop As SettingsProperty
            Dim spv As SettingsPropertyValue
            ' Only the requested properties are returned; rows in the file with other names are
            ' skipped.
            For Each prop In props
                spv = New SettingsPropertyValue(prop)
                spv.IsDirty = False
                Dim row As DataRow = dtStore.Rows.Find(prop.Name)
                If Not IsNothing(row) Then
                    spv.SerializedValue = row("SerializedValue")
                End If
                svc.Add(spv)
            Next
            Return svc
        End Function

        Private Function CreateDataTable() As DataTable

            Dim dtStore As DataTable = New DataTable("Settings")
            Dim pkcol As DataColumn = dtStore.Columns.Add("Name", GetType(String))
            dtStore.Columns.Add("SerializedValue", GetType(String))
            ' The third argument marks this unique constraint as the primary key, which Rows.Find
            ' in GetPropertyValues requires.
            dtStore.Constraints.Add("PK", pkcol, True)

            ' Return the new DataTable
            Return dtStore

        End Function
    End Class

End Namespace
