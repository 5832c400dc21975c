' Runs the main window of a map editor. Toolbox buttons start a drag that carries a node Type, and
' the drop handler asks g_oMapMan to place that node, or a file or folder node for each dropped
' path, on flow. After each change to the selection, SetUIState enables the buttons, picks the
' context menu and passes the tags of the selected items to pg, while SetActionState works out
' which link types the selection may take. Saving, opening and printing go through
' g_oMapPersistence and m_oPrint. m_oMapProc is set by tsbExecute_Click and cleared in
' m_oMapProc_ProcessingComplete; while it is set, editing, dropping and closing are blocked, and
' the processor's worker-thread callbacks are marshalled to the UI thread before they touch
' controls.
Option Explicit On
Option Strict On

#Region "Imports"

Imports System.IO
Imports Lassalle.PrnFlow
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Licensing
Imports ComponentFactory.Krypton.Toolkit
Imports Melvevan.Libraries
Imports Melvevan.Libraries.SavvyEngine
Imports Melvevan.Libraries.VelviTia.ErrorHandling

#End Region

Partial Public Class frmMain
    Inherits KryptonForm

    ''' <summary>
    ''' Recomputes every selection- and run-dependent control from scratch, so it can be called
    ''' after any change to the map, the selection or the run state. It ends by calling
    ''' SetActionState.
    ''' </summary>
    Private Sub SetUIState()
        Dim oTag As Object
        Dim oNodes As New List(Of Object)
        Dim bProcessing As Boolean

        ' A live processor object means a map is running, and this single flag drives the
        ' Stop/Execute/New/Open states below.
        bProcessing = (Not IsNothing(m_oMapProc))

        tsbDelete.Enabled = flow.SelectedItems.Count > 0

        tsbSave.Enabled = True

        tsbPrint.Enabled = True
        mnuPrint.Image = tsbPrint.Image

        ' Clone needs a node as the primary selection; the menu item copies the button's state and
        ' image so the two entry points never disagree.
        tsbClone.Enabled = (g_oMapMan.SelectedIsNode)
        mnuClone.Enabled = (tsbClone.Enabled)
        mnuClone.Image = tsbClone.Image

        ' The context menu follows the kind of the primary selection, and it is removed entirely
        ' when nothing or something else is selected.
        If g_oMapMan.SelectedIsLink Then
            flow.ContextMenuStrip = cmsLink
        ElseIf (g_oMapMan.SelectedIsNode) Then
            flow.ContextMenuStrip = cmsNode
        Else
            flow.ContextMenuStrip = Nothing
        End If

        ' The whole toolbox is disabled during a run, so no new node drags can start while the
        ' processor walks the map.
        tsTools.Enabled = Not bProcessing
        tsbStop.Enabled = bProcessing

        tsbExecute.Enabled = Not bProcessing
        tsbNew.Enabled = Not bProcessing
        mnuNew.Enabled = tsbNew.Enabled
        tsbOpen.Enabled = Not bProcessing
        mnuOpen.Enabled = tsbOpen.Enabled

        ' Link-type buttons depend on the exact selection, so they are refreshed together with the
        ' general state.
        SetActionState()

        ' Clearing first makes pg drop the previous objects even when the new selection has no
        ' tagged items.
        pg.SelectedObject = Nothing

        ' Only items carrying a Tag are passed on, so untagged items are left out and a mixed
        ' selection is edited as an array of several objects.
        For X As Integer = 0 To flow.SelectedItems.Count - 1
            oTag = flow.SelectedItems.Item(X).Tag
            If Not IsNothing(oTag) Then
                oNodes.Add(oTag)
            End If
        Next

        ' An empty array is assigned when nothing tagged is selected.
        pg.SelectedObjects = oNodes.ToArray
        pg.Enabled = Not bProcessing

    End Sub

    ''' <summary>
    ''' Enables each link-type button only if the target node would accept that link. All buttons
    ''' start disabled, so any selection that matches neither branch leaves them off.
    ''' </summary>
    Private Sub SetActionState()

        Dim oNode1 As Lassalle.Flow.Node = Nothing
        Dim oNode2 As Lassalle.Flow.Node = Nothing
        Dim oBase2 As cBaseNode
        Dim bCopy As Boolean = True
        Dim bMove As Boolean = True
        Dim bPass As Boolean = True
        Dim bStore As Boolean = True
        Dim bSuccess As Boolean = True
        Dim bFail As Boolean = True
        Dim oClass1 As Type

        tsbCopyAction.Enabled = False
        tsbMove.Enabled = False
        tsbComplete.Enabled = False
        tsbSuccess.Enabled = False
        tsbError.Enabled = False
        tsbStore.Enabled = False

        ' A single selected link is judged by its two ends: the origin supplies the node Type and
        ' the destination's base node decides what it accepts.
        If flow.SelectedItems.Count = 1 AndAlso g_oMapMan.SelectedIsLink Then

            ' The link's ends are cast to Node with no check, so a link here is expected to join
            ' two nodes.
            oNode1 = CType(CType(flow.SelectedItem, Lassalle.Flow.Link).Org, Lassalle.Flow.Node)
            oClass1 = g_oMapMan.GetNodeType(oNode1)
            oNode2 = CType(CType(flow.SelectedItem, Lassalle.Flow.Link).Dst, Lassalle.Flow.Node)
            oBase2 = g_oMapMan.GetBaseNode(oNode2)

            ' Each of the six buttons asks the same destination about the same origin type, once
            ' per eLinkType.
            tsbCopyAction.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.COPY)
            tsbMove.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.MOVE)
            tsbComplete.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.PASS)
            tsbSuccess.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.SUCCESS)
            tsbError.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.FAILURE)
            tsbStore.Enabled = oBase2.Accepts(oClass1, cBaseLink.eLinkType.STORE)

        ElseIf flow.SelectedItems.Count > 1 AndAlso g_oMapMan.SelectedAreNodes Then

            ' With several nodes selected, the last one in SelectedItems is the target and all the
            ' others are treated as origins.
            oNode2 = CType(flow.SelectedItems.Item(flow.SelectedItems.Count - 1), Lassalle.Flow.Node)
            oBase2 = g_oMapMan.GetBaseNode(oNode2)

            ' A target with no base node leaves every link button disabled.
            If Not IsNothing(oBase2) Then

                ' The loop stops at Count - 2 so that the target is not tested against itself. For
                ' example, with three nodes selected, items 0 and 1 are origins and item 2 is the
                ' target.
                For X As Integer = 0 To flow.SelectedItems.Count - 2

                    oNode1 = CType(flow.SelectedItems.Item(X), Lassalle.Flow.Node)
                    oClass1 = g_oMapMan.GetNodeType(oNode1)

                    ' The flags start True and are AND-ed per origin, so after the loop a flag is
                    ' True only if no origin turned it off; the If guards skip further Accepts
                    ' calls once a flag is False.
                    If bCopy Then bCopy = bPass And oBase2.Accepts(oClass1, cBaseLink.eLinkType.COPY)
                    If bMove Then bMove = bPass And oBase2.Accepts(oClass1, cBaseLink.eLinkType.MOVE)
                    If bPass Then bPass = bPass And oBase2.Accepts(oClass1, cBaseLink.eLinkType.PASS)
                    If bSuccess Then bSuccess = bPass And oBase2.Accepts(oClass1, cBaseLink.eLinkType.SUCCESS)
                    If bFail Then bFail = bPass And oBase2.Accepts(oClass1, cBaseLink.eLinkType.FAILURE)
                    If bStore Then bStore = bStore And oBase2.Accepts(oClass1, cBaseLink.eLinkType.STORE)

                Next

                ' Applied only after all origins are checked, so a single refusal anywhere
                ' disables that link type for the whole selection.
                tsbCopyAction.Enabled = bCopy
                tsbMove.Enabled = bMove
                tsbComplete.Enabled = bPass
                tsbSuccess.Enabled = bSuccess
                tsbError.Enabled = bFail
                tsbStore.Enabled = bStore
            End If


        End If


    End Sub

    ''' <summary>
    ''' Drags the Type object itself; flow_DragDrop recognises it by the "System.RuntimeType" format
    ''' and builds a node of that type.
    ''' </summary>
    Private Sub tsbFile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbFile.MouseDown
        flow.DoDragDrop(GetType(cFileNode), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' A click can change the selection, so the whole UI state is refreshed.
    ''' </summary>
    Private Sub flow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flow.Click
        SetUIState()
    End Sub

    ''' <summary>
    ''' Double-clicking a link toggles its Disabled flag and redraws it; double-clicking anything
    ''' else does nothing.
    ''' </summary>
    Private Sub flow_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flow.DoubleClick

        Dim oLink As Lassalle.Flow.Link
        Dim oBaseLink As cBaseLink

        If g_oMapMan.SelectedIsLink Then
            oLink = CType(flow.SelectedItem, Lassalle.Flow.Link)
            oBaseLink = CType(flow.SelectedItem.Tag, cBaseLink)
            ' The flag lives on the cBaseLink held in the link's Tag, so it is saved with the map,
            ' not only drawn.
            oBaseLink.Disabled = Not oBaseLink.Disabled
            ' SetLinkAppearance is passed the same cBaseLink, so the drawing reflects the new
            ' Disabled value at once.
            Call g_oMapMan.SetLinkAppearance(CType(flow.SelectedItem, Lassalle.Flow.Link), oBaseLink)
            oLink = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Accepts two kinds of drop: a toolbox Type, which becomes one node at the drop point, or
    ''' Explorer paths, which become one node per path.
    ''' </summary>
    Private Sub flow_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles flow.DragDrop

        Dim oFiles() As String
        Dim oFIO As FileInfo = Nothing
        Dim oNode As Lassalle.Flow.Node
        Dim oType As Object
        Dim xPos As Integer = e.X
        Dim yPos As Integer = e.Y

        Try

            ' The format name matches the runtime class of a Type object, which is what the
            ' toolbox MouseDown handlers pass to DoDragDrop.
            If e.Data.GetDataPresent("System.RuntimeType") Then

                'a control will be added
                oType = e.Data.GetData("System.RuntimeType")

                ' An empty string is passed as the path, since a toolbox node starts with no file
                ' attached.
                oNode = g_oMapMan.AddGenericNode(CType(oType, Type), e.X, e.Y, "")

            ElseIf e.Data.GetDataPresent("FileDrop") Then

                ' FileDrop data is a String array with one full path per dropped item.
                oFiles = CType(e.Data.GetData("FileDrop"), String())

                For X As Integer = 0 To oFiles.Length - 1

                    oFIO = New FileInfo(oFiles(X))

                    ' Attributes is a bit field, so the Directory bit is masked out before it is
                    ' compared.
                    If (oFIO.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then

                        'a folder here isnt going to be a priority
                        g_oMapMan.AddGenericNode(GetType(cFolderNode), xPos, yPos, oFiles(X))

                    Else

                        oNode = g_oMapMan.AddGenericNode(GetType(cFileNode), xPos, yPos, oFiles(X))

                        ' Only file nodes advance the x position. For example, three files dropped
                        ' at x = 10 land at 10, 95 and 180, while a folder takes the current x
                        ' without moving it.
                        xPos += 85

                    End If

                Next

            End If

            ' Refreshed after the drop so that the buttons and pg match the new nodes.
            SetUIState()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Drops are refused while a map runs, because Effect is then left at its default of None and
    ''' DragDrop never fires.
    ''' </summary>
    Private Sub flow_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles flow.DragEnter

        If IsNothing(m_oMapProc) Then
            If (e.Data.GetDataPresent("System.RuntimeType") OrElse e.Data.GetDataPresent("FileDrop")) Then
                e.Effect = DragDropEffects.Move
            End If
        End If

    End Sub

    Private Sub tsbFolder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbFolder.MouseDown
        flow.DoDragDrop(GetType(cFolderNode), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Closing is refused during a run. Otherwise the user may save, discard or cancel.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not IsNothing(m_oMapProc) Then
            MsgBox("You must stop the current execution before closing the Program", MsgBoxStyle.Exclamation, "Cannot Exit")
            e.Cancel = True

        Else

            Select Case MsgBox("Save changes to Map?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Save changes")

                Case MsgBoxResult.Yes
                    ' PerformClick sends the save through tsbSave_Click, so a map with no file
                    ' name opens the Save As dialog.
                    tsbSave.PerformClick()

                Case MsgBoxResult.No
                    'do nothing, leave as is

                Case MsgBoxResult.Cancel
                    ' Cancelling keeps the window open, although the settings below are still
                    ' written.
                    e.Cancel = True

            End Select

        End If

        ' Runs on every path, including a cancelled close, so the current map name is stored for
        ' the next start whichever way the dialog went.
        My.Settings.LastMap = g_oMapPersistence.FileName
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Builds the managers bound to flow, loads a map from the command line or from the last
    ''' session, and may start a run straight away.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim sFile As String
        Dim oImg As Image

        ' The printer object is created before anything else so that the print menu handlers
        ' always find it.
        m_oPrint = New PrnFlow

        'now check the license
        Call cLicensing.NagUser(My.Settings.SerialNumber, My.Settings.ProductCode)

        ' Both globals wrap the same flow control; they must exist before any map is loaded or any
        ' handler touches g_oMapMan.
        g_oMapMan = New cMapManager(flow)
        g_oMapPersistence = New cMapPersistence(flow)

        'can preload toolbox if wanted, here ok
        For Each oImg In il.Images
            ' Copying il's images into flow lets nodes refer to them by index.
            flow.Images.Add(oImg)
        Next

        ' The variable is reused here to hold a debug line before it holds a path.
        sFile = "Commandline Is : " + String.Join(" ", My.Application.CommandLineArgs)

        Call GenericDebug.DebugMessage(sFile)
        ' With no arguments, the last map from the previous session is reopened if one was
        ' recorded.
        If My.Application.CommandLineArgs.Count = 0 Then

            If My.Settings.LastMap <> "" Then

                g_oMapPersistence.LoadMap(My.Settings.LastMap)
                Me.Text = My.Application.Info.ProductName & " [" & g_oMapPersistence.FileName & "]"

            End If

        Else
            'we have a possible auto run file
            sFile = My.Application.CommandLineArgs(0)

            'check for map exists
            If File.Exists(sFile) AndAlso sFile.EndsWith(".fsm") Then
                ' Only an existing path ending in ".fsm" is loaded; EndsWith is case-sensitive
                ' here, so ".FSM" is ignored.
                g_oMapPersistence.LoadMap(sFile)
                Me.Text = My.Application.Info.ProductName & " [" & g_oMapPersistence.FileName & "]"

                ' A second argument "go" both runs the map and sets m_bAutomatic, which makes the
                ' window close itself when processing finishes.
                If My.Application.CommandLineArgs.Count > 1 Then
                    If My.Application.CommandLineArgs(1) = "go" Then
                        m_bAutomatic = True
                        tsbExecute.PerformClick()
                    End If
                End If

            End If

        End If

        ' Only ToolStripButtons get the hover handlers, so other item types in tsTools leave the
        ' status text alone.
        For Each oCtrl As ToolStripItem In Me.tsTools.Items
            If TypeOf oCtrl Is ToolStripButton Then
                With CType(oCtrl, ToolStripButton)
                    AddHandler .MouseEnter, AddressOf ButtonMouseEnter
                    AddHandler .MouseLeave, AddressOf ButtonMouseLeave
                End With
            End If
        Next

        ' Run last so that the controls match whatever map was loaded and whether an automatic run
        ' has started.
        SetUIState()

    End Sub

    ''' <summary>
    ''' Each toolbox MouseDown handler below drags the Type for one node class; the drop handler
    ''' creates it.
    ''' </summary>
    Private Sub tsbZip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbZip.MouseDown
        flow.DoDragDrop(GetType(cZIP), DragDropEffects.Move)
    End Sub

    Private Sub tsbFTP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbFTP.MouseDown
        flow.DoDragDrop(GetType(cFTPFolder), DragDropEffects.Move)
    End Sub

    Private Sub tsbTrash_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbTrash.MouseDown
        flow.DoDragDrop(GetType(cDelete), DragDropEffects.Move)
    End Sub

    Private Sub tsbCommandPrompt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbCommandPrompt.MouseDown
        flow.DoDragDrop(GetType(cCommandPrompt), DragDropEffects.Move)
    End Sub


    Private Sub tsbExtraction_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbExtraction.MouseDown
        flow.DoDragDrop(GetType(cExtraction), DragDropEffects.Move)
    End Sub


    ''' <summary>
    ''' Removes the selected items one at a time, always taking index 0, since RemoveItem is
    ''' expected to shrink SelectedItems; the loop ends only when the selection is empty.
    ''' </summary>
    Private Sub tsbDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Dim oItem As Lassalle.Flow.Item

        While flow.SelectedItems.Count > 0
            oItem = flow.SelectedItems.Item(0)
            g_oMapMan.RemoveItem(oItem)
        End While
        SetUIState()

    End Sub

    Private Sub tsbEmail_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbEmail.MouseDown
        flow.DoDragDrop(GetType(cEmail), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Shortcut keys reach the link and edit buttons through PerformClick, so the button handlers'
    ''' Enabled checks still apply. The Store link has no key.
    ''' </summary>
    Private Sub flow_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flow.KeyUp

        Select Case e.KeyCode

            Case Keys.Delete

                tsbDelete.PerformClick()

            Case Keys.Space

                tsbComplete.PerformClick()

            Case Keys.C

                tsbCopyAction.PerformClick()

            Case Keys.M

                tsbMove.PerformClick()

            Case Keys.S

                tsbSuccess.PerformClick()

            Case Keys.F

                tsbError.PerformClick()

            Case Keys.Add

                tsbClone.PerformClick()

        End Select

    End Sub

    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click

        ' Node styles are reset first, so run highlights such as the flash or failure colours are
        ' not saved with the map.
        g_oMapMan.ResetAllNodeStyles()

        ' An empty FileName means the map has never been saved, so the user is asked for a path.
        If g_oMapPersistence.FileName = "" Then
            SaveAs()
        Else
            g_oMapPersistence.SaveMap(g_oMapPersistence.FileName)
        End If

        Me.Text = My.Application.Info.ProductName & " [" & g_oMapPersistence.FileName & "]"

    End Sub

    ''' <summary>
    ''' Cancelling the dialog saves nothing and leaves FileName as it was.
    ''' </summary>
    Private Sub SaveAs()
        Dim oFD As New SaveFileDialog
        oFD.Filter = "FileSavvy Maps (*.fsm)|*.fsm|All files (*.*)|*.*"
        oFD.Title = "Save Map"

        If oFD.ShowDialog = DialogResult.OK Then
            g_oMapPersistence.SaveMap(oFD.FileName)
        End If

    End Sub

    ''' <summary>
    ''' On OK the map is replaced, the task log is cleared and the selection-based UI is rebuilt.
    ''' </summary>
    Private Sub tsbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpen.Click

        Dim oFD As New OpenFileDialog
        oFD.Filter = "FileSavvy Maps (*.fsm)|*.fsm|All files (*.*)|*.*"
        oFD.Title = "Open Map"

        If oFD.ShowDialog = DialogResult.OK Then
            g_oMapPersistence.LoadMap(oFD.FileName)
            Me.Text = My.Application.Info.ProductName & " [" & g_oMapPersistence.FileName & "]"
            lvTaskInfo.Items.Clear()
            SetUIState()
        End If

    End Sub

    Private Sub tsbFileSystem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbFileSystem.MouseDown
        flow.DoDragDrop(GetType(cFileSystemEvent), DragDropEffects.Move)
    End Sub

    Private Sub tsbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNew.Click
        ' Clearing flow.Items removes nodes and links together; emptying FileName makes the next
        ' Save ask for a path.
        flow.Items.Clear()
        g_oMapPersistence.FileName = ""
        Me.Text = My.Application.Info.ProductName & " [New Map]"
        lvTaskInfo.Items.Clear()
    End Sub

    ''' <summary>
    ''' Keys and menus reach these buttons (and Clone) through PerformClick, which under Mono fires
    ''' even on a disabled button, so each handler returns while its button is disabled.
    ''' </summary>
    Private Sub tsbCopyAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCopyAction.Click
        If Not tsbCopyAction.Enabled Then Exit Sub
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.COPY)
    End Sub

    Private Sub tsbMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMove.Click
        If Not tsbMove.Enabled Then Exit Sub
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.MOVE)
    End Sub

    Private Sub tsbComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbComplete.Click
        If Not tsbComplete.Enabled Then Exit Sub
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.PASS)
    End Sub

    Private Sub tsbSuccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSuccess.Click
        If Not tsbSuccess.Enabled Then Exit Sub
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.SUCCESS)
    End Sub

    Private Sub tsbError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbError.Click
        If Not tsbError.Enabled Then Exit Sub
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.FAILURE)
    End Sub

    Private Sub tsbStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbStore.Click
        ' Store is also reachable from the node context menu path only through this button.
        g_oMapMan.SetOrCreateLink(cBaseLink.eLinkType.STORE)
    End Sub

    ''' <summary>
    ''' After pg edits a value, the selected item is redrawn from its tag; Nothing lets the manager
    ''' pick up the tag itself.
    ''' </summary>
    Private Sub pg_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pg.PropertyValueChanged

        If g_oMapMan.SelectedIsNode Then
            g_oMapMan.SetNodeAppearance(CType(flow.SelectedItem, Lassalle.Flow.Node), Nothing)
        ElseIf g_oMapMan.SelectedIsLink Then
            g_oMapMan.SetLinkAppearance(CType(flow.SelectedItem, Lassalle.Flow.Link), Nothing)
        End If

        ' Refresh shows any value that the redraw or the tag changed.
        pg.Refresh()

    End Sub


    ''' <summary>
    ''' Shared by the toolbar button and the menu item. It finds the first selected node and hands
    ''' over; CloneNode then works on the whole selection itself.
    ''' </summary>
    Private Sub tsbClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClone.Click, mnuClone.Click
        If Not tsbClone.Enabled Then Exit Sub
        For X As Integer = 0 To flow.SelectedItems.Count - 1
            If TypeOf flow.SelectedItems.Item(X) Is Lassalle.Flow.Node Then
                ' CloneNode clones every selected node once, then selects the clones.
                CloneNode(CType(flow.SelectedItems.Item(X), Lassalle.Flow.Node))
                Exit For
            End If
        Next
    End Sub

#Region "Bad Form Clone Code"


    ''' <summary>
    ''' The oNode argument is overwritten inside the loop, so only the current selection decides
    ''' what gets cloned.
    ''' </summary>
    Private Sub CloneNode(ByVal oNode As Lassalle.Flow.Node)
        Dim oNew As Lassalle.Flow.Node
        Dim lstClones As New ArrayList

        For X As Integer = 0 To flow.SelectedItems.Count - 1
            If TypeOf flow.SelectedItems.Item(X) Is Lassalle.Flow.Node Then
                oNode = CType(flow.SelectedItems.Item(X), Lassalle.Flow.Node)
                oNew = CType(oNode.Clone, Lassalle.Flow.Node)

                ' The Tag is cloned separately, so the copy gets its own cBaseNode settings rather
                ' than sharing the original's.
                oNew.Tag = CType(oNode.Tag, cBaseNode).Clone
                flow.Nodes.Add(oNew)

                ' Placement alternates between clones. For example, a node at (100, 50) sized 80 x
                ' 40 is copied to (185, 50) when placed to the right, or to (100, 95) when placed
                ' below.
                If m_bCloneToRight Then
                    oNew.Location = New PointF(oNew.Location.X + oNew.Size.Width + 5, oNew.Location.Y)
                Else
                    oNew.Location = New PointF(oNew.Location.X, oNew.Location.Y + oNew.Size.Height + 5)
                End If
                ' The field keeps its value between calls, so successive clones keep alternating
                ' direction across separate Clone actions too.
                m_bCloneToRight = (Not m_bCloneToRight)
                lstClones.Add(oNew)
            End If
        Next

        ' The originals are deselected and the clones selected, so a second Clone copies the
        ' copies.
        flow.SelectedItems.Clear()

        For Each oNew In lstClones
            oNew.Selected = True
        Next

    End Sub


#End Region


#Region "More Form Based Menu Code"

    ''' <summary>
    ''' ToolStripSeparator15.Click is also handled by ToolStripButton1_Click further down, so this
    ''' save runs together with that handler.
    ''' </summary>
    Private Sub ToolStripSeparator15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSeparator15.Click
        tsbSave.PerformClick()
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        SaveAs()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        tsbSave.PerformClick()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

#End Region

    Private Sub tsbVariable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbVariable.MouseDown
        flow.DoDragDrop(GetType(cVariable), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' FitToPage is set before each print, preview or page setup, so the whole map is scaled to one
    ''' page.
    ''' </summary>
    Private Sub tsbPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrint.Click
        m_oPrint.FitToPage = True
        m_oPrint.Print(flow)
    End Sub

#Region "Form Based Print code"

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        tsbOpen.PerformClick()
    End Sub

    Private Sub mnuPrintSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintSetup.Click
        m_oPrint.FitToPage = True
        m_oPrint.PageSetup()
    End Sub

    Private Sub mnuPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintPreview.Click
        m_oPrint.FitToPage = True
        m_oPrint.Preview(flow)
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        tsbPrint.PerformClick()
    End Sub

#End Region


    Private Sub tsbDownload_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbDownload.MouseDown
        flow.DoDragDrop(GetType(cWebDownload), DragDropEffects.Move)
    End Sub

    Private Sub tsbQuestion_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbQuestion.MouseDown
        flow.DoDragDrop(GetType(cQuestion), DragDropEffects.Move)
    End Sub

    Private Sub tsbLaunch_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbLaunch.MouseDown
        flow.DoDragDrop(GetType(cLaunch), DragDropEffects.Move)
    End Sub


    Private Sub tsbInput_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbInput.MouseDown
        flow.DoDragDrop(GetType(cInput), DragDropEffects.Move)
    End Sub

    Private Sub tsbAlert_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbAlert.MouseDown
        flow.DoDragDrop(GetType(cAlert), DragDropEffects.Move)
    End Sub

    Private Sub tsbParser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbParser.MouseDown
        flow.DoDragDrop(GetType(cFileParser), DragDropEffects.Move)
    End Sub

    Private Sub tsbTimer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbTimer.MouseDown
        flow.DoDragDrop(GetType(cTimerEvent), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Only sets the Abort flag; the run ends when the processor sees the flag and raises
    ''' ProcessingComplete, which clears m_oMapProc.
    ''' </summary>
    Private Sub tsbStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbStop.Click

        ' Stop is enabled only while m_oMapProc is set, which keeps this dereference on a live
        ' object.
        m_oMapProc.Abort = True
        ' The aborted status makes TaskFeedback colour this log entry Crimson.
        TaskFeedback("User Action", "Processing Aborted", Now.ToString, "", cBaseNode.eNodeStatus.ABORTED)
        tsbStop.Enabled = False

    End Sub

    Private Sub tsbStartPoint_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbStartPoint.MouseDown
        flow.DoDragDrop(GetType(cStartEvent), DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Shares ToolStripSeparator15.Click with the save handler above and asks a running map to
    ''' stop.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSeparator15.Click
        'old sub named deprecated to stop method event conflict
        ' With no map running there is nothing to wait for, and only the save runs.
        If IsNothing(m_oMapProc) Then Exit Sub
        ' The wait cursor and label stay until m_oMapProc_ProcessingComplete resets them.
        Cursor.Current = Cursors.WaitCursor
        tsLabel.Text = "Please Wait for the current task to Complete..."
        ' DoEvents lets the label repaint before the abort flag is set.
        Application.DoEvents()
        m_oMapProc.Abort = True

    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        tsbNew.PerformClick()
    End Sub

    ''' <summary>
    ''' Flashes the node that is running by swapping its gradient colour on each tick; start, stop
    ''' and the current node come from the StartNode and EndNode handlers.
    ''' </summary>
    Private Sub tmrFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFlasher.Tick

        If Not IsNothing(m_oCurrentNode) Then
            If m_bFlash Then
                m_oCurrentNode.GradientColor = Color.OrangeRed
            Else
                m_oCurrentNode.GradientColor = Color.LightSteelBlue
            End If
            ' The flag flips only while there is a node to flash.
            m_bFlash = (Not m_bFlash)
        End If

    End Sub

    ''' <summary>
    ''' The dialog is disposed explicitly because ShowDialog does not dispose a modal form when it
    ''' closes.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim oAbout As New frmAbout
        oAbout.ShowDialog()
        oAbout.Dispose()
    End Sub


    ''' <summary>
    ''' Attached to the toolbox buttons in frmMain_Load; the status bar shows the hovered button's
    ''' tooltip until ButtonMouseLeave puts back "Ready...".
    ''' </summary>
    Private Sub ButtonMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripButton Then
            With CType(sender, ToolStripButton)
                stlblStatus.Text = .ToolTipText
            End With
        End If
    End Sub

    Private Sub ButtonMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripButton Then
            With CType(sender, ToolStripButton)
                stlblStatus.Text = "Ready..."
            End With
        End If
    End Sub

#Region "Context Menus"

    Private Sub CloneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloneToolStripMenuItem.Click
        tsbClone.PerformClick()
    End Sub

    ''' <summary>
    ''' Reuses the double-click toggle, which flips Disabled only when a link is selected.
    ''' </summary>
    Private Sub DisabledToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisabledToolStripMenuItem.Click
        flow_DoubleClick(sender, e)
    End Sub

    Private Sub CompletionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompletionToolStripMenuItem.Click
        tsbComplete.PerformClick()
    End Sub

    Private Sub SuccessToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuccessToolStripMenuItem.Click
        tsbSuccess.PerformClick()
    End Sub

    Private Sub FailureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FailureToolStripMenuItem.Click
        tsbError.PerformClick()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        tsbCopyAction.PerformClick()
    End Sub

    Private Sub MoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveToolStripMenuItem.Click
        tsbMove.PerformClick()
    End Sub

    ''' <summary>
    ''' The Actions item lists the selected step's node actions; choosing one runs it.
    ''' </summary>
    Private Sub cmsNode_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsNode.Opening
        ' TryCast yields Nothing when the selected item is not a Node, and GetBaseNode is then
        ' handed Nothing.
        Dim oBaseNode As cBaseNode = g_oMapMan.GetBaseNode(TryCast(flow.SelectedItem, Lassalle.Flow.Node))

        ' The submenu is rebuilt on each opening, so it always reflects the node that is selected
        ' right now.
        ActionsToolStripMenuItem.DropDownItems.Clear()
        If Not IsNothing(oBaseNode) Then
            For Each oAction As cNodeAction In oBaseNode.Actions
                ' Each action's own ActionEvent handler becomes the Click handler of its menu
                ' item.
                ActionsToolStripMenuItem.DropDownItems.Add(oAction.DisplayName, Nothing, oAction.ActionEvent)
            Next
        End If
        ' A node with no actions leaves the submenu empty, and it is then disabled rather than
        ' opened empty.
        ActionsToolStripMenuItem.Enabled = ActionsToolStripMenuItem.HasDropDownItems
    End Sub

#End Region

    ''' <summary>
    ''' Toggles the help panel of pg.
    ''' </summary>
    Private Sub btnPropHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPropHelp.Click
        pg.HelpVisible = Not pg.HelpVisible
    End Sub

    Private Sub tsbDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDonate.Click
        Try
            Process.Start(My.Settings.Donate_URL)
        Catch ex As Exception
            MsgBox("The follow error occured : " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' The licensing dialog is disposed by Using, and the serial number is read back before
    ''' disposal.
    ''' </summary>
    Private Sub tsbLicensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLicensing.Click
        Using oLicensing As New frmLicensing(My.Settings.ProductCode, My.Settings.SerialNumber)
            oLicensing.ShowDialog()
            ' The serial number is written to the settings object here; it is saved to disk when
            ' the form closes.
            My.Settings.SerialNumber = oLicensing.SerialNumber
        End Using
    End Sub

#Region "Running the Map"

    ''' <summary>
    ''' Runs the map on a worker thread, so the window stays live and Stop can abort it.
    ''' </summary>
    Private Sub tsbExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExecute.Click
        Dim oThread As Threading.Thread

        ' Styles from the previous run and the old log are cleared before a new processor starts.
        g_oMapMan.ResetAllNodeStyles()
        lvTaskInfo.Items.Clear()

        m_oMapProc = New cMapProcessor(flow)
        ' Both callbacks are called from the worker thread, so they marshal themselves onto the UI
        ' thread.
        m_oMapProc.TaskFeedback = AddressOf TaskFeedback
        m_oMapProc.TaskProgress = AddressOf TaskProgress
        ' Called after m_oMapProc is assigned so that the UI switches to running mode before the
        ' thread starts.
        SetUIState()

        oThread = New Threading.Thread(AddressOf m_oMapProc.Process)
        ' A background thread does not keep the process alive once the window closes.
        oThread.IsBackground = True
        ' The apartment must be set before Start; STA lets steps on this thread use components
        ' that need a single-threaded apartment.
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
    End Sub

    ''' <summary>
    ''' Adds one log row per call from the processor or the Stop button and copies the task and
    ''' message to the status bar.
    ''' </summary>
    Private Sub TaskFeedback(ByVal sTask As String, ByVal sMessage As String, ByVal sTime As String, ByVal sDetail As String, ByVal eStatus As cBaseNode.eNodeStatus)
        Dim oItem As ListViewItem

        ' Called from the worker, it re-enters itself on the UI thread through Invoke, which
        ' blocks the worker until the row is added.
        If InvokeRequired Then
            Invoke(New cBaseNode.TaskFeedbackDelegate(AddressOf TaskFeedback), sTask, sMessage, sTime, sDetail, eStatus)
        Else
            oItem = lvTaskInfo.Items.Add(sTask)
            oItem.SubItems.Add(sMessage)
            oItem.SubItems.Add(sTime)
            oItem.SubItems.Add(sDetail)
            ' Failed and aborted entries are shown in Crimson; every other status keeps the
            ' default colour.
            If eStatus = cBaseNode.eNodeStatus.ensFailure Or eStatus = cBaseNode.eNodeStatus.ABORTED Then oItem.ForeColor = Color.Crimson
            oItem.EnsureVisible()
            stlblStatus.Text = sTask & " : " & sMessage
        End If
    End Sub

    ''' <summary>
    ''' Updates the progress label and bar from the processor, marshalled the same way as
    ''' TaskFeedback.
    ''' </summary>
    Private Sub TaskProgress(ByVal sMessage As String, ByVal iPercent As Integer)
        If InvokeRequired Then
            Invoke(New cBaseNode.TaskProgressDelegate(AddressOf TaskProgress), sMessage, iPercent)
        Else
            ' An empty message keeps the previous label, so callers can send only a percentage.
            If sMessage <> "" Then tslblProgress.Text = sMessage
            ' The value is clamped into the bar's range, because ProgressBar throws outside it.
            ' For example, with a range of 0 to 100, 150 becomes 100 and -5 becomes 0.
            pbTask.Value = Math.Max(pbTask.Minimum, Math.Min(pbTask.Maximum, iPercent))
        End If
    End Sub

    ''' <summary>
    ''' Marks the node now running as the one tmrFlasher flashes.
    ''' </summary>
    Private Sub m_oMapProc_StartNode(ByVal oNode As Lassalle.Flow.Node) Handles m_oMapProc.StartNode
        If InvokeRequired Then
            Invoke(New Action(Of Lassalle.Flow.Node)(AddressOf m_oMapProc_StartNode), oNode)
        Else
            m_oCurrentNode = oNode
            tmrFlasher.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stops the flashing and puts the node back to its normal look once its step ends.
    ''' </summary>
    Private Sub m_oMapProc_EndNode(ByVal oNode As Lassalle.Flow.Node) Handles m_oMapProc.EndNode
        If InvokeRequired Then
            Invoke(New Action(Of Lassalle.Flow.Node)(AddressOf m_oMapProc_EndNode), oNode)
        Else
            tmrFlasher.Stop()
            m_oCurrentNode = Nothing
            ' Back to the idle colour first, so that no step keeps the flash colour; a failed step
            ' then turns Crimson.
            oNode.GradientColor = Color.LightSteelBlue
            ' SetNodeAppearance can then apply a status colour, such as Crimson for a failed step,
            ' over the idle colour.
            g_oMapMan.SetNodeAppearance(oNode)
        End If
    End Sub

    ''' <summary>
    ''' Runs once the processor finishes or aborts, and returns the form to editing mode.
    ''' </summary>
    Private Sub m_oMapProc_ProcessingComplete() Handles m_oMapProc.ProcessingComplete
        If InvokeRequired Then
            Invoke(New Action(AddressOf m_oMapProc_ProcessingComplete))
        Else
            tmrFlasher.Stop()
            m_oCurrentNode = Nothing
            ' Clearing the processor is what SetUIState reads as "not running", so it must happen
            ' before SetUIState is called.
            m_oMapProc = Nothing
            tsLabel.Text = ""
            Cursor.Current = Cursors.Default
            SetUIState()
            ' A map started from the command line with "go" closes the window when it ends.
            If m_bAutomatic Then Close()
        End If
    End Sub

#End Region

End Class
