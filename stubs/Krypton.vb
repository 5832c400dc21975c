' Stand-in for ComponentFactory.Krypton.Toolkit (a commercial themed-controls library that is not
' served here): plain Windows Forms controls with only the members FileSavvy uses.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonForm
        Inherits Form
    End Class

    Public Class KryptonSplitContainer
        Inherits SplitContainer
    End Class

    Public Class KryptonPalette
        Inherits Component
    End Class

    Public Class KryptonManager
        Inherits Component
    End Class

    ''' <summary>A button shown in the header of a KryptonHeaderGroup.</summary>
    Public Class ButtonSpecHeaderGroup
        Inherits Component
        Public Event Click As EventHandler
        Public Property Text As String = ""
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A titled panel: a header with its text and buttons over a content Panel.</summary>
    Public Class KryptonHeaderGroup
        Inherits Control

        Private ReadOnly m_oHeader As New Panel With {.Dock = DockStyle.Top, .Height = 22, .BackColor = SystemColors.ActiveCaption}
        Private ReadOnly m_oTitle As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = SystemColors.ActiveCaptionText}
        Public ReadOnly Property Panel As New Panel With {.Dock = DockStyle.Fill}
        Public ReadOnly Property ButtonSpecs As ButtonSpecCollection

        Public Sub New()
            ButtonSpecs = New ButtonSpecCollection(m_oHeader)
            m_oHeader.Controls.Add(m_oTitle)
            Controls.Add(Panel)
            Controls.Add(m_oHeader)
        End Sub

        Public Overrides Property Text As String
            Get
                Return m_oTitle.Text
            End Get
            Set(ByVal value As String)
                m_oTitle.Text = value
            End Set
        End Property

        Public Class ButtonSpecCollection
            Inherits Collection(Of ButtonSpecHeaderGroup)
            Private ReadOnly m_oHeader As Panel
            Friend Sub New(ByVal oHeader As Panel)
                m_oHeader = oHeader
            End Sub
            ''' <summary>
            ''' A header button is built only when a spec is added, from its Text at that moment;
            ''' removing the spec or changing its Text later leaves the header as it is, whereas
            ''' Krypton keeps header buttons in step with ButtonSpecs.
            ''' </summary>
            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ButtonSpecHeaderGroup)
                MyBase.InsertItem(index, item)
                Dim btn As New Button With {.Text = item.Text, .Dock = DockStyle.Right, .AutoSize = True, .FlatStyle = FlatStyle.Flat}
                AddHandler btn.Click, Sub() item.PerformClick()
                m_oHeader.Controls.Add(btn)
            End Sub
        End Class
    End Class

End Namespace
