''' <summary>
''' The engine's rules, run through cMapProcessor on maps built as the program builds them.
''' </summary>
Public Class EngineTests

    ''' <summary>
    ''' The plain marker is added first and both steps are roots with no in-links, yet the expected
    ''' list needs the start event to report before it, so the order of adding does not decide which
    ''' root runs first.
    ''' </summary>
    <Fact>
    Public Sub StartEventRunsBeforeOtherRoots()
        Dim m As New MapBuilder
        m.Marker("Other root")
        m.Add(Of cStartEvent)("Start")
        m.Run()
        Assert.Equal({"Start:ensSuccess", "Other root:ensSuccess"}, m.Tasks())
    End Sub

    ''' <summary>
    ''' The test runs once per InlineData row. With True, TempFolder.File writes the file; with
    ''' False, Child only builds a path that is never created, and FileMustExist turns that into the
    ''' file step's outcome. The three expected tasks are the file step's own report, exactly one of
    ''' the Success or Failure markers, and the Complete marker, which the PASS link reaches in both
    ''' cases.
    ''' </summary>
    <Theory>
    <InlineData(True, "Success")>
    <InlineData(False, "Failure")>
    Public Sub OutcomeLinksFollowTheStatus(ByVal bFileExists As Boolean, ByVal sExpected As String)
        Using t As New TempFolder
            Dim m As New MapBuilder
            Dim sFile As String = If(bFileExists, t.File("a.txt"), t.Child("missing.txt"))
            ' Display text is left as the manager sets it, and the path goes in through sDefault,
            ' which MapBuilder.Add hands to AddGenericNode.
            Dim oFile As Node = m.Add(Of cFileNode)(Nothing, Sub(f) f.FileMustExist = True, sFile)
            m.Link(cBaseLink.eLinkType.SUCCESS, oFile, m.Marker("Success"))
            m.Link(cBaseLink.eLinkType.FAILURE, oFile, m.Marker("Failure"))
            m.Link(cBaseLink.eLinkType.PASS, oFile, m.Marker("Complete"))
            m.Run()
            Dim sTasks() As String = m.Tasks()
            Assert.Contains(sExpected & ":ensSuccess", sTasks)
            Assert.Contains("Complete:ensSuccess", sTasks)
            Assert.Equal(3, sTasks.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Three chains run in one map: a copy into a folder keeps the file name under that folder, a
    ''' move onto a file step renames the file and leaves no source, and a third copy has a source
    ''' that is locked for the whole run.
    ''' </summary>
    <Fact>
    Public Sub CopyAndMoveLinksHandFilesToFileAndFolderSteps()
        Using t As New TempFolder
            Dim m As New MapBuilder
            Dim sCopySrc As String = t.File("in/copy.txt", "c")
            Dim sMoveSrc As String = t.File("in/move.txt", "m")
            Dim sMoved As String = t.Child("out/renamed.txt")
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFileNode)(, , sCopySrc), m.Add(Of cFolderNode)(, , t.Child("copies")))
            m.Link(cBaseLink.eLinkType.MOVE, m.Add(Of cFileNode)(, , sMoveSrc), m.Add(Of cFileNode)(, , sMoved))
            Dim sLocked As String = t.File("in/locked.txt")
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFileNode)(, , sLocked), m.Add(Of cFolderNode)("Locked", , t.Child("held")))
            ' FileShare.None refuses every other open of the file, including a read that allows
            ' full sharing, until this Using block ends; the lock is gone before the asserts and
            ' before TempFolder deletes the folder.
            Using New FileStream(sLocked, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                m.Run()
            End Using
            ' A file held open that the shadow copy cannot copy either fails its step.
            Assert.DoesNotContain(m.Log, Function(s) s.StartsWith("Locked|") AndAlso s.EndsWith("ensSuccess"))
            ' Log lines read task|message|detail|status, so the Locked prefix picks that folder
            ' step's reports and Last checks its final one.
            Assert.EndsWith("ensFailure", m.Log.Last(Function(s) s.StartsWith("Locked|")))
            Assert.Equal("c", File.ReadAllText(t.Child("copies/copy.txt")))
            Assert.True(File.Exists(sCopySrc))
            Assert.Equal("m", File.ReadAllText(sMoved))
            Assert.False(File.Exists(sMoveSrc))
        End Using
    End Sub

    <Fact>
    Public Sub CopyLinkCopiesAFolderTreeThroughTheFilter()
        Using t As New TempFolder
            Dim m As New MapBuilder
            t.File("tree/a.txt") : t.File("tree/sub/b.txt") : t.File("tree/sub/c.log")
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFolderNode)(, , t.Child("tree")), m.Add(Of cFolderNode)(, Sub(f) f.Filter = "*.txt", t.Child("copy")))
            m.Run()
            Assert.True(File.Exists(t.Child("copy/a.txt")))
            Assert.True(File.Exists(t.Child("copy/sub/b.txt")))
            Assert.False(File.Exists(t.Child("copy/sub/c.log")))

            ' A source folder named with a trailing separator is copied, not emptied.
            Dim m2 As New MapBuilder
            m2.Link(cBaseLink.eLinkType.COPY, m2.Add(Of cFolderNode)(, , t.Child("tree") & "/"), m2.Add(Of cFolderNode)(, , t.Child("copy2")))
            m2.Run()
            ' TempFolder.File writes "content" by default, so reading it back unchanged shows the
            ' source tree was left in place.
            Assert.Equal("content", File.ReadAllText(t.Child("tree/a.txt")))
            Assert.True(File.Exists(t.Child("copy2/sub/b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ANonRecursiveFolderCopiesOnlyItsTopFiles()
        Using t As New TempFolder
            Dim m As New MapBuilder
            t.File("tree/a.txt") : t.File("tree/sub/b.txt")
            ' Recursive set to False on the destination step stops the copy at the top level, so
            ' the sub folder is not even created.
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFolderNode)(, , t.Child("tree")), m.Add(Of cFolderNode)(, Sub(f) f.Recursive = False, t.Child("copy")))
            m.Run()
            Assert.True(File.Exists(t.Child("copy/a.txt")))
            Assert.False(Directory.Exists(t.Child("copy/sub")))
        End Using
    End Sub

    <Fact>
    Public Sub DisabledLinksAndLinksPastTheirCountAreSkipped()
        Dim m As New MapBuilder
        Dim oStart As Node = m.Add(Of cStartEvent)("Start")
        Dim oLoop As Node = m.Marker("Loop")
        m.Link(cBaseLink.eLinkType.PASS, oStart, m.Marker("Disabled")).Disabled = True
        m.Link(cBaseLink.eLinkType.PASS, oStart, oLoop)
        ' Worked count: Loop reports once when reached from Start, then twice more through its own
        ' link, which stops after MaxProcessingCount 2, giving four reports with Start's; the
        ' disabled link's marker never reports.
        m.Link(cBaseLink.eLinkType.PASS, oLoop, oLoop).MaxProcessingCount = 2
        m.Run()
        Assert.Equal({"Start:ensSuccess", "Loop:ensSuccess", "Loop:ensSuccess", "Loop:ensSuccess"}, m.Tasks())
    End Sub

    <Fact>
    Public Sub AWaitingLinkRunsOnlyOnceAllInLinksHaveRun()
        Dim m As New MapBuilder
        Dim oJoin As Node = m.Marker("Join")
        m.Link(cBaseLink.eLinkType.PASS, m.Add(Of cStartEvent)("First"), oJoin)
        m.Link(cBaseLink.eLinkType.PASS, m.Add(Of cStartEvent)("Second"), oJoin)
        m.Link(cBaseLink.eLinkType.PASS, oJoin, m.Marker("After")).WaitsForNodeInLinks = True
        m.Run()
        ' Both start events are roots, and the expected order has Second running before First.
        ' Join reports after each of its two in-links, while the waiting link to After runs only
        ' once, after the second Join report.
        Assert.Equal({"Second:ensSuccess", "Join:ensSuccess", "First:ensSuccess", "Join:ensSuccess", "After:ensSuccess"}, m.Tasks())
    End Sub

    <Fact>
    Public Sub LinksRunInTheirOrder()
        Dim m As New MapBuilder
        Dim oStart As Node = m.Add(Of cStartEvent)("Start")
        ' Order, not the order of adding, decides which link runs first: Second's link was added
        ' first but has Order 2.
        m.Link(cBaseLink.eLinkType.PASS, oStart, m.Marker("Second")).Order = 2
        m.Link(cBaseLink.eLinkType.PASS, oStart, m.Marker("First")).Order = 1
        m.Run()
        Assert.Equal({"Start:ensSuccess", "First:ensSuccess", "Second:ensSuccess"}, m.Tasks())
    End Sub

    <Fact>
    Public Sub AStepThatThrowsFailsWithItsMessage()
        Dim m As New MapBuilder
        ' An unconfigured file parser throws; the exception message becomes the log message, the
        ' step ends ensFailure, and its FAILURE link then leads to Handled as the second task.
        Dim oParser As Node = m.Add(Of cFileParser)("Parser")
        m.Link(cBaseLink.eLinkType.FAILURE, oParser, m.Marker("Handled"))
        m.Run()
        Assert.StartsWith("Parser|No 'Search For' values supplied", m.Log(0))
        Assert.EndsWith("ensFailure", m.Log(0))
        Assert.Equal("Handled:ensSuccess", m.Tasks()(1))
    End Sub

    <Fact>
    Public Sub AcceptsFollowsTheLinkRules()
        Dim oFolder As New cFolderNode
        ' Accepts takes the other step's type and a link type. The main window tests show the same
        ' pairs enabling toolbar buttons: a file with a folder offers Copy, and a start event with
        ' a variable offers Store.
        Assert.True(oFolder.Accepts(GetType(cFileNode), cBaseLink.eLinkType.COPY))
        Assert.False(oFolder.Accepts(GetType(cStartEvent), cBaseLink.eLinkType.MOVE))
        Assert.False(New cTimerEvent().Accepts(GetType(cFileNode), cBaseLink.eLinkType.COPY))
        Assert.False(oFolder.Accepts(GetType(cFileNode), cBaseLink.eLinkType.STORE))
        Assert.True(New cVariable().Accepts(GetType(cStartEvent), cBaseLink.eLinkType.STORE))
        Assert.True(New cTimerEvent().Accepts(GetType(cStartEvent), cBaseLink.eLinkType.FAILURE))
    End Sub

    <Fact>
    Public Sub VariablesAndInputReplacePlaceholders()
        ' cVariableManager keeps its variables in shared state, so the test clears it first and
        ' last. %Dir% takes the variable, %1 the operation's path and %2 the next argument, giving
        ' /data/in.txt x. With no operation, %1 becomes empty, and once cleared, an unknown %Dir%
        ' stays as written.
        cVariableManager.ClearVariables()
        cVariableManager.SetVariable("Dir", "/data")
        Assert.Equal("/data/in.txt x", cVariableManager.ReplaceVariableStrings("%Dir%/%1 %2", New cFSOperation(False, "in.txt"), "x"))
        Assert.Equal("[]", cVariableManager.ReplaceVariableStrings("[%1]"))
        cVariableManager.ClearVariables()
        Assert.Equal("%Dir%", cVariableManager.ReplaceVariableStrings("%Dir%"))
    End Sub

    <Fact>
    Public Sub CloneIsIndependentWithItsOwnActions()
        Dim oFile As New cFileNode With {.FileName = "a.txt"}
        Dim oClone As cFileNode = CType(oFile.Clone(), cFileNode)
        ' The clone must not share state: its new FileName leaves the original alone, and it gets
        ' its own two action objects rather than the original's.
        oClone.FileName = "b.txt"
        Assert.Equal("a.txt", oFile.FileName)
        Assert.Equal(2, oClone.Actions.Count)
        Assert.NotSame(oFile.Actions(0), oClone.Actions(0))
    End Sub

End Class
