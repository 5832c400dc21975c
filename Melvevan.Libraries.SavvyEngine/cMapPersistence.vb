' Saves and loads an AddFlow diagram as XML, together with the engine objects held in each item's
' Tag. SaveMap XML-serializes every Tag into that item's Url as the type name, then '~', then the
' XML, just before FlowToXML writes the file, and clears Url again afterwards. LoadMap reads the
' file with XMLToFlow and turns each non-empty Url back into a Tag. FileName records the path of
' the last load or save.
Imports Lassalle.XMLFlow.Serial
Imports System.Xml
Imports Lassalle.Flow
Imports System.Xml.Serialization
Imports System.IO

Public Class cMapPersistence

#Region "Member Vars"
    Private m_oFlow As AddFlow
    Private m_sFileName As String
#End Region

#Region "Properties"
    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal Value As String)
            m_sFileName = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal oFlow As AddFlow)
        m_oFlow = oFlow
    End Sub
#End Region

#Region "Public Methods"
    Public Function LoadMap(ByVal sFileName As String) As Boolean
        Dim oItem As Item
        Dim sParts() As String

        ' If the file is missing, the flow is left untouched and the function returns the Boolean
        ' default, False.
        If File.Exists(sFileName) = True Then

            m_sFileName = sFileName
            ' The old items are cleared before reading starts, so if reading throws, the old
            ' diagram is already gone.
            m_oFlow.Items.Clear()
            ' Using closes the file even when reading it fails.
            Using oStream As New XmlTextReader(sFileName)
                ' With no resolver set, the reader does not fetch any external DTDs or entities
                ' that the file references.
                oStream.XmlResolver = Nothing
                XMLToFlow(oStream, m_oFlow)
            End Using
            For Each oItem In m_oFlow.Items
                If oItem.Url <> "" Then
                    ' Url holds the type name and the serialized Tag, separated by '~' as SaveMap
                    ' writes them. Part 0 is the type and part 1 is the XML, which may itself
                    ' hold '~', so only the first one splits.
                    sParts = oItem.Url.Split("~".ToCharArray, 2)
                    oItem.Tag = DeserializeObject(sParts(1), sParts(0))
                    oItem.Url = ""
                End If
                If TypeOf oItem Is Lassalle.Flow.Node Then
                    ' Action delegates are not part of the stored XML because ActionEvent is
                    ' read-only. Each node's cBaseNode therefore gets InitializeActions after its
                    ' Tag is restored.
                    oItem.OwnerDraw = True
                    If TypeOf oItem.Tag Is cBaseNode Then
                        CType(oItem.Tag, cBaseNode).InitializeActions()
                    End If
                End If
            Next
            Return True
        End If
    End Function
    Public Function SaveMap(ByVal sFileName As String) As Boolean
        Dim oItem As Item

        For Each oItem In m_oFlow.Items
            If IsNothing(oItem.Tag) = False Then
                ' The full type name lets DeserializeObject find the class again. A cLaunch Tag,
                ' for example, is stored as its namespace-qualified class name, then '~', then its
                ' XML. Items without a Tag are left as they are.
                oItem.Url = oItem.Tag.GetType.FullName & "~" & SerializeObject(oItem.Tag)
            End If
        Next

        m_sFileName = sFileName

        ' An existing file with this name is overwritten. Using closes the file even when
        ' writing it fails.
        Using oStream As New XmlTextWriter(sFileName, System.Text.Encoding.UTF8)
            FlowToXML(oStream, m_oFlow)
        End Using
        For Each oItem In m_oFlow.Items
            oItem.Url = ""
        Next
        Return True
    End Function
#End Region

#Region "Private Methods"
    Private Function SerializeObject(ByVal oObj As Object) As String
        Dim oSerializer As XmlSerializer
        Dim sStr As String = ""
        Dim oStream As StringWriter = New StringWriter

        ' A Nothing object serializes to an empty string.
        If IsNothing(oObj) = False Then
            oSerializer = New XmlSerializer(oObj.GetType)
            oSerializer.Serialize(oStream, oObj)
            sStr = oStream.ToString
        End If

        Return sStr
    End Function
    Private Function DeserializeObject(ByVal sStr As String, ByVal sType As String) As Object
        Dim oType As Type = Type.GetType(sType)
        ' Only non-generic types from the assembly that defines cBaseNode are accepted. Any other
        ' name, or one that cannot be resolved, raises InvalidDataException, which stops LoadMap
        ' part way through.
        If IsNothing(oType) = True OrElse oType.Assembly IsNot GetType(cBaseNode).Assembly OrElse oType.IsGenericType = True Then
            Throw New InvalidDataException("Unsupported item type : " & sType)
        End If
        Return DeserializeObject(sStr, oType)
    End Function
    Private Function DeserializeObject(ByVal sStr As String, ByVal oType As Type) As Object
        Dim oStream As StringReader = New StringReader(sStr)
        Dim oSerializer As XmlSerializer = New XmlSerializer(oType)
        Return oSerializer.Deserialize(oStream)
    End Function
#End Region

End Class
