' Keeps an AddFlow diagram in step with the objects stored in each item's Tag: nodes carry a
' cBaseNode and links carry a cBaseLink, and the drawing is always rebuilt from those objects. New
' nodes and links are created here, given their Tag, and styled at once. A node's border depends
' on how many links it has, so adding or removing a link repaints both of its end nodes. Selection
' helpers read SelectedItem and SelectedItems to decide between retyping a link and creating new
' ones.
Option Explicit On


Public Class cMapManager
   Private m_oFlow As Lassalle.Flow.AddFlow

   Public Sub New(ByVal oFlow As Lassalle.Flow.AddFlow)
      m_oFlow = oFlow
   End Sub

   Public Function SelectedIsNode() As Boolean
      Return TypeOf m_oFlow.SelectedItem Is Lassalle.Flow.Node
   End Function

   Public Function TwoNodesSelected() As Boolean
      If m_oFlow.SelectedItems.Count <> 2 Then Return False
      Return (TypeOf m_oFlow.SelectedItems.Item(0) Is Lassalle.Flow.Node) And (TypeOf m_oFlow.SelectedItems.Item(1) Is Lassalle.Flow.Node)
   End Function

   ''' <summary>
   ''' The Tag is cleared before removal, so the removed node no longer refers to its cBaseNode.
   ''' </summary>
   Public Sub RemoveNode(ByVal oNode As Lassalle.Flow.Node)
      oNode.Tag = Nothing
      m_oFlow.Nodes.Remove(oNode)
   End Sub

   Public Function GetNodeType(ByVal oNode As Lassalle.Flow.Node) As Type
      If IsNothing(oNode) OrElse IsNothing(oNode.Tag) Then Return Nothing
      Return oNode.Tag.GetType
   End Function

   Public Function GetBaseNode(ByVal oNode As Lassalle.Flow.Node) As cBaseNode
      Dim oBaseNode As cBaseNode = Nothing
      If Not IsNothing(oNode) Then oBaseNode = oNode.Tag
      Return oBaseNode
   End Function
   ''' <summary>
   ''' Every node's Tag must hold a cBaseNode, because Reset is called on it without any check.
   ''' </summary>
   Public Sub ResetAllNodeStyles()
      For Each oNode As Lassalle.Flow.Node In m_oFlow.Nodes
         CType(oNode.Tag, cBaseNode).Reset()
         Me.SetNodeAppearance(oNode)
      Next
   End Sub

   Public Sub SetNodeAppearance(ByVal oNode As Lassalle.Flow.Node, Optional ByVal oBaseNode As cBaseNode = Nothing)
      If IsNothing(oBaseNode) Then oBaseNode = oNode.Tag

      oNode.Size = New SizeF(60, 40)
      oNode.Shadow.Style = Lassalle.Flow.ShadowStyle.None
      oNode.Shape.Style = 36

      ' A status not listed here leaves the node's previous gradient color unchanged.
      Select Case oBaseNode.NodeStatus
         Case cBaseNode.eNodeStatus.STATUS_ERROR
            oNode.GradientColor = Drawing.Color.Crimson
         Case cBaseNode.eNodeStatus.STATUS_RUNNING
            oNode.GradientColor = Drawing.Color.ForestGreen
         Case cBaseNode.eNodeStatus.STATUS_IDLE
            oNode.GradientColor = Drawing.Color.LightSteelBlue
      End Select


      oNode.Text = oBaseNode.DisplayText
      oNode.ImageIndex = oBaseNode.ImageIndex

      ' The first matching branch wins. A node with no incoming links, or any cStartEvent, gets a
      ' thick green border unless it is a cVariable. Otherwise a node with no outgoing links is
      ' red. For example, a lone non-variable node is green, not red.
      If (oNode.InLinks.Count = 0 Or TypeOf oNode.Tag Is cStartEvent) And Not TypeOf oNode.Tag Is cVariable Then
         oNode.DrawColor = Drawing.Color.Green
         oNode.DrawWidth = 2
      ElseIf oNode.OutLinks.Count = 0 Then
         oNode.DrawColor = Drawing.Color.Red
         oNode.DrawWidth = 2
      Else
         oNode.DrawColor = Drawing.Color.Black
         oNode.DrawWidth = 1
      End If
   End Sub

   ''' <summary>
   ''' X and Y are screen coordinates, converted to client and then to diagram coordinates. eType
   ''' must be a cBaseNode type with a parameterless constructor.
   ''' </summary>
   Public Function AddGenericNode(ByVal eType As Type, ByVal X As Single, ByVal Y As Single, Optional ByVal sDefaultValue As String = "") As Lassalle.Flow.Node
      Dim ptLocation As Drawing.Point = m_oFlow.PointToAddFlow(m_oFlow.PointToClient(New Point(X, Y)))
      Dim oNode As Lassalle.Flow.Node = Nothing
      Dim oBaseNode As cBaseNode
      oNode = m_oFlow.Nodes.Add(ptLocation.X, ptLocation.Y, 60, 40)
      oBaseNode = Activator.CreateInstance(eType)
      ' The item count is taken after the node is added and includes links, so it counts the new
      ' node too.
      oBaseNode.InitializeNode(sDefaultValue, m_oFlow.Items.Count)
      oNode.Tag = oBaseNode
      Me.SetNodeAppearance(oNode, oBaseNode)
      Return oNode
   End Function

   ''' <summary>
   ''' The calls go through g_oMapMan rather than Me. When nothing is selected or only one item is,
   ''' the loop does nothing.
   ''' </summary>
   Public Sub SetOrCreateLink(ByVal eType As cBaseLink.eLinkType)
      If Me.SelectedIsLink Then
         g_oMapMan.SetLinkType(Me.m_oFlow.SelectedItem, eType)
      Else
         ' Each selected item except the last is linked to the last one; selecting A, B and C
         ' gives the links A→C and B→C.
         For ix As Integer = 0 To m_oFlow.SelectedItems.Count - 2
            g_oMapMan.AddGenericLink(eType, m_oFlow.SelectedItems(ix), m_oFlow.SelectedItems(m_oFlow.SelectedItems.Count - 1))
         Next
      End If
   End Sub

   Public Function SelectedIsLink() As Boolean
      Return TypeOf m_oFlow.SelectedItem Is Lassalle.Flow.Link
   End Function

   Public Function SelectedAreNodes() As Boolean
      Dim bResult As Boolean = True
      For Each oItem As Object In m_oFlow.SelectedItems
         If Not (TypeOf oItem Is Lassalle.Flow.Node) Then
            bResult = False
            Exit For
         End If
      Next
      Return bResult
   End Function

   Public Sub SetLinkAppearance(ByVal oLink As Lassalle.Flow.Link, Optional ByVal oBaseLink As cBaseLink = Nothing)
      If IsNothing(oBaseLink) Then oBaseLink = oLink.Tag

      oLink.BackMode = Lassalle.Flow.BackMode.None
      oLink.Font = New Drawing.Font(m_oFlow.Font, Drawing.FontStyle.Bold)
      oLink.Line.Style = Lassalle.Flow.LineStyle.Polyline
      oLink.Line.RoundedCorner = True

      ' WaitsForNodeInLinks is shown as a filled origin arrow, otherwise as a plain triangle.
      If oBaseLink.WaitsForNodeInLinks Then
         oLink.ArrowOrg.Style = Lassalle.Flow.ArrowStyle.Filled
      Else
         oLink.ArrowOrg.Style = Lassalle.Flow.ArrowStyle.Triangle
      End If

      oLink.Text = oBaseLink.DisplayText
      oLink.Tooltip = oBaseLink.ToolTipText
      oLink.DrawColor = oBaseLink.Color
      oLink.DashStyle = oBaseLink.LinkStyle
   End Sub

   Public Sub SetLinkType(ByVal oLink As Lassalle.Flow.Link, ByVal eType As cBaseLink.eLinkType)
      Dim oBaseLink As cBaseLink
      If Not IsNothing(oLink.Tag) Then
         ' A Tag holding a bare eLinkType is wrapped in a new cBaseLink first. The value is
         ' overwritten by eType right after.
         If TypeOf oLink.Tag Is cBaseLink.eLinkType Then
            oBaseLink = New cBaseLink
            oBaseLink.LinkType = oLink.Tag
         Else
            oBaseLink = oLink.Tag
         End If
      Else
         oBaseLink = New cBaseLink
      End If
      oLink.Tag = oBaseLink
      oBaseLink.LinkType = eType
      Me.SetLinkAppearance(oLink, oBaseLink)
   End Sub

   Public Function AddGenericLink(ByVal eType As cBaseLink.eLinkType, ByVal oSrcNode As Lassalle.Flow.Node, ByVal oDestNode As Lassalle.Flow.Node) As Lassalle.Flow.Link
      Dim lnk As New Lassalle.Flow.Link(m_oFlow.DefLinkProp)

      lnk.Tag = New cBaseLink
      Me.SetLinkType(lnk, eType)

      ' AddLink changes both nodes' link counts, so their borders must be recomputed.
      m_oFlow.AddLink(lnk, oSrcNode, oDestNode)

      Me.SetNodeAppearance(oSrcNode)
      Me.SetNodeAppearance(oDestNode)
      Return lnk
   End Function

   Public Sub RemoveItem(ByVal oItem As Lassalle.Flow.Item)
      If oItem Is Nothing = False Then
         ' The item is removed by its index. The link still knows its Org and Dst afterwards, so
         ' both ends can be repainted.
         Dim ix As Integer = m_oFlow.Items.IndexOf(oItem)
         m_oFlow.Items.RemoveAt(ix)
         If TypeOf oItem Is Lassalle.Flow.Link Then
            With CType(oItem, Lassalle.Flow.Link)
               Me.SetNodeAppearance(.Org)
               Me.SetNodeAppearance(.Dst)
            End With
         End If
      End If
   End Sub
   Public Function ValidateMap() As Boolean
      Dim bResult As Boolean = True

      Return bResult
   End Function
End Class
