' Stand-in for Lassalle.XMLFlow (AddFlow's XML serializer, not served here): writes a whole diagram
' as XML and reads it back.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports Lassalle.Flow

Namespace Lassalle.XMLFlow

    Public Class Serial

        ''' <summary>
        ''' Only these attributes are written: location, size, gradient colour and image index for
        ''' nodes; end indexes and dash style for links; text, draw colour, draw width and URL for
        ''' both. Any other item property is not saved and comes back at its default through
        ''' XMLToFlow, unlike AddFlow's own XMLFlow serializer, which keeps the whole diagram.
        ''' </summary>
        Public Shared Sub FlowToXML(ByVal oWriter As XmlWriter, ByVal oFlow As AddFlow)
            Dim lstNodes As List(Of Node) = oFlow.Nodes.ToList()
            oWriter.WriteStartDocument()
            oWriter.WriteStartElement("AddFlow")
            For Each oItem As Item In oFlow.Items
                If TypeOf oItem Is Node Then
                    Dim oNode As Node = CType(oItem, Node)
                    oWriter.WriteStartElement("Node")
                    oWriter.WriteAttributeString("X", oNode.Location.X.ToString(Globalization.CultureInfo.InvariantCulture))
                    oWriter.WriteAttributeString("Y", oNode.Location.Y.ToString(Globalization.CultureInfo.InvariantCulture))
                    oWriter.WriteAttributeString("Width", oNode.Size.Width.ToString(Globalization.CultureInfo.InvariantCulture))
                    oWriter.WriteAttributeString("Height", oNode.Size.Height.ToString(Globalization.CultureInfo.InvariantCulture))
                    oWriter.WriteAttributeString("GradientColor", oNode.GradientColor.ToArgb().ToString())
                    oWriter.WriteAttributeString("ImageIndex", oNode.ImageIndex.ToString())
                Else
                    Dim oLink As Link = CType(oItem, Link)
                    oWriter.WriteStartElement("Link")
                    oWriter.WriteAttributeString("Org", lstNodes.IndexOf(oLink.Org).ToString())
                    oWriter.WriteAttributeString("Dst", lstNodes.IndexOf(oLink.Dst).ToString())
                    oWriter.WriteAttributeString("DashStyle", oLink.DashStyle.ToString())
                End If
                oWriter.WriteAttributeString("Text", oItem.Text)
                oWriter.WriteAttributeString("DrawColor", oItem.DrawColor.ToArgb().ToString())
                oWriter.WriteAttributeString("DrawWidth", oItem.DrawWidth.ToString())
                oWriter.WriteAttributeString("Url", oItem.Url)
                oWriter.WriteEndElement()
            Next
            oWriter.WriteEndElement()
            oWriter.WriteEndDocument()
            oWriter.Flush()
        End Sub

        Public Shared Sub XMLToFlow(ByVal oReader As XmlReader, ByVal oFlow As AddFlow)
            Dim oDoc As New XmlDocument
            Dim lstNodes As New List(Of Node)
            Dim oItem As Item
            oDoc.Load(oReader)
            For Each oElement As XmlElement In oDoc.DocumentElement.ChildNodes.OfType(Of XmlElement)
                If oElement.Name = "Node" Then
                    Dim oNode As Node = oFlow.Nodes.Add(Num(oElement, "X"), Num(oElement, "Y"), Num(oElement, "Width"), Num(oElement, "Height"))
                    oNode.GradientColor = Color.FromArgb(CInt(oElement.GetAttribute("GradientColor")))
                    oNode.ImageIndex = CInt(oElement.GetAttribute("ImageIndex"))
                    lstNodes.Add(oNode)
                    oItem = oNode
                Else
                    Dim oLink As New Link
                    oLink.DashStyle = CType([Enum].Parse(GetType(DashStyle), oElement.GetAttribute("DashStyle")), DashStyle)
                    oFlow.AddLink(oLink, lstNodes(CInt(oElement.GetAttribute("Org"))), lstNodes(CInt(oElement.GetAttribute("Dst"))))
                    oItem = oLink
                End If
                oItem.Text = oElement.GetAttribute("Text")
                oItem.DrawColor = Color.FromArgb(CInt(oElement.GetAttribute("DrawColor")))
                oItem.DrawWidth = CInt(oElement.GetAttribute("DrawWidth"))
                oItem.Url = oElement.GetAttribute("Url")
            Next
        End Sub

        Private Shared Function Num(ByVal oElement As XmlElement, ByVal sName As String) As Single
            Return Single.Parse(oElement.GetAttribute(sName), Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
