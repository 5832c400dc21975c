' Runs a flow diagram node by node. Process resets every link and node, picks the starting nodes
' and hands each one to ProcessChains. ProcessChains executes a node, then follows its outgoing
' links in LinkTypeSorter order, recursing depth-first into each destination with the node's
' output as the next input. Whether a link is followed depends on its type, the node's status and
' the limits checked by LinkShouldBeSkipped. Events announce the run and each node, and Abort
' stops further traversal and flags the node that is currently executing.
Imports Lassalle.Flow

Public Class cMapProcessor

#Region "Events"
    Public Event ProcessingStart()
    Public Event ProcessingComplete()
    Public Event StartNode(ByVal oNode As Lassalle.Flow.Node)
    Public Event EndNode(ByVal oNode As Lassalle.Flow.Node)
    Public Event StartLink(ByVal oLink As Lassalle.Flow.Link)
    Public Event EndLink(ByVal oLink As Lassalle.Flow.Link)
    Public Event Debug(ByVal oFlowNode As Lassalle.Flow.Node, ByVal oNode As cBaseNode, ByVal oInput As Object, ByVal oOutput As Object)
#End Region

#Region "Member Vars"
    Private m_oFlow As AddFlow
    ''' <summary>
    ''' Checked before each root, at each node of the reset loop and before each outgoing link. On
    ''' its own it does not interrupt a node's Execute.
    ''' </summary>
    Private m_bAbort As Boolean
    Private m_oTaskFeedback As cBaseNode.TaskFeedbackDelegate
    Private m_oTaskProgress As cBaseNode.TaskProgressDelegate
    ''' <summary>
    ''' Set only for the duration of Execute, so that Abort can reach the node that is running.
    ''' </summary>
    Private m_oCurrentExecutingNode As cBaseNode
#End Region

#Region "Properties"

    Public WriteOnly Property Abort() As Boolean
        Set(ByVal Value As Boolean)
            m_bAbort = Value
            If IsNothing(m_oCurrentExecutingNode) = False Then m_oCurrentExecutingNode.Aborted = True
        End Set
    End Property
    Public WriteOnly Property TaskFeedback() As cBaseNode.TaskFeedbackDelegate
        Set(ByVal value As cBaseNode.TaskFeedbackDelegate)
            m_oTaskFeedback = value
        End Set
    End Property
    Public WriteOnly Property TaskProgress() As cBaseNode.TaskProgressDelegate
        Set(ByVal value As cBaseNode.TaskProgressDelegate)
            m_oTaskProgress = value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal oFlow As AddFlow)
        m_oFlow = oFlow
    End Sub
#End Region

#Region "Public Methods"
    Public Sub Process()
        Dim oRootList As New ArrayList
        Dim oLinkWrapper As cBaseLink
        Dim oNode As Lassalle.Flow.Node
        Dim oLink As Lassalle.Flow.Link

        RaiseEvent ProcessingStart()

        ' Cleared at the start of each run so that an earlier Abort does not stop a new run.
        m_bAbort = False

        cVariableManager.ClearVariables()
        For Each oNode In m_oFlow.Nodes
            If m_bAbort Then Exit For

            'Reset the Link Counts of each Node in the Chain
            For Each oLink In oNode.Links
                ' A link Tag may be either a cBaseLink or a bare eLinkType value. Both forms are
                ' accepted here and in LinkTypeSorter.
                If TypeOf (oLink.Tag) Is cBaseLink.eLinkType Then
                    oLinkWrapper = New cBaseLink
                    oLinkWrapper.LinkType = oLink.Tag
                Else
                    oLinkWrapper = oLink.Tag
                End If
                oLinkWrapper.Reset()
            Next

            ' Roots are start events and nodes with no incoming links, excluding cVariable nodes.
            ' Start events are inserted at the front, so two start events S1 and S2 followed by a
            ' plain root N run in the order S2, S1, N.
            If (oNode.InLinks.Count = 0 Or (TypeOf oNode.Tag Is cStartEvent)) And (TypeOf oNode.Tag Is cVariable = False) Then
                If TypeOf oNode.Tag Is cStartEvent Then
                    oRootList.Insert(0, oNode)
                Else
                    oRootList.Add(oNode)
                End If
            End If
            ' Every node must carry a cBaseNode in its Tag; any other Tag makes this cast throw.
            CType(oNode.Tag, cBaseNode).Reset()
        Next

        If oRootList.Count > 0 Then
            For Each oNode In oRootList
                If m_bAbort Then Exit For
                ProcessChains(oNode, Nothing, Nothing)
            Next
        Else
            ' When there are no roots nothing runs, but ProcessingComplete is still raised.
            MsgBox("There are no Nodes in the Map that can be used as a starting Point." & vbCrLf & vbCrLf & "Please add a 'Start' Node to resolve this issue", MsgBoxStyle.Exclamation, "Cannot find Starting Point")
        End If

        RaiseEvent ProcessingComplete()

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' A link is skipped in three cases: it waits for the source node's incoming links and not all
    ''' of them were processed; it is disabled; or following it would exceed MaxProcessingCount,
    ''' where -1 means no limit. With a maximum of 2, a count of 2 gives 2 &lt; 3, so the link is
    ''' skipped. A count of 1 gives 2 &lt; 2, which is false, so the link is followed.
    ''' </summary>
    Private Function LinkShouldBeSkipped(ByVal oLink As cBaseLink, ByVal bAllNodeInLinksAreProcessed As Boolean) As Boolean
        Dim bSkipLink As Boolean = False

        If oLink.WaitsForNodeInLinks = True Then
            bSkipLink = bAllNodeInLinksAreProcessed = False
        End If

        If bSkipLink = False Then
            bSkipLink = oLink.Disabled = True OrElse _
            (oLink.MaxProcessingCount <> -1 AndAlso oLink.MaxProcessingCount < oLink.ProcessingCount + 1)
        End If

        Return bSkipLink
    End Function
    ''' <summary>
    ''' Recursive and depth-first: each followed link finishes its whole downstream chain before the
    ''' next sibling link starts. A link back to an earlier node runs that node again, and only
    ''' Disabled, MaxProcessingCount or Abort ends such a loop.
    ''' </summary>
    Public Sub ProcessChains(ByVal oNode As Lassalle.Flow.Node, ByVal oInput As Object, ByVal oSrcLink As cBaseLink)
        Dim bAllNodeInLinksAreProcessed As Boolean
        Dim bLinkSkipped As Boolean = False
        Dim lstSortedLinks As ArrayList
        Dim oBaseNode, oChainedNode As cBaseNode
        Dim eLinkType As cBaseLink.eLinkType
        Dim oChainLink As Lassalle.Flow.Link
        Dim oNodeLink As Lassalle.Flow.Link
        Dim oLink As cBaseLink
        Dim oOutput As Object
        Dim iProcessedInLinks As Integer

        'This process must be suffciently slower than the UI Updates
        Threading.Thread.Sleep(100)

        oBaseNode = CType(oNode.Tag, cBaseNode)
        oBaseNode.FeedbackDelegate = m_oTaskFeedback
        oBaseNode.ProgressDelegate = m_oTaskProgress

        RaiseEvent StartNode(oNode)
        m_oCurrentExecutingNode = oBaseNode
        ' The node receives the previous node's output and the link it arrived by. Roots get
        ' Nothing for both.
        oOutput = oBaseNode.Execute(oInput, oSrcLink)
        m_oCurrentExecutingNode = Nothing
        RaiseEvent Debug(oNode, oBaseNode, oInput, oOutput)
        RaiseEvent EndNode(oNode)

        ' A node left at ensNone stops its chain here with an error box, and none of its outgoing
        ' links are followed.
        If oBaseNode.NodeStatus = cBaseNode.eNodeStatus.ensNone Then
            MsgBox("An operation [" & oBaseNode.DisplayText & "] returned with a status of NONE. Executed nodes must return either Success or Failure", MsgBoxStyle.Critical)
        Else

            For Each oNodeLink In oNode.InLinks
                If TypeOf oNodeLink.Tag Is cBaseLink Then
                    oLink = CType(oNodeLink.Tag, cBaseLink)
                    ' Counts the incoming links that have been followed at least once in this run.
                    ' With 3 incoming links of which 2 have run, bAllNodeInLinksAreProcessed is
                    ' False.
                    If oLink.ProcessingCount > 0 Then iProcessedInLinks += 1
                    oLink = Nothing
                End If
            Next

            bAllNodeInLinksAreProcessed = (iProcessedInLinks = oNode.InLinks.Count)

            'Jump to each Node in the Link if the Query is successful
            lstSortedLinks = SortOutLinks(oNode.OutLinks)
            For Each oChainLink In lstSortedLinks
                If m_bAbort Then Exit For
                If TypeOf oChainLink.Tag Is cBaseLink Then
                    oLink = CType(oChainLink.Tag, cBaseLink)
                    eLinkType = oLink.LinkType
                    bLinkSkipped = LinkShouldBeSkipped(oLink, bAllNodeInLinksAreProcessed)
                    If bLinkSkipped = False Then
                        ' The count rises before the link type is checked. An OnSuccess or
                        ' OnFailure link whose condition fails therefore still counts as processed
                        ' and uses up MaxProcessingCount, even though its destination does not
                        ' run.
                        oLink.IncrementCount()
                        Select Case eLinkType
                            ' Forward and WaitAll links are followed whatever the node's status
                            ' is.
                            Case cBaseLink.eLinkType.eltForward, cBaseLink.eLinkType.eltWaitAll
                                ProcessChains(oChainLink.Dst, oOutput, oLink)
                            Case cBaseLink.eLinkType.eltOnFailure
                                If oBaseNode.NodeStatus = cBaseNode.eNodeStatus.ensFailure Then
                                    ProcessChains(oChainLink.Dst, oOutput, oLink)
                                End If
                            Case cBaseLink.eLinkType.eltOnSuccess
                                If oBaseNode.NodeStatus = cBaseNode.eNodeStatus.ensSuccess Then
                                    ProcessChains(oChainLink.Dst, oOutput, oLink)
                                End If
                            Case cBaseLink.eLinkType.eltFSDirectory
                                If oBaseNode.NodeStatus = cBaseNode.eNodeStatus.ensSuccess Then
                                    ' Directory and file links wrap the output's text in a
                                    ' cFSOperation, passing False for a directory and True for a
                                    ' file. The output must not be Nothing here.
                                    ProcessChains(oChainLink.Dst, New cFSOperation(False, oOutput.ToString), oLink)
                                End If
                            Case cBaseLink.eLinkType.eltFSFile
                                If oBaseNode.NodeStatus = cBaseNode.eNodeStatus.ensSuccess Then
                                    ProcessChains(oChainLink.Dst, New cFSOperation(True, oOutput.ToString), oLink)
                                End If
                        End Select
                    End If
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Sorts a copy, so the flow's own link collection keeps its order.
    ''' </summary>
    Private Function SortOutLinks(ByVal oLinks As LinksCollection) As ArrayList
        Dim lstLinks As New ArrayList(oLinks)
        lstLinks.Sort(New LinkTypeSorter())
        Return lstLinks
    End Function
#End Region

    ''' <summary>
    ''' Orders links by Order first, then by the numeric value of their eLinkType; a link whose Tag
    ''' is a bare eLinkType counts as Order 1. A link with Order 0 therefore comes before any Order
    ''' 1 link, whatever its type. ArrayList.Sort is not stable, so links that are equal on both
    ''' keys may run in any order.
    ''' </summary>
    Public Class LinkTypeSorter
        Implements System.Collections.IComparer
        Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim left, right As cBaseLink.eLinkType
            Dim iOrder1 As Integer = 1
            Dim iOrder2 As Integer = 1
            Dim oWrapper As cBaseLink
            Dim l As Link = a
            If TypeOf l.Tag Is cBaseLink Then
                oWrapper = CType(l.Tag, cBaseLink)
                left = oWrapper.LinkType
                iOrder1 = oWrapper.Order
            Else
                left = CType(l.Tag, cBaseLink.eLinkType)
            End If
            l = CType(b, Link)
            If TypeOf l.Tag Is cBaseLink Then
                oWrapper = CType(l.Tag, cBaseLink)
                right = oWrapper.LinkType
                iOrder2 = oWrapper.Order
            Else
                right = CType(l.Tag, cBaseLink.eLinkType)
            End If
            If iOrder1 = iOrder2 Then
                If left = right Then
                    Return 0
                Else
                    If left > right Then
                        Return 1
                    Else
                        Return -1
                    End If
                End If
            Else
                If iOrder1 > iOrder2 Then
                    Return 1
                Else
                    Return -1
                End If
            End If
        End Function
    End Class


End Class
