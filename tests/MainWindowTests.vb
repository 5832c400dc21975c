Imports System.Reflection
Imports FileSavvy

''' <summary>
''' The main window driven as a user drives it: the licence nag dismissed, steps dropped from the
''' toolbox, buttons clicked and keys pressed.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' The window under test is made once per test, since xUnit builds a new instance of this class
    ''' for each test.
    ''' </summary>
    Private ReadOnly m_oWindow As frmMain
    ''' <summary>
    ''' Holds the type name and title of every modal form closed by DismissDialogs, in the order
    ''' closed; entry 0 is the licence nag shown while the window starts.
    ''' </summary>
    Private ReadOnly m_lstDialogs As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks only while messages are pumped, which a modal dialog's own
    ''' message loop does, so it can close dialogs that would otherwise block the test.
    ''' </summary>
    Private ReadOnly m_oDismisser As New Timer With {.Interval = 100}
    Private ReadOnly m_oTemp As New TempFolder

    Public Sub New()
        ' The timer starts before the window is made and shown, so the nag raised then gets
        ' closed; DoEvents lets the pending messages run before any test acts.
        AddHandler m_oDismisser.Tick, AddressOf DismissDialogs
        m_oDismisser.Start()
        m_oWindow = New frmMain
        m_oWindow.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Closes any open message box, as a user clicking it away, and notes its title.</summary>
    Private Sub DismissDialogs(ByVal sender As Object, ByVal e As EventArgs)
        ' ToList takes a snapshot because Close removes forms from OpenForms during the loop; the
        ' main window and non-modal forms stay open.
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If oForm IsNot m_oWindow AndAlso oForm.Modal Then
                m_lstDialogs.Add(oForm.GetType().Name & " " & oForm.Text)
                oForm.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped first so no tick fires while the window and temp folder are torn
        ' down.
        m_oDismisser.Stop()
        m_oWindow.Dispose()
        m_oTemp.Dispose()
    End Sub

    Private Sub Raise(ByVal sHandler As String, ByVal e As EventArgs)
        ' Calls a private frmMain event handler by name through reflection, with the canvas as
        ' sender as the control would pass it; for a name with no such handler, GetMethod gives
        ' Nothing and the call throws.
        GetType(frmMain).GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m_oWindow, {m_oWindow.flow, e})
    End Sub

    ''' <summary>Drags data onto the canvas: DragEnter must accept it, then DragDrop takes it.</summary>
    Private Function Drop(ByVal oData As DataObject) As Node()
        ' DragEventArgs carries screen coordinates, so canvas point 40,40 is converted first; the
        ' nodes the drop added are those past the count taken here.
        Dim ptScreen As Point = m_oWindow.flow.PointToScreen(New Point(40, 40))
        Dim iBefore As Integer = m_oWindow.flow.Nodes.Count
        Dim e As New DragEventArgs(oData, 0, ptScreen.X, ptScreen.Y, DragDropEffects.All, DragDropEffects.None)
        Raise("flow_DragEnter", e)
        ' DragEnter must have set Move, or DragDrop would be testing a drop the canvas refused.
        Assert.Equal(DragDropEffects.Move, e.Effect)
        Raise("flow_DragDrop", e)
        Return m_oWindow.flow.Nodes.Skip(iBefore).ToArray()
    End Function

    Private Function AddStep(Of T)() As Node
        ' The DataObject holds the step's Type, as the toolbox drags it, and Single fails unless
        ' exactly one node was added.
        Return Drop(New DataObject(GetType(T))).Single()
    End Function

    ''' <summary>Clicks the items in order (Ctrl+click after the first), as the canvas selects.</summary>
    Private Sub SelectItems(ByVal ParamArray aItems() As Item)
        ' Selection is set on the items directly, then flow_Click is raised so the window updates
        ' its buttons and context menu to that selection.
        m_oWindow.flow.SelectedItems.Clear()
        For Each oItem As Item In aItems
            oItem.Selected = True
        Next
        Raise("flow_Click", EventArgs.Empty)
    End Sub

    Private Function WaitForRunEnd() As Boolean
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        ' Pumps messages every 20 ms until Execute is enabled again, which marks the end of a run,
        ' or until 20 seconds pass; the result tells which came first.
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until m_oWindow.tsbExecute.Enabled OrElse oWatch.ElapsedMilliseconds > 20000
        Return m_oWindow.tsbExecute.Enabled
    End Function

    Private Function LogRows() As String()
        ' Each log row becomes its first two columns joined by |, the task's name and its message.
        Return m_oWindow.lvTaskInfo.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub TheLicenceNagShowsFirstThenTheWindow()
        ' The nag is the first dialog closed, and once the window is shown and idle, Execute is on
        ' and Stop is off.
        Assert.EndsWith(" is not Licensed", m_lstDialogs.First())
        Assert.True(m_oWindow.Visible)
        Assert.True(m_oWindow.tsbExecute.Enabled)
        Assert.False(m_oWindow.tsbStop.Enabled)
    End Sub

    <Fact>
    Public Sub DroppingFromTheToolboxAddsEachKindOfStep()
        ' Every step kind persistence knows is dropped in turn; each node's Tag must be a step of
        ' that type, and the node's text must be that step's DisplayText.
        For Each oType As Type In PersistenceTests.StepTypes
            Dim oNode As Node = Drop(New DataObject(oType)).Single()
            Assert.IsType(oType, oNode.Tag)
            Assert.Equal(CType(oNode.Tag, cBaseNode).DisplayText, oNode.Text)
        Next
    End Sub

    <Fact>
    Public Sub DroppingFilesAndAFolderAddsTheirSteps()
        ' Child("") is the temp folder itself, so the drop holds two files and then a folder,
        ' giving two file steps and then a folder step in the same order, with the second file
        ' placed 85 units right of the first.
        Dim aPaths() As String = {m_oTemp.File("a.txt"), m_oTemp.File("b.txt"), m_oTemp.Child("")}
        Dim aNodes() As Node = Drop(New DataObject(DataFormats.FileDrop, aPaths))
        Assert.Equal(aPaths(0), CType(aNodes(0).Tag, cFileNode).FileName)
        Assert.Equal(aPaths(1), CType(aNodes(1).Tag, cFileNode).FileName)
        Assert.Equal(aPaths(2), CType(aNodes(2).Tag, cFolderNode).Folder)
        Assert.Equal(85, aNodes(1).Location.X - aNodes(0).Location.X)
    End Sub

    <Fact>
    Public Sub LinkButtonsAreOfferedWhereTheStepsAcceptThem()
        Dim oFile As Node = AddStep(Of cFileNode)(), oFolder As Node = AddStep(Of cFolderNode)()
        Dim oStart As Node = AddStep(Of cStartEvent)(), oVariable As Node = AddStep(Of cVariable)()
        With m_oWindow
            SelectItems(oFile, oFolder)
            ' With a file then a folder selected, every link button but Store is offered.
            Assert.True(.tsbCopyAction.Enabled And .tsbMove.Enabled And .tsbComplete.Enabled And .tsbSuccess.Enabled And .tsbError.Enabled)
            Assert.False(.tsbStore.Enabled)
            ' The C key here adds a Copy link, as oFile's links checked below show.
            Raise("flow_KeyUp", New KeyEventArgs(Keys.C))
            .tsbMove.PerformClick()
            SelectItems(oStart, oFolder)
            Assert.False(.tsbCopyAction.Enabled Or .tsbMove.Enabled)
            ' With Copy disabled for a start event and a folder, the same key adds nothing, so the
            ' start step's links below hold no Copy.
            Raise("flow_KeyUp", New KeyEventArgs(Keys.C))
            .tsbComplete.PerformClick() : .tsbSuccess.PerformClick() : .tsbError.PerformClick()
            SelectItems(oStart, oVariable)
            Assert.True(.tsbStore.Enabled)
            .tsbStore.PerformClick()
        End With
        ' Link texts come in the order the links were made.
        Assert.Equal("Copy,Move", String.Join(",", oFile.OutLinks.Select(Function(l) l.Text)))
        Assert.Equal("Complete,Success,Failure,Store", String.Join(",", oStart.OutLinks.Select(Function(l) l.Text)))
        Assert.Equal(Color.Green, oStart.DrawColor)
        Assert.Equal(Color.Red, oFolder.DrawColor)
    End Sub

    <Fact>
    Public Sub ALinkIsToggledDisabledAndItsTypeChanged()
        Dim oFile As Node = AddStep(Of cFileNode)(), oFolder As Node = AddStep(Of cFolderNode)()
        SelectItems(oFile, oFolder)
        m_oWindow.tsbComplete.PerformClick()
        Dim oLink As Link = oFile.OutLinks.Single()
        SelectItems(oLink)
        ' Selecting a link swaps the canvas's context menu to the link menu.
        Assert.Same(m_oWindow.cmsLink, m_oWindow.flow.ContextMenuStrip)
        ' Double-clicking a link sets Disabled and draws it dashed; the menu item then toggles it
        ' back.
        Raise("flow_DoubleClick", EventArgs.Empty)
        Assert.True(CType(oLink.Tag, cBaseLink).Disabled)
        Assert.Equal(Drawing2D.DashStyle.Dash, oLink.DashStyle)
        m_oWindow.DisabledToolStripMenuItem.PerformClick()
        Assert.False(CType(oLink.Tag, cBaseLink).Disabled)
        ' Changing the link's type also relabels the link to match.
        m_oWindow.CopyToolStripMenuItem.PerformClick()
        Assert.Equal(cBaseLink.eLinkType.COPY, CType(oLink.Tag, cBaseLink).LinkType)
        Assert.Equal("Copy", oLink.Text)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedStepWithItsLinks()
        Dim oFile As Node = AddStep(Of cFileNode)(), oFolder As Node = AddStep(Of cFolderNode)()
        SelectItems(oFile, oFolder)
        m_oWindow.tsbComplete.PerformClick()
        SelectItems(oFile)
        ' Delete removes the selected file step together with its link; links are Items too, so
        ' only the folder step is left.
        Raise("flow_KeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Equal({CType(oFolder, Item)}, m_oWindow.flow.Items.ToArray())
        Assert.False(m_oWindow.tsbDelete.Enabled)
    End Sub

    <Fact>
    Public Sub CloneCopiesTheSelectedStep()
        Dim oFolder As Node = AddStep(Of cFolderNode)()
        CType(oFolder.Tag, cFolderNode).Filter = "*.doc"
        SelectItems(oFolder)
        Assert.True(m_oWindow.tsbClone.Enabled)
        ' The clone is a new node with its own step object carrying the same Filter, and it
        ' becomes the selected item.
        m_oWindow.CloneToolStripMenuItem.PerformClick()
        Dim oClone As Node = m_oWindow.flow.Nodes.Last()
        Assert.NotSame(oFolder, oClone)
        Assert.NotSame(oFolder.Tag, oClone.Tag)
        Assert.Equal("*.doc", CType(oClone.Tag, cFolderNode).Filter)
        Assert.True(oClone.Selected)

        ' Two selected steps give one clone each, and the clones become the selection.
        Dim oFile As Node = AddStep(Of cFileNode)()
        SelectItems(oFolder, oFile)
        m_oWindow.tsbClone.PerformClick()
        ' Nodes now hold the folder, its first clone and the file, so Skip(3) leaves the two new
        ' clones, in the order the steps were selected.
        Dim aClones() As Node = m_oWindow.flow.Nodes.Skip(3).ToArray()
        Assert.Equal({GetType(cFolderNode), GetType(cFileNode)}, aClones.Select(Function(n) n.Tag.GetType()))
        Assert.Equal(aClones, m_oWindow.flow.SelectedItems.Cast(Of Node))
    End Sub

    <Fact>
    Public Sub NewSaveAndOpenRoundTrip()
        Dim sMap As String = m_oTemp.Child("round.fsm")
        AddStep(Of cTimerEvent)()
        ' Saving goes to the file name set on the shared g_oMapPersistence through the item
        ' clicked here, named ToolStripSeparator15; the title then ends with that path in
        ' brackets.
        mGlobals.g_oMapPersistence.FileName = sMap
        m_oWindow.ToolStripSeparator15.PerformClick()
        Assert.EndsWith("[" & sMap & "]", m_oWindow.Text)
        m_oWindow.tsbNew.PerformClick()
        Assert.Empty(m_oWindow.flow.Items)
        Assert.EndsWith("[New Map]", m_oWindow.Text)

        ' Reopened as the program opens a map named on its command line: FileSavvy.exe round.fsm
        Dim oApplication As Global.FileSavvy.My.MyApplication = Global.FileSavvy.My.MyProject.Application
        ' The command line is kept in a non-public property of ConsoleApplicationBase. Setting it
        ' makes a new frmMain see sMap as its argument, and the Finally block puts the real
        ' arguments back for later tests.
        Dim oCommandLine As PropertyInfo = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim oArgs As ObjectModel.ReadOnlyCollection(Of String) = oApplication.CommandLineArgs
        oCommandLine.SetValue(oApplication, New ObjectModel.ReadOnlyCollection(Of String)({sMap}))
        Try
            Using oReopened As New frmMain
                oReopened.Show()
                Assert.EndsWith("[" & sMap & "]", oReopened.Text)
                ' The reopened window has loaded the saved map, which held the one timer step.
                Assert.IsType(Of cTimerEvent)(oReopened.flow.Nodes.Single().Tag)
            End Using
        Finally
            oCommandLine.SetValue(oApplication, oArgs)
        End Try
    End Sub

    <Fact>
    Public Sub RunningAMapCopiesAFileAndFillsTheLog()
        Dim sSource As String = m_oTemp.File("in/data.txt", "payload")
        Dim oFile As Node = Drop(New DataObject(DataFormats.FileDrop, {sSource})).Single()
        Dim oFolder As Node = AddStep(Of cFolderNode)()
        CType(oFolder.Tag, cFolderNode).Folder = m_oTemp.Child("out")
        SelectItems(oFile, oFolder)
        m_oWindow.tsbCopyAction.PerformClick()
        m_oWindow.tsbExecute.PerformClick()
        ' Stop is enabled as soon as the run starts, and WaitForRunEnd then waits for Execute to
        ' come back.
        Assert.True(m_oWindow.tsbStop.Enabled)
        Assert.True(WaitForRunEnd())
        Assert.Equal("payload", File.ReadAllText(m_oTemp.Child("out/data.txt")))
        ' There is one row per step: the file step named data.txt and the folder step named out,
        ' each with the source path as its message.
        Assert.Equal({"data.txt|" & sSource, "out|" & sSource}, LogRows())
        Assert.False(m_oWindow.tsbStop.Enabled)
    End Sub

    <Fact>
    Public Sub AStepThatSucceededLosesTheFlashColour()
        Dim oTimer As Node = AddStep(Of cTimerEvent)()
        m_oWindow.tsbExecute.PerformClick()
        ' Spins until the step flashes OrangeRed while running, or until the run has already
        ' ended; unlike WaitForRunEnd, this loop has no time limit.
        Do
            Application.DoEvents()
        Loop Until oTimer.GradientColor = Color.OrangeRed OrElse m_oWindow.tsbExecute.Enabled
        ' Stopping the flasher keeps it from recolouring the node, so the LightSteelBlue seen
        ' afterwards comes from the step's end rather than from a flash.
        m_oWindow.tmrFlasher.Stop()
        Assert.True(WaitForRunEnd())
        Assert.Equal(Color.LightSteelBlue, oTimer.GradientColor)
    End Sub

    <Fact>
    Public Sub StopAbortsARunningMap()
        Dim oSlow As Node = AddStep(Of cTimerEvent)(), oNext As Node = AddStep(Of cTimerEvent)()
        ' The first timer waits 1500 ms, and a Complete link leads to the second; Stop is clicked
        ' 500 ms in, while the first is still waiting.
        CType(oSlow.Tag, cTimerEvent).Timeout = 1500
        SelectItems(oSlow, oNext)
        m_oWindow.tsbComplete.PerformClick()
        m_oWindow.tsbExecute.PerformClick()
        Threading.Thread.Sleep(500)
        Application.DoEvents()
        m_oWindow.tsbStop.PerformClick()
        Assert.True(WaitForRunEnd())
        Dim aRows() As String = LogRows()
        ' Only two rows appear: the abort first, then the slow timer's own report; the next timer
        ' never reports.
        Assert.Equal(2, aRows.Length)
        Assert.Equal("User Action|Processing Aborted", aRows(0))
        Assert.StartsWith(CType(oSlow.Tag, cBaseNode).DisplayText & "|Timer fired at", aRows(1))
    End Sub

    <Fact>
    Public Sub TheNodeMenuListsAndRunsTheStepsActions()
        Dim oFile As Node = Drop(New DataObject(DataFormats.FileDrop, {m_oTemp.File("act.txt")})).Single()
        SelectItems(oFile)
        Assert.Same(m_oWindow.cmsNode, m_oWindow.flow.ContextMenuStrip)
        ' cmsNode_Opening is called directly instead of showing the menu; it fills the Actions
        ' submenu from the selected file step, whose two actions are listed here.
        GetType(frmMain).GetMethod("cmsNode_Opening", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m_oWindow, {m_oWindow.cmsNode, New System.ComponentModel.CancelEventArgs})
        Dim aItems() As ToolStripItem = m_oWindow.ActionsToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).ToArray()
        Assert.Equal({"Open File", "Browse containing Folder"}, aItems.Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub HelpAboutAndPrintPreviewOpenTheirDialogs()
        AddStep(Of cStartEvent)()
        m_oWindow.AboutToolStripMenuItem.PerformClick()
        m_oWindow.mnuPrintPreview.PerformClick()
        ' Entry 0 is the licence nag, so About is the second dialog closed and the print preview
        ' the third; the timer closes both while their modal loops run.
        Assert.StartsWith("frmAbout About ", m_lstDialogs(1))
        Assert.StartsWith("PrintPreviewDialog", m_lstDialogs(2))
    End Sub

End Class
