''' <summary>
''' cMapPersistence saving a map with every kind of step and link and loading it back.
''' </summary>
Public Class PersistenceTests

    ''' <summary>
    ''' Eighteen step kinds in a fixed order that the indices below rely on: 1 is the file step, 2
    ''' the folder, 12 the file system event and 17 the variable. The main window tests reuse this
    ''' list.
    ''' </summary>
    Friend Shared ReadOnly StepTypes As Type() = {GetType(cStartEvent), GetType(cFileNode), GetType(cFolderNode), GetType(cZIP),
        GetType(cExtraction), GetType(cFTPFolder), GetType(cDelete), GetType(cEmail), GetType(cWebDownload), GetType(cCommandPrompt),
        GetType(cLaunch), GetType(cFileParser), GetType(cFileSystemEvent), GetType(cTimerEvent), GetType(cQuestion), GetType(cAlert),
        GetType(cInput), GetType(cVariable)}

    <Fact>
    Public Sub SavesAndLoadsEveryStepAndLinkWithTheirSettings()
        Using t As New TempFolder
            Dim m As New MapBuilder
            Dim lstNodes As New List(Of Node)
            For Each oType As Type In StepTypes
                lstNodes.Add(m.Manager.AddGenericNode(oType, 0, 0))
            Next
            ' These values are set away from their defaults so the load can show they were saved;
            ' the short path must come back exactly as written.
            CType(lstNodes(1).Tag, cFileNode).FileName = "C:\PROGRA~1\app.log"
            CType(lstNodes(2).Tag, cFolderNode).Filter = "*.log"
            CType(lstNodes(12).Tag, cFileSystemEvent).TimeOut = 1234
            CType(lstNodes(17).Tag, cVariable).Name = "Kept"
            ' Distinct drops repeated values, since GetValues lists one entry per enum name. Link
            ' i joins step i to step i+1, so each type gets one link, with Order i+1, Disabled
            ' only on i = 2 and MaxProcessingCount i, making every link's values differ.
            Dim eTypes() As cBaseLink.eLinkType = CType([Enum].GetValues(GetType(cBaseLink.eLinkType)), cBaseLink.eLinkType()).Distinct().ToArray()
            For i As Integer = 0 To eTypes.Length - 1
                With m.Link(eTypes(i), lstNodes(i), lstNodes(i + 1))
                    .Order = i + 1
                    .Disabled = (i = 2)
                    .MaxProcessingCount = i
                End With
            Next
            Dim sFile As String = t.Child("map.fsm")
            ' Call lets a method be invoked on a New expression as a statement.
            Call New cMapPersistence(m.Flow).SaveMap(sFile)

            ' A fresh canvas is used, so everything found afterwards was read from the file.
            Dim oLoaded As New AddFlow
            Dim oPersistence As New cMapPersistence(oLoaded)
            oPersistence.LoadMap(sFile)
            Assert.Equal(sFile, oPersistence.FileName)
            Dim lstLoaded As List(Of Node) = oLoaded.Nodes.ToList()
            ' Node order survives the round trip, and the file step's two actions are rebuilt.
            Assert.Equal(StepTypes, lstLoaded.Select(Function(n) n.Tag.GetType()).ToArray())
            Assert.Equal("C:\PROGRA~1\app.log", CType(lstLoaded(1).Tag, cFileNode).FileName)
            Assert.Equal("*.log", CType(lstLoaded(2).Tag, cFolderNode).Filter)
            Assert.Equal(1234, CType(lstLoaded(12).Tag, cFileSystemEvent).TimeOut)
            Assert.Equal("Kept", CType(lstLoaded(17).Tag, cVariable).Name)
            Assert.Equal(2, CType(lstLoaded(1).Tag, cBaseNode).Actions.Count)
            For i As Integer = 0 To eTypes.Length - 1
                ' Each step from 0 to eTypes.Length - 1 has exactly one outgoing link, so
                ' OutLinks(0) is the one made above.
                Dim oLink As Link = lstLoaded(i).OutLinks(0)
                Dim oBaseLink As cBaseLink = CType(oLink.Tag, cBaseLink)
                Assert.Same(lstLoaded(i + 1), oLink.Dst)
                Assert.Equal(eTypes(i), oBaseLink.LinkType)
                Assert.Equal(i + 1, oBaseLink.Order)
                Assert.Equal(i = 2, oBaseLink.Disabled)
                Assert.Equal(i, oBaseLink.MaxProcessingCount)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RefusesATypeOutsideTheEngine()
        Using t As New TempFolder
            Dim oFlow As New AddFlow
            ' SaveMap accepts a node whose Tag is a plain string, but LoadMap of that file throws
            ' InvalidDataException.
            oFlow.Nodes.Add(0, 0, 60, 40).Tag = "not a step"
            Dim sFile As String = t.Child("bad.fsm")
            Call New cMapPersistence(oFlow).SaveMap(sFile)
            Assert.Throws(Of InvalidDataException)(Sub() Call New cMapPersistence(New AddFlow).LoadMap(sFile))
        End Using
    End Sub

End Class
