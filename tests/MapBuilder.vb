''' <summary>
''' Builds a map on an AddFlow canvas the way the program does (cMapManager) and runs it through
''' cMapProcessor, keeping every task feedback line.
''' </summary>
Public Class MapBuilder
    Public ReadOnly Flow As New AddFlow
    Public ReadOnly Manager As FileSavvy.cMapManager
    Public ReadOnly Log As New List(Of String)
    Public ReadOnly Processor As cMapProcessor

    Public Sub New()
        Manager = New FileSavvy.cMapManager(Flow)
        Processor = New cMapProcessor(Flow)
        Processor.TaskFeedback = Sub(sTask, sMessage, sTime, sDetail, eStatus)
                                     SyncLock Log
                                         Log.Add(sTask & "|" & sMessage & "|" & sDetail & "|" & eStatus.ToString)
                                     End SyncLock
                                 End Sub
    End Sub

    ''' <summary>Adds a step; the configure action sets its properties as the property grid would.</summary>
    Public Function Add(Of T As cBaseNode)(Optional ByVal sDisplayText As String = Nothing, Optional ByVal fConfigure As Action(Of T) = Nothing, Optional ByVal sDefault As String = "") As Node
        Dim oNode As Node = Manager.AddGenericNode(GetType(T), 0, 0, sDefault)
        If fConfigure IsNot Nothing Then fConfigure(CType(oNode.Tag, T))
        If sDisplayText IsNot Nothing Then CType(oNode.Tag, cBaseNode).DisplayText = sDisplayText
        Return oNode
    End Function

    Public Function Link(ByVal eType As cBaseLink.eLinkType, ByVal oFrom As Node, ByVal oTo As Node) As cBaseLink
        Return CType(Manager.AddGenericLink(eType, oFrom, oTo).Tag, cBaseLink)
    End Function

    Public Sub Run()
        Processor.Process()
    End Sub

    ''' <summary>The tasks that reported, in order, as "task:status".</summary>
    Public Function Tasks() As String()
        SyncLock Log
            Return Log.Select(Function(s) s.Split("|"c)).Select(Function(a) a(0) & ":" & a(3)).ToArray()
        End SyncLock
    End Function

    ''' <summary>A step that marks in the log that it ran.</summary>
    Public Function Marker(ByVal sName As String) As Node
        Return Add(Of cTimerEvent)(sName, Sub(t) t.Timeout = 0)
    End Function
End Class

''' <summary>A fresh temporary folder for one test.</summary>
Public Class TempFolder
    Implements IDisposable
    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "fstest_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path)
    End Sub

    Public Function File(ByVal sName As String, Optional ByVal sContent As String = "content") As String
        Dim sFile As String = IO.Path.Combine(Path, sName)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
        IO.File.WriteAllText(sFile, sContent)
        Return sFile
    End Function

    Public Function Child(ByVal sName As String) As String
        Return IO.Path.Combine(Path, sName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Path, True)
        Catch
        End Try
    End Sub
End Class
