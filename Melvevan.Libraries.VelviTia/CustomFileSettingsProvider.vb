' Stores settings as an XML file whose path Initialize fixes, so Initialize must run before the
' other methods. SetPropertyValues rewrites the whole file, and GetPropertyValues reads it back
' into a table from the same CreateDataTable, matching rows to properties by name.
Imports System.Configuration

Public Class CustomFileSettingsProvider
    Inherits Melvevan.Libraries.VelviTia.CustomSettings.cBaseSettingsProvider

    Private m_sFile As String

    Public Overloads Overrides Sub Initialize(ByVal name As [String], ByVal col As Collections.Specialized.NameValueCollection)
        MyBase.Initialize(ApplicationName, col)
        m_sFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        m_sFile += "\" + GetCompanyName()
        m_sFile += "\" + ApplicationName + "\user.config"
    End Sub

    Public Overloads Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
        ' A value with no serialized form gets no row, so it is absent from the file and unset on
        ' the next read. A repeated name breaks the table's key and throws.
        Dim dtStore As DataTable = CreateDataTable()
        Dim row As DataRow
        For Each prop As SettingsPropertyValue In propvals
            If Not IsNothing(prop.SerializedValue) Then
                row = dtStore.NewRow
                row("SerializedValue") = prop.SerializedValue
                row("Name") = prop.Name
                dtStore.Rows.Add(row)
            End If
        Next
        ' The company and application folders may not exist before the first save.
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
                ' Parse errors are swallowed, so any row that was not loaded leaves its property
                ' without a serialized value instead of raising an error.
                dtStore.ReadXml(m_sFile)
            Catch
            End Try
        End If

        Dim prop As SettingsProperty
        Dim spv As SettingsPropertyValue
        For Each prop In props
            spv = New SettingsPropertyValue(prop)
            ' The value comes from storage rather than from a change, so it starts clean.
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
        ' Making Name the primary key lets Rows.Find look up rows by name.
        dtStore.Constraints.Add("PK", pkcol, True)

        ' Return the new DataTable
        Return dtStore

    End Function

End Class
