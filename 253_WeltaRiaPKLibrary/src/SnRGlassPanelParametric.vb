' Models a stile-and-rail glass panel as the panel outline plus two owned child shapes: a glass
' detail and a daylight-opening (DLO) detail, each a GeneralShapeParametric. Recalculate copies
' the panel geometry into the glass detail. It then derives the DLO from the glass, the panel or a
' chain of beading offsets, so the glass must be recalculated before the DLO. DrawMeLayers draws
' both children and rebuilds the beading offset layers on the fly from the calculation
' specifications, linking each layer to the shape inside it. The two children are also cloned,
' serialized under their own XML elements, exported to a Glass object and reported as child
' parametrics.
Option Explicit On

Imports System.Xml
Imports WeltaRia.PKLibrary.GeneralFunctions
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary

Public Class SnRGlassPanelParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Takes its geometry from the panel on each Recalculate; the DLO and the FromGlass beading
    ''' layers are offset from this shape.
    ''' </summary>
    Private oGlassDetail As New GeneralShapeParametric
    ''' <summary>
    ''' Holds the daylight opening that Recalculate derives; it is drawn on its own layer with a
    ''' solid fill.
    ''' </summary>
    Private oDLODetail As New GeneralShapeParametric

    ''' <summary>
    ''' The panel's drawing settings are set first so both children copy them, and the DLO then
    ''' overrides only its layer name. The specification is created with a reference to this panel
    ''' and of the glass type, which the shadowing CalculationSpecifications property relies on when
    ''' it casts.
    ''' </summary>
    Public Sub New()
        DrawingSettings.LayerName = "Glass Panel"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100

        oGlassDetail.DrawingSettings.CopyFromExisting(DrawingSettings)
        oGlassDetail.CloseShape = True
        oGlassDetail.AutoCalculateShape = AutoCalculateShape
        oDLODetail.DrawingSettings.CopyFromExisting(DrawingSettings)
        oDLODetail.DrawingSettings.LayerName = "Daylight Opening"
        oDLODetail.CloseShape = True
        oDLODetail.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.Solid
        oDLODetail.AutoCalculateShape = AutoCalculateShape
        CalculationSpecifications = New StileAndRailGlassPanelCalculationSpecifications(Me)
    End Sub

    Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
        Get
            Return AStileAndRailPanelParametric.StileAndRailPanelTypes.GlassPanel
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRGlassPanel
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.Glass_Panel
        End Get
    End Property

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' The base recalculation runs first so the panel's own geometry is current before it is
        ' copied into the glass detail.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Recalculate the Glass Detail

        oGlassDetail.SimpleCopyFromExisting(Me)
        ' Passing Me as the last source with FromParent makes this a top-down update of a child
        ' from this panel.
        oGlassDetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        'Recalculate the DLO dETAIL

        oDLODetail.AutoCalculateShape = False

        ' The DLO is built only after the glass, because FromGlass and the glass-based beading
        ' cases offset from the freshly recalculated glass detail.
        Select Case Me.CalculationSpecifications.DLOOffsettingType
            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromGlass
                oDLODetail.SimpleCopyFromExisting(oGlassDetail.GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromPanel
                oDLODetail.SimpleCopyFromExisting(Me.GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromBeadingDetail
                ' With no beading offsets the DLO falls back to the DLO offsets applied to the
                ' panel, the same result as FromPanel.
                If CalculationSpecifications.BeadingDetailOffsets.Count > 0 Then
                    Dim iKeys As New List(Of Integer)
                    For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
                        iKeys.Add(oKVP.Key)
                    Next
                    ' Offsets are applied in ascending key order, so keys stored as 5, 1, 3 are
                    ' processed as 1, 3, 5.
                    iKeys.Sort()
                    Dim oPreviousLayer As AAdvacnedDrawingParametric = Nothing, oOffsetLayer As AAdvacnedDrawingParametric = Nothing
                    For i As Integer = 0 To iKeys.Count - 1
                        'first we'll generate the offset layers.
                        oOffsetLayer = Nothing
                        ' For FromGlass and Case Else every layer is offset from the same base
                        ' shape, so only the highest key affects the DLO. The sequential types
                        ' chain each layer off the previous one; for example, keys 1 and 2 give
                        ' the base shape offset by offset 1, and then that result offset by offset
                        ' 2.
                        Select Case CalculationSpecifications.BeadingDetailOffsettingType
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.FromGlass
                                oOffsetLayer = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                If i = 0 Then
                                    Select Case CalculationSpecifications.BeadingDetailOffsettingType
                                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                            oOffsetLayer = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel
                                            oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                                    End Select
                                Else
                                    oOffsetLayer = oPreviousLayer.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                                End If
                            Case Else
                                oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                        End Select

                        oPreviousLayer = oOffsetLayer

                    Next
                    ' The DLO becomes the last, highest-key beading layer; none of the
                    ' intermediate layers built here are kept or drawn.
                    oDLODetail.SimpleCopyFromExisting(oPreviousLayer)
                Else
                    oDLODetail.SimpleCopyFromExisting(Me.GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
                End If
        End Select

        ' The DLO is recalculated from the copied offset shape with this panel as its parent, in
        ' the same way as the glass detail.
        oDLODetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        ' Raised only after both children are current, so listeners see the finished glass and
        ' DLO.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' Returns draw layers for the glass, the DLO and each beading layer with its linking lines;
    ''' oALLayers is passed through to each shape's DrawMeLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturnList As New ArrayList
        If oGlassDetail.ValidForDrawing Then
            oReturnList.AddRange(oGlassDetail.DrawMeLayers(oALLayers))
        End If
        If oDLODetail.ValidForDrawing Then
            oReturnList.AddRange(oDLODetail.DrawMeLayers(oALLayers))
        End If

        ' Beading layers are regenerated here from the specifications on each draw rather than
        ' stored, using the same key order and offsetting cases as Recalculate.
        Dim iKeys As New List(Of Integer)
        For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
            iKeys.Add(oKVP.Key)
        Next
        iKeys.Sort()
        Dim oPreviousLayer As AAdvacnedDrawingParametric = Nothing, oOffsetLayer As AAdvacnedDrawingParametric = Nothing
        For i As Integer = 0 To iKeys.Count - 1
            'first we'll generate the offset layers.
            oOffsetLayer = Nothing
            Select Case CalculationSpecifications.BeadingDetailOffsettingType
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.FromGlass
                    oOffsetLayer = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                    If i = 0 Then
                        Select Case CalculationSpecifications.BeadingDetailOffsettingType
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                oOffsetLayer = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel
                                oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                        End Select
                    Else
                        ' If no earlier layer was drawn, a sequential step after the first
                        ' produces nothing and is skipped.
                        If Not IsNothing(oPreviousLayer) Then
                            oOffsetLayer = oPreviousLayer.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
                        End If
                    End If
                Case Else
                    oOffsetLayer = Me.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets.Item(iKeys(i)))
            End Select

            If Not IsNothing(oOffsetLayer) Then
                ' Without beading settings, each layer gets a copy of the panel's settings under
                ' the "Beading Detail" layer name; otherwise the specification's settings object
                ' is assigned as is.
                If CalculationSpecifications.BeadingDetailDrawingSettings Is Nothing Then
                    oOffsetLayer.DrawingSettings.CopyFromExisting(DrawingSettings)
                    oOffsetLayer.DrawingSettings.LayerName = "Beading Detail"
                Else
                    oOffsetLayer.DrawingSettings = CalculationSpecifications.BeadingDetailDrawingSettings
                End If

                ' Only drawn layers become oPreviousLayer, so a layer that is not valid for
                ' drawing is left out of both the sequential offset chain and the linking lines.
                If oOffsetLayer.ValidForDrawing Then
                    oReturnList.AddRange(oOffsetLayer.DrawMeLayers(oALLayers))

                    ' Linking lines join each layer to the layer drawn before it, and the first
                    ' drawn layer to the panel outline itself.
                    If Not IsNothing(oPreviousLayer) Then
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPreviousLayer, oOffsetLayer)))
                    Else
                        oReturnList.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oOffsetLayer.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oOffsetLayer)))
                    End If

                    oPreviousLayer = oOffsetLayer
                End If
            End If

        Next

        Return oReturnList
    End Function

    ''' <summary>
    ''' Draws a detached copy of the glass and DLO, placed with the glass start point at (XLocation,
    ''' YLocation), and leaves the live children unchanged; the location arguments are not modified
    ''' here.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oReturnList As New ArrayList
        Dim oOffsetGlassLayer As New GeneralShapeParametric
        Dim oOffsetDLOLayer As New GeneralShapeParametric

        'Start off with the glass layer
        If Not IsNothing(oGlassDetail) Then
            oOffsetGlassLayer.CopyFromExisting(oGlassDetail)
            ' Adorners are cleared on the copy only, so the breakout omits them while the panel
            ' keeps its own.
            oOffsetGlassLayer.Adorners.Clear()
            oOffsetGlassLayer.Translate(New PointD(oGlassDetail.StartX, oGlassDetail.StartY), New PointD(XLocation, YLocation))
            oReturnList.AddRange(oOffsetGlassLayer.DrawMeLayers(Nothing))
        End If


        If Not IsNothing(oDLODetail) Then
            oOffsetDLOLayer.CopyFromExisting(oDLODetail)
            oOffsetDLOLayer.Adorners.Clear()
            ' The DLO is moved by the same displacement as the glass, measured from the glass
            ' start point, so it keeps its position inside the glass in the breakout.
            oOffsetDLOLayer.Translate(New PointD(oGlassDetail.StartX, oGlassDetail.StartY), New PointD(XLocation, YLocation))
            oReturnList.AddRange(oOffsetDLOLayer.DrawMeLayers(Nothing))
        End If

        ' Dimension reports are produced for the glass copy only, not for the DLO.
        If DrawReporting Then
            oReturnList.AddRange(oOffsetGlassLayer.DrawDimensionReports(ReportingSettings))
        End If


        Return oReturnList
    End Function

    ''' <summary>
    ''' Clone gives this panel its own glass and DLO instances, so later changes to the source's
    ''' children do not reach this copy. A source of another type copies only the base state.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSource As SnRGlassPanelParametric = TryCast(SourceObject, SnRGlassPanelParametric)
        If Not IsNothing(oSource) Then
            oGlassDetail = oSource.oGlassDetail.Clone
            oDLODetail = oSource.oDLODetail.Clone
        End If
    End Sub

    ''' <summary>
    ''' Supplies the empty instance that the base cloning then fills.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New SnRGlassPanelParametric
    End Function

    ''' <summary>
    ''' Narrows the base specification to the glass type. DirectCast throws if another specification
    ''' type has been stored in the base, which the constructor avoids by creating the glass type.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As StileAndRailGlassPanelCalculationSpecifications
        Get
            Return DirectCast(MyBase.CalculationSpecifications, StileAndRailGlassPanelCalculationSpecifications)
        End Get
        Set(ByVal value As StileAndRailGlassPanelCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new Glass from the current details. Unlike UpdateZALDETIAGlass, arcs with a negative
    ''' sweep angle are passed through unchanged.
    ''' </summary>
    Public Function GenerateZALDETIAGlass() As Glass
        Dim oReturn As New Glass
        With oReturn
            Dim oGlassSegment, oDLOSegment As IComponent
            'Let's do the glass first
            'the dimensions i'm pretty sure all come through local since i'm manually drawing it.
            .StartX = oGlassDetail.StartX
            .StartY = oGlassDetail.StartY
            .Width = oGlassDetail.Width
            .Height = oGlassDetail.Height
            ' Only the glass carries a shape value; the DLO part below is described by its bounds
            ' and segments alone.
            .GlassShape = oGlassDetail.Shape
            ' Segments are added in the order of the detail's Components, so the Glass follows the
            ' same path as the drawn outline.
            For Each oGlassSegment In oGlassDetail.Components
                .GlassSegments.Add(oGlassSegment.GenerateSegment)
            Next

            'Now we do the daylight opening
            .DOStartX = oDLODetail.StartX
            .DOStartY = oDLODetail.StartY
            .DOWidth = oDLODetail.Width
            .DOHeight = oDLODetail.Height
            For Each oDLOSegment In oDLODetail.Components
                .DOSegments.Add(oDLOSegment.GenerateSegment)
            Next
        End With
        Return oReturn
    End Function
    ''' <summary>
    ''' Writes the current glass and DLO into an existing Glass instead of building a new one, and
    ''' returns True on every path.
    ''' </summary>
    Public Function UpdateZALDETIAGlass(ByVal SourceGlass As Glass) As Boolean
        Dim oReturnGlass As Glass = GenerateZALDETIAGlass()
        With SourceGlass
            Dim oGlassSegmentLayer, oGlassSegment, oDLOSegmentLayer, oDLOSegment As IComponent
            'Let's do the glass first
            'the dimensions i'm pretty sure all come through local since i'm manually drawing it.
            .StartX = oGlassDetail.StartX
            .StartY = oGlassDetail.StartY
            .Width = oGlassDetail.Width
            .Height = oGlassDetail.Height
            .GlassShape = oGlassDetail.Shape
            ' Clearing first replaces the segment list, so repeated calls do not append duplicate
            ' segments.
            .GlassSegments.Clear()
            For Each oGlassSegmentLayer In oGlassDetail.Components
                oGlassSegment = oGlassSegmentLayer
                ' A radius with a negative sweep is exported as its reversed line, so each
                ' exported arc has a non-negative sweep; all other components pass through
                ' unchanged.
                If oGlassSegmentLayer.ComponentType = ComponentTypes.Radius Then
                    'Check if we have a reversed line
                    If CType(oGlassSegmentLayer, RadiusComponent).SweepAngle < 0 Then
                        oGlassSegment = CType(oGlassSegmentLayer, RadiusComponent).GenerateReverseLine
                    End If
                End If
                .GlassSegments.Add(oGlassSegment.GenerateSegment)
            Next

            'Now we do the daylight opening
            .DOStartX = oDLODetail.StartX
            .DOStartY = oDLODetail.StartY
            .DOWidth = oDLODetail.Width
            .DOHeight = oDLODetail.Height
            .DOSegments.Clear()
            For Each oDLOSegmentLayer In oDLODetail.Components
                oDLOSegment = oDLOSegmentLayer
                If oDLOSegmentLayer.ComponentType = ComponentTypes.Radius Then
                    'Check if we have a reversed line
                    If CType(oDLOSegmentLayer, RadiusComponent).SweepAngle < 0 Then
                        oDLOSegment = CType(oDLOSegmentLayer, RadiusComponent).GenerateReverseLine
                    End If
                End If
                .DOSegments.Add(oDLOSegment.GenerateSegment)
            Next
        End With
        Return True
    End Function
#Region "Serialization"
    ''' <summary>
    ''' Each child is written raw inside its own wrapper element after the base content.
    ''' LoadCustomSerialization matches these element names and reads each child from the wrapper's
    ''' first child, so the names here and there must stay in step.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        Writer.WriteStartElement("GlassDetail")
        Writer.WriteRaw(oGlassDetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()
        Writer.WriteStartElement("DLODetail")
        Writer.WriteRaw(oDLODetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Called once per XML node. The two detail elements are handled here and add nothing to the
    ''' returned string, while any other node goes to the base and its result is appended.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReturn As String = ""

        Select Case SourceNode.Name
            Case "GlassDetail"
                ' Recreates the child if it is missing so the load has a target; the field
                ' initializer normally creates it already.
                If IsNothing(oGlassDetail) Then
                    oGlassDetail = New GeneralShapeParametric
                End If
                oGlassDetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            Case "DLODetail"
                If IsNothing(oDLODetail) Then
                    oDLODetail = New GeneralShapeParametric
                End If
                oDLODetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            Case Else
                sReturn &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sReturn
    End Function

#End Region

    ''' <summary>
    ''' Lists base children first, then the glass detail and, when recursing, its children, then the
    ''' DLO in the same way; a non-recursive call gives the base children plus exactly these two
    ''' entries.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oReturnList As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        With Me
            oReturnList.Add(.oGlassDetail)
            If SearchRecursively Then
                oReturnList.AddRange(.oGlassDetail.GetChildADPs(SearchRecursively))
            End If
            oReturnList.Add(.oDLODetail)
            If SearchRecursively Then
                oReturnList.AddRange(.oDLODetail.GetChildADPs(SearchRecursively))
            End If
        End With
        Return oReturnList.ToArray
    End Function

End Class
