' Models a stile-and-rail wood panel with one owned child, a wood detail shape that takes the
' panel's geometry on each Recalculate. DrawMeLayers draws that detail and then builds two chains
' of offset layers from the calculation specifications: beading details first, then raised-panel
' details. Steps measured from the panel have the prefit offsets subtracted. The raised chain
' links back to the last beading layer, so the beading loop must run first. The wood detail is
' also copied, serialized under its own XML element and reported as a child parametric.
Imports System.Xml
Imports ZALDETIA.CommonLibrary
Public Class SnRWoodPanelParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Holds the drawn wood shape; it has no geometry of its own until Recalculate copies the panel
    ''' into it.
    ''' </summary>
    Private oWoodDetail As New GeneralShapeParametric

    ''' <summary>
    ''' The specification is created with a reference to this panel and of the wood type, so the
    ''' shadowing property's cast succeeds. The wood detail is assigned the panel's DrawingSettings
    ''' only after they are configured above.
    ''' </summary>
    Public Sub New()
        DrawingSettings.LayerName = "Wood Panel"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100
        CalculationSpecifications = New StileAndRailWoodPanelCalculationSpecifications(Me)
        oWoodDetail.DrawingSettings = DrawingSettings
    End Sub

    Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
        Get
            Return AStileAndRailPanelParametric.StileAndRailPanelTypes.WoodPanel
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRWoodPanel
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.Wood_Panel
        End Get
    End Property

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' The base recalculation runs first so the geometry copied into the wood detail is
        ' current; OnRecalculated is raised only after the child is updated.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        oWoodDetail.SimpleCopyFromExisting(Me)
        oWoodDetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' Output order is the wood detail, then the beading layers with their linking lines, then the
    ''' raised layers with theirs, and finally the panel's adorners.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturnList As New ArrayList
        If oWoodDetail.ValidForDrawing Then
            oReturnList.AddRange(oWoodDetail.DrawMeLayers(oALLayers))
        End If

        Dim iKeys As New List(Of Integer)
        For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
            iKeys.Add(oKVP.Key)
        Next
        iKeys.Sort()
        Dim oPreviousLayer As AAdvacnedDrawingParametric = Nothing, oOffsetLayer As AAdvacnedDrawingParametric = Nothing
        For i As Integer = 0 To iKeys.Count - 1
            'first we'll generate the offset layers.
            oOffsetLayer = Nothing
            ' FromGlass and any other non-sequential type fall to Case Else, so every beading
            ' layer here is measured from the panel.
            Select Case CalculationSpecifications.BeadingDetailOffsettingType
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                    If i = 0 Then
                        ' Only steps measured from the panel subtract PanelPrefitOffsets, while
                        ' later sequential steps apply the raw offset to the previous layer. For
                        ' example, keys 1 and 2 in sequence give the panel offset by (offset 1
                        ' minus prefit), and then that shape offset by offset 2.
                        oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
                    Else
                        If Not IsNothing(oPreviousLayer) Then
                            oOffsetLayer = oPreviousLayer.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                        End If
                    End If
                Case Else
                    oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
            End Select

            If Not IsNothing(oOffsetLayer) Then
                If CalculationSpecifications.BeadingDetailDrawingSettings Is Nothing Then
                    oOffsetLayer.DrawingSettings.CopyFromExisting(DrawingSettings)
                    oOffsetLayer.DrawingSettings.LayerName = "Beading Detail"
                Else
                    oOffsetLayer.DrawingSettings = CalculationSpecifications.BeadingDetailDrawingSettings
                End If

                If oOffsetLayer.ValidForDrawing Then
                    ' Adorners are cleared on each generated layer before drawing, so they are not
                    ' drawn with the offset shapes.
                    oOffsetLayer.Adorners.Clear()
                    oReturnList.AddRange(oOffsetLayer.DrawMeLayers(oALLayers))

                    ' The first drawn beading layer links to the panel outline and each later one
                    ' to the layer drawn before it; layers that are not valid for drawing do not
                    ' advance the chain.
                    If Not IsNothing(oPreviousLayer) Then
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPreviousLayer, oOffsetLayer)))
                    Else
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oOffsetLayer)))
                    End If

                    oPreviousLayer = oOffsetLayer
                End If
            End If

        Next

        ' The key list is reused for the raised-panel offsets, again in ascending key order with
        ' the same sequential and prefit rules as the beading layers.
        iKeys.Clear()
        For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.RaisedPanelOffsets
            iKeys.Add(oKVP.Key)
        Next
        iKeys.Sort()
        Dim oPreviousRaisedLayer As AAdvacnedDrawingParametric = Nothing, oOffsetRaisedLayer As AAdvacnedDrawingParametric = Nothing
        For i As Integer = 0 To iKeys.Count - 1
            'first we'll generate the offset layers.
            oOffsetRaisedLayer = Nothing
            Select Case CalculationSpecifications.RaisedPanelOffsettingType
                Case StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromPanel, StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromGlass
                    If i = 0 Then
                        oOffsetRaisedLayer = Me.GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets.Item(iKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
                    Else
                        If Not IsNothing(oPreviousRaisedLayer) Then
                            oOffsetRaisedLayer = oPreviousRaisedLayer.GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets.Item(iKeys(i)))
                        End If
                    End If
                Case Else
                    oOffsetRaisedLayer = Me.GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets.Item(iKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
            End Select

            If Not IsNothing(oOffsetRaisedLayer) Then
                If CalculationSpecifications.RaisedDetailDrawingSettings Is Nothing Then
                    oOffsetRaisedLayer.DrawingSettings.CopyFromExisting(DrawingSettings)
                    oOffsetRaisedLayer.DrawingSettings.LayerName = "Raised Detail"
                Else
                    oOffsetRaisedLayer.DrawingSettings = CalculationSpecifications.RaisedDetailDrawingSettings
                End If

                If oOffsetRaisedLayer.ValidForDrawing Then
                    oOffsetRaisedLayer.Adorners.Clear()
                    oReturnList.AddRange(oOffsetRaisedLayer.DrawMeLayers(oALLayers))

                    ' A raised layer links to the previous raised layer, else to the last drawn
                    ' beading layer, else to the panel. The first raised outline therefore
                    ' attaches to the innermost beading outline when one exists.
                    If Not IsNothing(oPreviousRaisedLayer) Then
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetRaisedLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPreviousRaisedLayer, oOffsetRaisedLayer)))
                    ElseIf Not IsNothing(oPreviousLayer) Then
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetRaisedLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPreviousLayer, oOffsetRaisedLayer)))
                    Else
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetRaisedLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oOffsetRaisedLayer)))
                    End If

                    oPreviousRaisedLayer = oOffsetRaisedLayer
                End If
            End If

        Next

        ' Panel adorners are appended last, after all offset layers.
        oReturnList.AddRange(DrawAdorners)


        Return oReturnList
    End Function

    ''' <summary>
    ''' Draws a detached copy of the wood detail, moved so its own start point lands on (XLocation,
    ''' YLocation). No dimension reports are produced here, even when DrawReporting is set.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oReturnList As New ArrayList

        If Not IsNothing(oWoodDetail) Then
            Dim oOffsetWoodLayer As New GeneralShapeParametric
            oOffsetWoodLayer.CopyFromExisting(oWoodDetail)
            oOffsetWoodLayer.Adorners.Clear()
            oOffsetWoodLayer.Translate(New PointD(oOffsetWoodLayer.StartX, oOffsetWoodLayer.StartY), New PointD(XLocation, YLocation))
            oReturnList.AddRange(oOffsetWoodLayer.DrawMeLayers(Nothing))
        End If


        Return oReturnList
    End Function

    ''' <summary>
    ''' Copies the source's wood detail into the existing child rather than replacing it with a
    ''' clone; a source of another type copies only the base state.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSource As SnRWoodPanelParametric = TryCast(SourceObject, SnRWoodPanelParametric)
        If Not IsNothing(oSource) Then
            oWoodDetail.CopyFromExisting(oSource.oWoodDetail)
        End If
    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New SnRWoodPanelParametric
    End Function

    ''' <summary>
    ''' Narrows the base specification to the wood type, which carries the raised-panel and prefit
    ''' settings used in DrawMeLayers; DirectCast throws if another type is stored.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As StileAndRailWoodPanelCalculationSpecifications
        Get
            Return DirectCast(MyBase.CalculationSpecifications, StileAndRailWoodPanelCalculationSpecifications)
        End Get
        Set(ByVal value As StileAndRailWoodPanelCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    ''' <summary>
    ''' The wood detail is written raw inside a WoodDetail element, which LoadCustomSerialization
    ''' matches by name and reads from its first child.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        Writer.WriteStartElement("WoodDetail")
        Writer.WriteRaw(oWoodDetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Handles the WoodDetail node itself and returns an empty string for it; every other node goes
    ''' to the base, whose result is returned.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case "WoodDetail"
                If IsNothing(oWoodDetail) Then
                    oWoodDetail = New GeneralShapeParametric
                End If
                oWoodDetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            Case Else
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sReturn
    End Function

    ''' <summary>
    ''' Returns the base children, then the wood detail and, when recursing, the wood detail's own
    ''' children.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oReturnList As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        With Me
            oReturnList.Add(.oWoodDetail)
            If SearchRecursively Then
                oReturnList.AddRange(.oWoodDetail.GetChildADPs(SearchRecursively))
            End If
        End With
        Return oReturnList.ToArray
    End Function

End Class
