' Stand-in for Lassalle.PrnFlow (AddFlow's printing add-on, not served here): prints, previews and
' sets up the page for a diagram through System.Drawing.Printing and the standard dialogs.
Imports System.Drawing.Printing
Imports Lassalle.Flow

Namespace Lassalle.PrnFlow

    Public Class PrnFlow

        Private ReadOnly m_oDocument As New PrintDocument
        Private m_oFlow As AddFlow
        Public Property FitToPage As Boolean

        Public Sub New()
            AddHandler m_oDocument.PrintPage, AddressOf PrintPage
        End Sub

        Public Sub Print(ByVal oFlow As AddFlow)
            m_oFlow = oFlow
            Using oDialog As New PrintDialog With {.Document = m_oDocument, .UseEXDialog = True}
                If oDialog.ShowDialog() = DialogResult.OK Then m_oDocument.Print()
            End Using
        End Sub

        Public Sub Preview(ByVal oFlow As AddFlow)
            m_oFlow = oFlow
            Using oDialog As New PrintPreviewDialog With {.Document = m_oDocument}
                oDialog.ShowDialog()
            End Using
        End Sub

        Public Sub PageSetup()
            Using oDialog As New PageSetupDialog With {.Document = m_oDocument}
                oDialog.ShowDialog()
            End Using
        End Sub

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim rDiagram As RectangleF = m_oFlow.GetDiagramBounds()
            e.Graphics.TranslateTransform(e.MarginBounds.X, e.MarginBounds.Y)
            If FitToPage AndAlso Not rDiagram.IsEmpty Then
                ' Scaled so that the diagram's whole extent fills the page's margins.
                Dim sScale As Single = Math.Min(e.MarginBounds.Width / (rDiagram.Right + 10), e.MarginBounds.Height / (rDiagram.Bottom + 10))
                e.Graphics.ScaleTransform(sScale, sScale)
            End If
            m_oFlow.DrawDiagram(e.Graphics)
            e.HasMorePages = False
        End Sub

    End Class

End Namespace
