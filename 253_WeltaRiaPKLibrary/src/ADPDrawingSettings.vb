' Holds display settings for a drawing object and converts part of them to and from an XML
' fragment. Clone asks the overridable GetClonedInstance for a new object and then fills it
' through CopyFromExisting, so a subclass that overrides both gets a full copy of its own type.
' GetSerialization writes one element per setting under an ADPDrawingSettings root.
' LoadSerialization matches the same element names and leaves a setting unchanged when its element
' or Value attribute is missing or empty. Tiling, shading, opacity, wrap mode, rotate/flip and
' ColorMatrix are copied by Clone but are not written to the XML.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Xml

#Region " ADP Drawing Settings class"

Public Class ADPDrawingSettings

#Region " Constructors, Property Accessors "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' These are the defaults for a new instance, and LoadSerialization overwrites one only when
    ''' its element carries a non-empty Value.
    ''' </summary>
    Public DrawingType As ADPDrawingTypes = ADPDrawingTypes.Standard
    Public DashedStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Dash
    Public UseAssignedWindowNameForLayerName As Boolean = True
    Public LayerName As String = "Unknown"
    ''' <summary>
    ''' LayerDrawOrder starts at Integer.MaxValue and SelectionOrder at Integer.MinValue, the two
    ''' ends of the Integer range; both are stored as decimal text, e.g. "2147483647".
    ''' </summary>
    Public LayerDrawOrder As Integer = Integer.MaxValue
    Public SelectionOrder As Integer = Integer.MinValue

    Public Property TileImage As Boolean

    Public Property WrapMode As WrapMode

    Public Property RotateFlip As RotateFlipType

    ''' <summary>
    ''' Starts at 1, so a new instance already meets the setter's greater-than-zero rule without
    ''' going through it.
    ''' </summary>
    Private m_TileWidth As Single = 1

    Public Property TileWidth As Single
        Get
            Return m_TileWidth
        End Get
        Set(value As Single)
            ' Zero, negative values and NaN are rejected before the field changes, so a failed set
            ' leaves the old width in place.
            If value <= 0 OrElse Single.IsNaN(value) Then
                Throw New Exception("TileWidth must be a number greater than zero.")
            End If
            m_TileWidth = value
        End Set
    End Property

    Private m_TileHeight As Single = 1

    Public Property TileHeight As Single
        Get
            Return m_TileHeight
        End Get
        Set(value As Single)
            ' Same rule as TileWidth; callers catch it as the base Exception type.
            If value <= 0 OrElse Single.IsNaN(value) Then
                Throw New Exception("TileHeight must be a number greater than zero")
            End If
            m_TileHeight = value
        End Set
    End Property

    Public Property UseColorShading As Boolean

    Public Property ColorShading As Color = Color.Empty

    Private m_Opacity As Single = 1

    Public Property Opacity As Single
        Get
            Return m_Opacity
        End Get
        Set(value As Single)
            ' Both bounds are inclusive, so 0 and 1 are accepted; a rejected value leaves the
            ' stored opacity unchanged.
            If value < 0 OrElse value > 1 Then
                Throw New Exception("Opacity must be between 0 and 1")
            End If
            m_Opacity = value
        End Set
    End Property

    Public PrimesColor As Color = Color.White
    Public DrawImage As Boolean = False
    Public ImagePath As String = String.Empty
    Public OverrideRegionFillColor As Boolean = False

    ''' <summary>
    ''' Color.Empty is not a known color, so it is written through ToArgb and reloaded with
    ''' Color.FromArgb, which gives a color with the same ARGB value but not Color.Empty itself.
    ''' </summary>
    Public RegionFillColor As Color = Color.Empty

    ' Define color matrix for changing image colors
    Public ColorMatrix As String = Nothing

#End Region

#Region " ADP Drawing Settings clone functions "

    ''' <summary>
    ''' Copies every setting field and property from SourceObject onto this instance; a new member
    ''' must be added here or Clone will not carry it. Overriding classes can call this base version
    ''' and then copy their own members.
    ''' </summary>
    Public Overridable Sub CopyFromExisting(ByVal SourceObject As ADPDrawingSettings)
        Me.DrawingType = SourceObject.DrawingType
        Me.DashedStyle = SourceObject.DashedStyle
        Me.UseAssignedWindowNameForLayerName = SourceObject.UseAssignedWindowNameForLayerName
        Me.LayerName = SourceObject.LayerName
        Me.LayerDrawOrder = SourceObject.LayerDrawOrder
        Me.SelectionOrder = SourceObject.SelectionOrder
        Me.PrimesColor = SourceObject.PrimesColor
        Me.DrawImage = SourceObject.DrawImage
        Me.ImagePath = SourceObject.ImagePath
        Me.Opacity = SourceObject.Opacity
        Me.TileImage = SourceObject.TileImage
        Me.TileWidth = SourceObject.TileWidth
        Me.TileHeight = SourceObject.TileHeight
        Me.UseColorShading = SourceObject.UseColorShading
        Me.ColorShading = SourceObject.ColorShading
        Me.WrapMode = SourceObject.WrapMode
        Me.OverrideRegionFillColor = SourceObject.OverrideRegionFillColor
        Me.RegionFillColor = SourceObject.RegionFillColor
        Me.RotateFlip = SourceObject.RotateFlip
        Me.ColorMatrix = SourceObject.ColorMatrix
    End Sub

    Public Overridable Function Clone() As ADPDrawingSettings
        Dim oSettings As ADPDrawingSettings = GetClonedInstance()
        oSettings.CopyFromExisting(DirectCast(Me, ADPDrawingSettings))
        Return oSettings
    End Function

    Public Overridable Function GetClonedInstance() As ADPDrawingSettings
        Return New ADPDrawingSettings()
    End Function

#End Region

#Region " Misc function "

    ''' <summary>
    ''' Gets the Line style Value from Dashed_style enum
    ''' </summary>
    ''' <returns>Index value</returns>
    ''' <remarks></remarks>
    Public Function GetLineStyleIndex() As Integer
        ' Maps the dash style to a small index: Dash 1, DashDot 2, DashDotDot 3, Dot 4; Solid,
        ' Custom and any other value give 0, so the default Dash style returns 1.
        Select Case Me.DashedStyle
            Case Drawing2D.DashStyle.Dash : Return 1
            Case Drawing2D.DashStyle.DashDot : Return 2
            Case Drawing2D.DashStyle.DashDotDot : Return 3
            Case Drawing2D.DashStyle.Dot : Return 4
        End Select
        Return 0
    End Function

#End Region

#Region " Serialization Functions "

    Public Function GetSerialization(ForStandard As Boolean, ForHashCode As Boolean) As String

        ' The XML is built in memory, and the writer takes its formatting from the shared
        ' XmlSettingHelper settings. zBuilder is read only after the writer is closed, so all
        ' buffered output is in it.
        Dim zBuilder As New StringBuilder
        Dim xWriter As XmlWriter = XmlWriter.Create(zBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        ' WriteStartDocument replaced to enable partial file creation, not full xml documentation
        xWriter.WriteStartElement("ADPDrawingSettings")
        ' Each setting becomes an empty element with a Value attribute. Enums are written as
        ' integers, so the default Dash style becomes <DashedStyle Value="1"/>, and renumbering an
        ' enum changes how stored data reads back.
        xWriter.WriteStartElement("DrawingType")
        xWriter.WriteAttributeString("Value", CInt(Me.DrawingType).ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("DashedStyle")
        xWriter.WriteAttributeString("Value", CInt(Me.DashedStyle).ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("UseAssignedWindowNameForLayerName")
        xWriter.WriteAttributeString("Value", Me.UseAssignedWindowNameForLayerName.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("LayerName")
        xWriter.WriteAttributeString("Value", Me.LayerName)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("LayerDrawOrder")
        xWriter.WriteAttributeString("Value", Me.LayerDrawOrder.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("SelectionOrder")
        xWriter.WriteAttributeString("Value", Me.SelectionOrder.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("PrimesColor")
        ' Colors carry a KnownColor flag: a known color stores its KnownColor name, such as White
        ' for the default, and any other color stores its signed ARGB integer. For example, opaque
        ' blue made with FromArgb(255, 0, 0, 255) stores -16776961.
        xWriter.WriteAttributeString("KnownColor", Me.PrimesColor.IsKnownColor.ToString)

        If Me.PrimesColor.IsKnownColor Then
            xWriter.WriteAttributeString("Value", Me.PrimesColor.ToKnownColor.ToString)
        Else
            xWriter.WriteAttributeString("Value", Me.PrimesColor.ToArgb.ToString)
        End If
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("DrawImage")
        xWriter.WriteAttributeString("Value", Me.DrawImage.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("ImagePath")
        xWriter.WriteAttributeString("Value", Me.ImagePath)
        xWriter.WriteEndElement()
        ' The element names OverrideFillColor and FillColor differ from the property names, and
        ' LoadSerialization matches these element names, so both sides must change together.
        xWriter.WriteStartElement("OverrideFillColor")
        xWriter.WriteAttributeString("Value", Me.OverrideRegionFillColor.ToString)
        xWriter.WriteEndElement()
        xWriter.WriteStartElement("FillColor")
        xWriter.WriteAttributeString("KnownColor", Me.RegionFillColor.IsKnownColor.ToString)

        If Me.RegionFillColor.IsKnownColor Then
            xWriter.WriteAttributeString("Value", Me.RegionFillColor.ToKnownColor.ToString)
        Else
            xWriter.WriteAttributeString("Value", Me.RegionFillColor.ToArgb.ToString)
        End If
        xWriter.WriteEndElement() '' End FillColor
        ' Only the root element is closed, and no document start or end is written, so the result
        ' is a fragment that can be embedded in larger XML.
        xWriter.WriteEndElement() '' End ADPDrawingSettings
        ' WriteEndDocument replaced to enable partial file creation, not full xml documentation
        xWriter.Flush()
        xWriter.Close()

        Return zBuilder.ToString

    End Function

    ''' <summary>
    ''' Parses the whole string first, so malformed XML throws from LoadXml before any setting
    ''' changes; it then reads the root element through the node overload.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String

        Dim oXmlDoc As New XmlDocument
        oXmlDoc.LoadXml(ADPSerialization)

        Return LoadSerialization(oXmlDoc.DocumentElement, CheckPKUpdate)

    End Function

    ''' <summary>
    ''' A node with any other name is ignored and nothing changes. Children are matched by name in
    ''' any order and unknown names are skipped. The returned zVersion stays the empty string, as
    ''' nothing in the method assigns it.
    ''' </summary>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim zVersion As String = ""

        If ADPNode.Name = "ADPDrawingSettings" Then
            For Each oChildNode As XmlNode In ADPNode.ChildNodes
                Dim zValue As String = ""
                ' A missing Value attribute leaves zValue empty, so the matching setting keeps its
                ' current value instead of being reset.
                If Not IsNothing(oChildNode.Attributes("Value")) Then
                    zValue = oChildNode.Attributes("Value").Value
                End If
                Select Case oChildNode.Name
                    Case "DrawingType" : If zValue.Length > 0 Then Me.DrawingType = CType(CInt(zValue), ADPDrawingTypes)
                    Case "DashedStyle"
                        If zValue.Length > 0 Then
                            ' CInt throws on non-numeric text, while CType accepts any integer,
                            ' including one with no named DashStyle member.
                            Me.DashedStyle = CType(CInt(zValue), System.Drawing.Drawing2D.DashStyle)
                        End If
                    Case "UseAssignedWindowNameForLayerName" : If zValue.Length > 0 Then Me.UseAssignedWindowNameForLayerName = Boolean.Parse(zValue)
                    Case "LayerName" : If zValue.Length > 0 Then Me.LayerName = zValue
                    ' Integer.Parse throws on bad text, which ends the load with the settings read
                    ' before it already applied.
                    Case "LayerDrawOrder" : If zValue.Length > 0 Then Me.LayerDrawOrder = Integer.Parse(zValue)
                    Case "SelectionOrder" : If zValue.Length > 0 Then Me.SelectionOrder = Integer.Parse(zValue)
                    Case "PrimesColor"
                        Dim zIsKnownColor As Boolean = False
                        If oChildNode.Attributes("KnownColor") IsNot Nothing Then
                            ' TryParse leaves the flag False when the text is not a boolean, so
                            ' the value is then parsed as an ARGB integer.
                            Boolean.TryParse(oChildNode.Attributes("KnownColor").Value, zIsKnownColor)
                        End If
                        If zValue.Length > 0 Then
                            If zIsKnownColor Then
                                Me.PrimesColor = Color.FromName(zValue)
                            Else
                                Me.PrimesColor = Color.FromArgb(Integer.Parse(zValue))
                            End If
                        End If
                    Case "DrawImage" : If zValue.Length > 0 Then Me.DrawImage = Boolean.Parse(zValue)
                    Case "ImagePath" : If zValue.Length > 0 Then Me.ImagePath = zValue
                    Case "OverrideFillColor" : If zValue.Length > 0 Then Me.OverrideRegionFillColor = Boolean.Parse(zValue)
                    Case "FillColor"
                        Dim zIsKnownColor As Boolean = False
                        If oChildNode.Attributes("KnownColor") IsNot Nothing Then
                            Boolean.TryParse(oChildNode.Attributes("KnownColor").Value, zIsKnownColor)
                        End If
                        If zValue.Length > 0 Then
                            If zIsKnownColor Then
                                Me.RegionFillColor = Color.FromName(zValue)
                            Else
                                Me.RegionFillColor = Color.FromArgb(Integer.Parse(zValue))
                            End If
                        End If
                End Select
            Next
        End If

        Return zVersion

    End Function

#End Region

End Class

#End Region
