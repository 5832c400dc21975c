Namespace Palettes

    Public Class PaletteManager

        ' One generator for every call, so colours asked for in quick succession differ.
        Private Shared m_oRandom As New Random

        ''' <summary>
        ''' Parses the Palettes resource on each call and returns the Name attribute of every
        ''' Palette element, in document order.
        ''' </summary>
        Public Shared Function GetPalettes() As String()
            Dim arPaletteNames As New ArrayList
            Dim oXml As New Xml.XmlDocument
            oXml.LoadXml(My.Resources.Palettes)

            For Each node As Xml.XmlNode In oXml.SelectNodes("/Palettes/Palette")
                arPaletteNames.Add(node.Attributes("Name").Value)
            Next
            Return CType(arPaletteNames.ToArray(GetType(String)), String())
        End Function

        ''' <summary>
        ''' Colours come from the Colour children of the named palette. An empty name falls back to
        ''' WarmEarth, and an unknown name gives an empty array. The given alpha replaces any stored
        ''' one, so alpha 128 with stored red 200, green 100 and blue 50 yields a half-transparent
        ''' version of that colour.
        ''' </summary>
        Public Shared Function GetPalette(ByVal sPaletteName As String, ByVal iAlphaLevel As Integer) As Color()
            Dim arColours As New ArrayList
            Dim oXml As New Xml.XmlDocument
            Dim oNode As Xml.XmlNode
            Dim iRed As Integer, iGreen As Integer, iBlue As Integer
            If sPaletteName = "" Then sPaletteName = "WarmEarth"
            oXml.LoadXml(My.Resources.Palettes)
            For Each oNode In oXml.SelectNodes("/Palettes/Palette[@Name=""" & sPaletteName & """]/Colour")
                iRed = CInt(oNode.Attributes("Red").Value)
                iGreen = CInt(oNode.Attributes("Green").Value)
                iBlue = CInt(oNode.Attributes("Blue").Value)

                ' Color.FromArgb throws ArgumentException if any component lies outside 0 to 255.
                arColours.Add(Color.FromArgb(iAlphaLevel, iRed, iGreen, iBlue))
            Next
            Return CType(arColours.ToArray(GetType(Color)), Color())
        End Function

        ''' <summary>
        ''' Unlike the overload above, each Colour element must carry its own Alpha attribute, which
        ''' is used as stored.
        ''' </summary>
        Public Shared Function GetPalette(ByVal sPaletteName As String) As Color()
            Dim arColours As New ArrayList
            Dim oXml As New Xml.XmlDocument
            Dim oNode As Xml.XmlNode
            Dim iRed As Integer, iGreen As Integer, iBlue As Integer, iAlpha As Integer
            If sPaletteName = "" Then sPaletteName = "WarmEarth"
            oXml.LoadXml(My.Resources.Palettes)
            For Each oNode In oXml.SelectNodes("/Palettes/Palette[@Name=""" & sPaletteName & """]/Colour")
                iAlpha = CInt(oNode.Attributes("Alpha").Value)
                iRed = CInt(oNode.Attributes("Red").Value)
                iGreen = CInt(oNode.Attributes("Green").Value)
                iBlue = CInt(oNode.Attributes("Blue").Value)

                arColours.Add(Color.FromArgb(iAlpha, iRed, iGreen, iBlue))
            Next
            Return CType(arColours.ToArray(GetType(Color)), Color())
        End Function

        Public Shared Function GetRandomColour() As Color
            ' An alpha of 255 gives a fully opaque colour.
            Return GetRandomColour(255)
        End Function

        Public Shared Function GetRandomColour(ByVal iAlpha As Integer) As Color
            ' Next(256) returns 0 to 255 inclusive, so each channel covers the full range.
            Return Color.FromArgb(iAlpha, m_oRandom.Next(256), m_oRandom.Next(256), m_oRandom.Next(256))
        End Function
        Public Shared Function GetRandomColour(ByVal sPaletteName As String) As Color
            Return GetRandomColour(GetPalette(sPaletteName))
        End Function
        Public Shared Function GetRandomColour(ByVal sPaletteName As String, ByVal Alpha As Integer) As Color
            Return GetRandomColour(GetPalette(sPaletteName, Alpha))
        End Function

        Public Shared Function GetRandomColour(ByVal aPalette() As Color) As Color
            ' Next(Length) picks an index from 0 to Length minus 1. An empty palette, such as one
            ' from an unknown name, makes Next return 0, and the index lookup then throws.
            Return aPalette(m_oRandom.Next(aPalette.Length))
        End Function
        Public Shared Function GetRandomColour(ByVal aPalette() As Color, ByVal Alpha As Integer) As Color
            ' This FromArgb overload keeps the chosen colour's red, green and blue and swaps in
            ' the given alpha.
            Return Color.FromArgb(Alpha, aPalette(m_oRandom.Next(aPalette.Length)))
        End Function
    End Class

End Namespace
