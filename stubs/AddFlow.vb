' Stand-in for Lassalle AddFlow (a commercial diagram control that is not served here): holds,
' paints and hit-tests nodes and links, and selects them by mouse. Only what FileSavvy uses.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D

Namespace Lassalle.Flow

    Public Enum ShadowStyle
        None
        Drop
    End Enum

    Public Enum BackMode
        None
        Opaque
    End Enum

    Public Enum LineStyle
        Line
        Polyline
    End Enum

    Public Enum ArrowStyle
        None
        Triangle
        Filled
    End Enum

    Public Class ShadowProp
        Public Property Style As ShadowStyle
    End Class

    Public Class ShapeProp
        Public Property Style As Integer
    End Class

    Public Class LineProp
        Public Property Style As LineStyle
        Public Property RoundedCorner As Boolean
    End Class

    Public Class ArrowProp
        Public Property Style As ArrowStyle = ArrowStyle.Triangle
    End Class

    Public MustInherit Class Item
        Friend m_oFlow As AddFlow
        Public Property Tag As Object
        Public Property Url As String = ""
        Private m_Text As String = ""
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                Changed()
            End Set
        End Property
        Private m_DrawColor As Color = Color.Black
        Public Property DrawColor As Color
            Get
                Return m_DrawColor
            End Get
            Set(ByVal value As Color)
                m_DrawColor = value
                Changed()
            End Set
        End Property
        Private m_DrawWidth As Integer = 1
        Public Property DrawWidth As Integer
            Get
                Return m_DrawWidth
            End Get
            Set(ByVal value As Integer)
                m_DrawWidth = value
                Changed()
            End Set
        End Property
        Public Property Font As Font
        Public Property Tooltip As String = ""
        Public Property OwnerDraw As Boolean

        Public Property Selected As Boolean
            Get
                Return m_oFlow IsNot Nothing AndAlso m_oFlow.SelectedItems.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                If m_oFlow Is Nothing OrElse value = Selected Then Return
                If value Then m_oFlow.SelectedItems.Add(Me) Else m_oFlow.SelectedItems.Remove(Me)
            End Set
        End Property

        ''' <summary>Repaints the diagram after a change of looks.</summary>
        Protected Sub Changed()
            If m_oFlow IsNot Nothing Then m_oFlow.Invalidate()
        End Sub

        Friend MustOverride Function HitTest(ByVal pt As PointF) As Boolean
        Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal oFont As Font, ByVal bSelected As Boolean)
    End Class

    Public Class Node
        Inherits Item

        Private m_Location As PointF
        Public Property Location As PointF
            Get
                Return m_Location
            End Get
            Set(ByVal value As PointF)
                m_Location = value
                Changed()
            End Set
        End Property
        Private m_Size As SizeF = New SizeF(60, 40)
        Public Property Size As SizeF
            Get
                Return m_Size
            End Get
            Set(ByVal value As SizeF)
                m_Size = value
                Changed()
            End Set
        End Property
        Private m_GradientColor As Color = Color.LightSteelBlue
        Public Property GradientColor As Color
            Get
                Return m_GradientColor
            End Get
            Set(ByVal value As Color)
                m_GradientColor = value
                Changed()
            End Set
        End Property
        Public Property ImageIndex As Integer = -1
        Public Property Shadow As New ShadowProp
        Public Property Shape As New ShapeProp

        Public ReadOnly Property Rect As RectangleF
            Get
                Return New RectangleF(Location, Size)
            End Get
        End Property

        Public ReadOnly Property Links As LinksCollection
            Get
                Return SelectLinks(Function(l) l.Org Is Me OrElse l.Dst Is Me)
            End Get
        End Property
        Public ReadOnly Property InLinks As LinksCollection
            Get
                Return SelectLinks(Function(l) l.Dst Is Me)
            End Get
        End Property
        Public ReadOnly Property OutLinks As LinksCollection
            Get
                Return SelectLinks(Function(l) l.Org Is Me)
            End Get
        End Property

        Private Function SelectLinks(ByVal fWhich As Func(Of Link, Boolean)) As LinksCollection
            If m_oFlow Is Nothing Then Return New LinksCollection(New List(Of Link))
            Return New LinksCollection(m_oFlow.Items.OfType(Of Link).Where(fWhich).ToList())
        End Function

        ''' <summary>A copy of the node's looks and Tag, in no diagram and with no links.</summary>
        Public Function Clone() As Object
            Dim oNew As Node = CType(MemberwiseClone(), Node)
            oNew.m_oFlow = Nothing
            oNew.Shadow = New ShadowProp With {.Style = Shadow.Style}
            oNew.Shape = New ShapeProp With {.Style = Shape.Style}
            Return oNew
        End Function

        Friend Overrides Function HitTest(ByVal pt As PointF) As Boolean
            Return Rect.Contains(pt)
        End Function

        ''' <summary>
        ''' Shadow, Shape and OwnerDraw are ignored here, so every node paints as the same gradient
        ''' rectangle, whereas AddFlow draws a node's shape and shadow from those properties.
        ''' </summary>
        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal oFont As Font, ByVal bSelected As Boolean)
            Dim r As RectangleF = Rect
            Using oBrush As New LinearGradientBrush(r, Color.White, GradientColor, LinearGradientMode.Vertical)
                g.FillRectangle(oBrush, r)
            End Using
            Using oPen As New Pen(DrawColor, DrawWidth)
                g.DrawRectangle(oPen, r.X, r.Y, r.Width, r.Height)
            End Using
            If m_oFlow IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < m_oFlow.Images.Count Then
                g.DrawImage(m_oFlow.Images(ImageIndex), r.X + 2, r.Y + 2, 16, 16)
            End If
            Using oFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(Text, If(Font, oFont), Brushes.Black, r, oFormat)
            End Using
            If bSelected Then
                Using oPen As New Pen(SystemColors.Highlight, 2) With {.DashStyle = DashStyle.Dot}
                    g.DrawRectangle(oPen, r.X - 3, r.Y - 3, r.Width + 6, r.Height + 6)
                End Using
            End If
        End Sub
    End Class

    Public Class Link
        Inherits Item

        Public Property Org As Node
        Public Property Dst As Node
        Public Property Line As New LineProp
        Public Property ArrowOrg As New ArrowProp With {.Style = ArrowStyle.None}
        Public Property ArrowDst As New ArrowProp
        Private m_DashStyle As DashStyle = DashStyle.Solid
        Public Property DashStyle As DashStyle
            Get
                Return m_DashStyle
            End Get
            Set(ByVal value As DashStyle)
                m_DashStyle = value
                Changed()
            End Set
        End Property
        Public Property BackMode As BackMode

        Public Sub New()
        End Sub

        ''' <summary>A new link that takes its looks from a template link, such as DefLinkProp.</summary>
        Public Sub New(ByVal oTemplate As Link)
            DrawColor = oTemplate.DrawColor
            DrawWidth = oTemplate.DrawWidth
            Font = oTemplate.Font
            DashStyle = oTemplate.DashStyle
            BackMode = oTemplate.BackMode
            Line = New LineProp With {.Style = oTemplate.Line.Style, .RoundedCorner = oTemplate.Line.RoundedCorner}
            ArrowOrg = New ArrowProp With {.Style = oTemplate.ArrowOrg.Style}
            ArrowDst = New ArrowProp With {.Style = oTemplate.ArrowDst.Style}
        End Sub

        Private Function Ends() As PointF()
            Dim a As RectangleF = Org.Rect, b As RectangleF = Dst.Rect
            Return {New PointF(a.X + a.Width / 2, a.Y + a.Height / 2), New PointF(b.X + b.Width / 2, b.Y + b.Height / 2)}
        End Function

        Friend Overrides Function HitTest(ByVal pt As PointF) As Boolean
            Dim p() As PointF = Ends()
            Dim dx As Single = p(1).X - p(0).X, dy As Single = p(1).Y - p(0).Y
            Dim len2 As Single = dx * dx + dy * dy
            If len2 = 0 Then Return False
            Dim t As Single = Math.Max(0, Math.Min(1, ((pt.X - p(0).X) * dx + (pt.Y - p(0).Y) * dy) / len2))
            Dim ex As Single = p(0).X + t * dx - pt.X, ey As Single = p(0).Y + t * dy - pt.Y
            Return ex * ex + ey * ey <= 16
        End Function

        ''' <summary>
        ''' This draws every link as a straight line from centre to centre with an arrow at the
        ''' destination end only, whatever Line, ArrowOrg, ArrowDst and BackMode hold, whereas
        ''' AddFlow draws each link by those settings.
        ''' </summary>
        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal oFont As Font, ByVal bSelected As Boolean)
            Dim p() As PointF = Ends()
            ' The line ends at the border of the destination node, where its arrow is drawn.
            Dim r As RectangleF = Dst.Rect
            Dim dx As Single = p(1).X - p(0).X, dy As Single = p(1).Y - p(0).Y
            Dim k As Single = 1
            If dx <> 0 Then k = Math.Min(k, Math.Abs(r.Width / 2 / dx))
            If dy <> 0 Then k = Math.Min(k, Math.Abs(r.Height / 2 / dy))
            Dim pEnd As New PointF(p(1).X - dx * k, p(1).Y - dy * k)
            Using oPen As New Pen(If(bSelected, SystemColors.Highlight, DrawColor), If(bSelected, DrawWidth + 2, DrawWidth))
                oPen.DashStyle = DashStyle
                oPen.CustomEndCap = New AdjustableArrowCap(4, 5, True)
                g.DrawLine(oPen, p(0), pEnd)
            End Using
            If Text <> "" Then
                g.DrawString(Text, If(Font, oFont), New SolidBrush(DrawColor), (p(0).X + pEnd.X) / 2, (p(0).Y + pEnd.Y) / 2)
            End If
        End Sub
    End Class

    Public Class LinksCollection
        Inherits ReadOnlyCollection(Of Link)
        Public Sub New(ByVal lstLinks As IList(Of Link))
            MyBase.New(lstLinks)
        End Sub
    End Class

    ''' <summary>Every node and link of the diagram. Removing a node removes its links too.</summary>
    Public Class ItemsCollection
        Inherits Collection(Of Item)
        Private ReadOnly m_oFlow As AddFlow
        Friend Sub New(ByVal oFlow As AddFlow)
            m_oFlow = oFlow
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Item)
            item.m_oFlow = m_oFlow
            MyBase.InsertItem(index, item)
            m_oFlow.Invalidate()
        End Sub
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim oItem As Item = Me(index)
            MyBase.RemoveItem(index)
            m_oFlow.SelectedItems.Remove(oItem)
            If TypeOf oItem Is Node Then
                For Each oLink As Link In Me.OfType(Of Link).Where(Function(l) l.Org Is oItem OrElse l.Dst Is oItem).ToList()
                    Remove(oLink)
                Next
            End If
            oItem.m_oFlow = Nothing
            m_oFlow.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            m_oFlow.SelectedItems.Clear()
            For Each oItem As Item In Me
                oItem.m_oFlow = Nothing
            Next
            MyBase.ClearItems()
            m_oFlow.Invalidate()
        End Sub
    End Class

    ''' <summary>The nodes of the diagram, a view of its Items.</summary>
    Public Class NodesCollection
        Implements IEnumerable(Of Node)
        Private ReadOnly m_oFlow As AddFlow
        Friend Sub New(ByVal oFlow As AddFlow)
            m_oFlow = oFlow
        End Sub
        Public Function Add(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single) As Node
            Return Add(New Node With {.Location = New PointF(x, y), .Size = New SizeF(width, height)})
        End Function
        Public Function Add(ByVal oNode As Node) As Node
            m_oFlow.Items.Add(oNode)
            Return oNode
        End Function
        Public Sub Remove(ByVal oNode As Node)
            m_oFlow.Items.Remove(oNode)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_oFlow.Items.OfType(Of Node).Count()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Node) Implements IEnumerable(Of Node).GetEnumerator
            Return m_oFlow.Items.OfType(Of Node).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The selected items in the order they were selected.</summary>
    Public Class SelectedItemsCollection
        Inherits Collection(Of Item)
        Private ReadOnly m_oFlow As AddFlow
        Friend Sub New(ByVal oFlow As AddFlow)
            m_oFlow = oFlow
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Item)
            MyBase.InsertItem(index, item)
            m_oFlow.Invalidate()
        End Sub
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            m_oFlow.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            m_oFlow.Invalidate()
        End Sub
    End Class

    Public Class AddFlow
        Inherits Control

        Public ReadOnly Property Items As ItemsCollection
        Public ReadOnly Property Nodes As NodesCollection
        Public ReadOnly Property SelectedItems As SelectedItemsCollection
        Public ReadOnly Property Images As New List(Of Image)
        Public Property DefLinkProp As New Link

        Public Sub New()
            Items = New ItemsCollection(Me)
            Nodes = New NodesCollection(Me)
            SelectedItems = New SelectedItemsCollection(Me)
            SetStyle(ControlStyles.Selectable Or ControlStyles.StandardClick Or ControlStyles.StandardDoubleClick Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        ''' <summary>The last item selected, or Nothing.</summary>
        Public ReadOnly Property SelectedItem As Item
            Get
                If SelectedItems.Count = 0 Then Return Nothing
                Return SelectedItems(SelectedItems.Count - 1)
            End Get
        End Property

        Public Sub AddLink(ByVal oLink As Link, ByVal oOrg As Node, ByVal oDst As Node)
            oLink.Org = oOrg
            oLink.Dst = oDst
            Items.Add(oLink)
        End Sub

        ''' <summary>Client coordinates to diagram coordinates (the diagram does not scroll).</summary>
        Public Function PointToAddFlow(ByVal pt As Point) As Point
            Return pt
        End Function

        ''' <summary>The topmost item under a diagram point: nodes over links.</summary>
        Public Function GetItemAt(ByVal pt As PointF) As Item
            Dim oHit As Item = Items.OfType(Of Node).LastOrDefault(Function(n) n.HitTest(pt))
            If oHit Is Nothing Then oHit = Items.OfType(Of Link).LastOrDefault(Function(l) l.HitTest(pt))
            Return oHit
        End Function

        ''' <summary>Plain keys are the diagram's own input, not menu mnemonics.</summary>
        Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            Dim oHit As Item = GetItemAt(PointToAddFlow(e.Location))
            If oHit Is Nothing Then
                SelectedItems.Clear()
            ElseIf (ModifierKeys And Keys.Control) = Keys.Control Then
                oHit.Selected = Not oHit.Selected
            ElseIf Not (e.Button = MouseButtons.Right AndAlso oHit.Selected) Then
                SelectedItems.Clear()
                oHit.Selected = True
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>Draws the whole diagram, links under nodes, selection marked.</summary>
        Public Sub DrawDiagram(ByVal g As Graphics)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each oItem As Item In Items.OfType(Of Link).Cast(Of Item).Concat(Items.OfType(Of Node))
                oItem.Draw(g, Font, SelectedItems.Contains(oItem))
            Next
        End Sub

        ''' <summary>The area that the diagram's nodes cover.</summary>
        Public Function GetDiagramBounds() As RectangleF
            Dim r As RectangleF = RectangleF.Empty
            For Each oNode As Node In Nodes
                r = If(r.IsEmpty, oNode.Rect, RectangleF.Union(r, oNode.Rect))
            Next
            Return r
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            DrawDiagram(e.Graphics)
        End Sub

    End Class

End Namespace
