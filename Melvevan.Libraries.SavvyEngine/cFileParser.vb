Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' This class provides the means to rewrite the content of text files.
''' </summary>
<Serializable()> _
Public Class cFileParser
    Inherits cBaseNode
    Public Sub New()
        MyBase.New("Search & Replace", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.File_Parser)
        ' Produces a file path output but does not accept file operations.
        m_bCreatesFSO = True
    End Sub

    ''' <summary>
    ''' This method, is the only class level function that peforms and actions of
    ''' use.
    ''' </summary>
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)

        Dim sFile As String

        Dim sReplaceWith As String = m_sReplaceWith

        ' Also rejects an unset pattern, since Nothing equals "" in VB. This check runs before the
        ' file is touched.
        If m_sSearchFor = "" Then
            Throw New ApplicationException("No 'Search For' values supplied. Cannot parse file.")
        End If

        ' The default "%1" is resolved against the input.
        sFile = cVariableManager.ReplaceVariableStrings(FileName, oInput)

        If IO.File.Exists(sFile) Then
            Dim sContent As String
            ' The whole file is loaded into memory before replacing.
            Using sr As New StreamReader(sFile)
                sContent = sr.ReadToEnd()
            End Using

            ' Resolved without the input object, unlike the file name. Group references work, e.g.
            ' search "(\d+)-(\d+)" with "$2-$1" turns "10-20" into "20-10".
            sReplaceWith = cVariableManager.ReplaceVariableStrings(sReplaceWith)
            sContent = Regex.Replace(sContent, Me.m_sSearchFor, sReplaceWith)
            ' False means truncate rather than append. The file is rewritten even when nothing
            ' matched.
            Using sw As New StreamWriter(sFile, False)
                sw.Write(sContent)
            End Using

            ' Downstream nodes get the same path, now holding the rewritten content.
            oOutput = sFile
            SetTaskSuccess(sFile)

        Else
            SetTaskError("The  file [" & sFile & "] does not exist.")

        End If

    End Sub

    ''' <summary>
    ''' Returns the full path and file name to the file to be opened.
    ''' </summary>
    <DisplayName("File Name")>
    <Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FileName As String = "%1"


    ''' <summary>
    ''' Gets or sets the regular expression to search for.
    ''' </summary>
    <Description("This is the Regular Expression string that you wish to find.")>
    <DisplayName("Search For")>
    Public Property SearchFor As String
        Get
            Return m_sSearchFor
        End Get
        Set(ByVal value As String)
            m_sSearchFor = value
        End Set
    End Property
    Private m_sSearchFor As String

    ''' <summary>
    ''' Return string to replace matched strings with.
    ''' </summary>
    <Description("When a match is found, this string will be used a replacement.")>
    <DisplayName("Replace With")>
    Public Property ReplaceWith As String
        Get
            Return m_sReplaceWith
        End Get
        Set(ByVal value As String)
            m_sReplaceWith = value
        End Set
    End Property
    Private m_sReplaceWith As String

    ''' <summary>
    ''' Internal method used to perform the replace operation.
    ''' </summary>
    Private Function Replace(ByRef sFile As String, ByRef sSearchFor As String, ByRef sReplaceWith As String) As Boolean
        Try
            Dim sContent As String

            Using sr As New StreamReader(sFile)
                sContent = sr.ReadToEnd()
            End Using

            sContent = Regex.Replace(sContent, SearchFor, ReplaceWith)

            Using sw As New StreamWriter(sFile)
                sw.Write(sContent)
            End Using

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

End Class
