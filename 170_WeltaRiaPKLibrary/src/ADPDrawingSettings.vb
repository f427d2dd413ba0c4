' Holds a set of drawing options and moves them between objects and XML: drawing type, dash style,
' layer naming and order, a colour, and an optional image. The constructor sets defaults.
' CopyFromExisting overwrites all nine fields, and Clone is a fresh default instance filled by it.
' GetSerialization writes each field as a child element with a Value attribute, and
' LoadSerialization reads that layout back. If a field's element or Value is missing or empty,
' LoadSerialization keeps the field's current value, so loading into a new instance leaves the
' constructor defaults in place.
Imports System.Xml
Imports System.Text
Imports System.Drawing

Public Class ADPDrawingSettings

    Public DrawingType As ADPDrawingTypes
    Public DashedStyle As System.Drawing.Drawing2D.DashStyle
    Public UseAssignedWindowNameForLayerName As Boolean
    Public LayerName As String
    Public LayerDrawOrder As Integer
    Public SelectionOrder As Integer
    Public PrimesColor As System.Drawing.Color
    Public DrawImage As Boolean
    Public ImagePath As String

    Public Sub New()
        DrawingType = ADPDrawingTypes.Standard
        DashedStyle = Drawing2D.DashStyle.Dash
        UseAssignedWindowNameForLayerName = True
        LayerName = "Unknown"
        LayerDrawOrder = Integer.MaxValue
        SelectionOrder = Integer.MinValue
        PrimesColor = Color.White
        DrawImage = False
        ImagePath = ""
    End Sub

    ''' <summary>
    ''' Copies every field. Color is a structure and strings are immutable, so afterwards a change
    ''' to one object cannot alter the other. A Nothing source throws NullReferenceException.
    ''' </summary>
    Public Sub CopyFromExisting(ByVal SourceObject As ADPDrawingSettings)

        Me.DrawingType = SourceObject.DrawingType
        Me.DashedStyle = SourceObject.DashedStyle
        Me.UseAssignedWindowNameForLayerName = SourceObject.UseAssignedWindowNameForLayerName
        Me.LayerName = SourceObject.LayerName
        Me.LayerDrawOrder = SourceObject.LayerDrawOrder
        Me.SelectionOrder = SourceObject.SelectionOrder
        Me.PrimesColor = SourceObject.PrimesColor
        Me.DrawImage = SourceObject.DrawImage
        Me.ImagePath = SourceObject.ImagePath

    End Sub

    Public Function Clone() As ADPDrawingSettings
        Dim oClone As New ADPDrawingSettings
        oClone.CopyFromExisting(Me)
        Return oClone
    End Function

    ''' <summary>
    ''' Maps the dash style to a small index: Dash 1, DashDot 2, DashDotDot 3, Dot 4. Solid, Custom
    ''' and any other value give 0.
    ''' </summary>
    Public Function GetLineStyleIndex() As Integer

        Select Case Me.DashedStyle
            Case Drawing2D.DashStyle.Dash
                Return 1
            Case Drawing2D.DashStyle.DashDot
                Return 2
            Case Drawing2D.DashStyle.DashDotDot
                Return 3
            Case Drawing2D.DashStyle.Dot
                Return 4
            Case Else
                Return 0
        End Select

    End Function

#Region "ISerializable Members"

    ''' <summary>
    ''' Builds the XML in memory under a root ADPDrawingSettings element, one child per field. Enums
    ''' are written as their integer value and Booleans as True or False, using the writer settings
    ''' from the shared helper.
    ''' </summary>
    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim oStringBuilder As New Text.StringBuilder
        Dim oXMLWriter As XmlWriter = XmlWriter.Create(oStringBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)

        oXMLWriter.WriteStartElement("ADPDrawingSettings")

        oXMLWriter.WriteStartElement("DrawingType")
        oXMLWriter.WriteAttributeString("Value", CInt(Me.DrawingType).ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("DashedStyle")
        oXMLWriter.WriteAttributeString("Value", CInt(Me.DashedStyle).ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("UseAssignedWindowNameForLayerName")
        oXMLWriter.WriteAttributeString("Value", Me.UseAssignedWindowNameForLayerName.ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("LayerName")
        oXMLWriter.WriteAttributeString("Value", Me.LayerName)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("LayerDrawOrder")
        ' The Integer becomes a string by implicit conversion. The default Integer.MaxValue is
        ' written as 2147483647, and Integer.Parse in LoadSerialization reads it back unchanged.
        oXMLWriter.WriteAttributeString("Value", Me.LayerDrawOrder)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("SelectionOrder")
        oXMLWriter.WriteAttributeString("Value", Me.SelectionOrder)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("PrimesColor")
        ' The KnownColor flag tells LoadSerialization how to read Value. A known colour is written
        ' by name (Color.White gives "White") and read back with Color.FromName. Any other colour
        ' is written as its signed ARGB integer: opaque red from FromArgb(255, 255, 0, 0) becomes
        ' -65536 and is read back with Color.FromArgb.
        oXMLWriter.WriteAttributeString("KnownColor", Me.PrimesColor.IsKnownColor.ToString)
        If Me.PrimesColor.IsKnownColor Then
            oXMLWriter.WriteAttributeString("Value", Me.PrimesColor.ToKnownColor.ToString)
        Else
            oXMLWriter.WriteAttributeString("Value", Me.PrimesColor.ToArgb.ToString)
        End If
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("DrawImage")
        oXMLWriter.WriteAttributeString("Value", Me.DrawImage.ToString)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteStartElement("ImagePath")
        oXMLWriter.WriteAttributeString("Value", Me.ImagePath)
        oXMLWriter.WriteEndElement()

        oXMLWriter.WriteEndElement()

        ' Flush and Close must come before reading the builder, or buffered output, including the
        ' closing root tag, may not have reached it yet.
        oXMLWriter.Flush()
        oXMLWriter.Close()

        Return oStringBuilder.ToString

    End Function

    ''' <summary>
    ''' Parses the text and hands the root element to the node overload. Malformed XML throws
    ''' XmlException from LoadXml.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim oXMLDoc As XmlDocument = New XmlDocument()
        oXMLDoc.LoadXml(ADPSerialization)
        Return Me.LoadSerialization(oXMLDoc.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' Acts only when the node is named ADPDrawingSettings; any other node leaves every field
    ''' untouched. Children may come in any order, unknown names are skipped, and when a name
    ''' repeats the last one wins.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim sMessage As String = ""

        If ADPNode.Name = "ADPDrawingSettings" Then

            For Each xParentNode As XmlNode In ADPNode.ChildNodes
                Dim sValue As String = ""
                ' A child with no Value attribute leaves sValue empty, so the Length checks below
                ' skip it and the field keeps its value.
                If Not IsNothing(xParentNode.Attributes("Value")) Then sValue = xParentNode.Attributes("Value").Value
                Select Case xParentNode.Name
                    ' CInt and Integer.Parse throw on non-numeric text, and Boolean.Parse accepts
                    ' only True or False in any letter case. A malformed value therefore stops the
                    ' load partway, with earlier fields already changed.
                    Case "DrawingType" : If sValue.Length > 0 Then Me.DrawingType = CInt(sValue)
                    Case "DashedStyle" : If sValue.Length > 0 Then Me.DashedStyle = CInt(sValue)
                    Case "UseAssignedWindowNameForLayerName" : If sValue.Length > 0 Then Me.UseAssignedWindowNameForLayerName = Boolean.Parse(sValue)
                    Case "LayerName" : If sValue.Length > 0 Then Me.LayerName = sValue
                    Case "LayerDrawOrder" : If sValue.Length > 0 Then Me.LayerDrawOrder = Integer.Parse(sValue)
                    Case "SelectionOrder" : If sValue.Length > 0 Then Me.SelectionOrder = Integer.Parse(sValue)
                    Case "PrimesColor"
                        Dim bKnownColor As Boolean = False
                        ' A missing or unparsable KnownColor attribute counts as False. Value is
                        ' then parsed as an ARGB integer, so a colour name there throws
                        ' FormatException.
                        If Not xParentNode.Attributes("KnownColor") Is Nothing Then Boolean.TryParse(xParentNode.Attributes("KnownColor").Value, bKnownColor)
                        If sValue.Length > 0 Then
                            If bKnownColor Then
                                Me.PrimesColor = Color.FromName(sValue)
                            Else
                                Me.PrimesColor = Color.FromArgb(Integer.Parse(sValue))
                            End If
                        End If
                    Case "DrawImage" : If sValue.Length > 0 Then Me.DrawImage = Boolean.Parse(sValue)
                    Case "ImagePath" : If sValue.Length > 0 Then Me.ImagePath = sValue
                End Select
            Next

        End If

        Return sMessage

    End Function

#End Region

End Class
