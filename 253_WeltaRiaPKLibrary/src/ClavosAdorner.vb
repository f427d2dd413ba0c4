' Computes and draws small marker shapes, called clavos, on the panels of the drawing parametric
' this adorner is attached to. Recalculate drives everything. It clears old output and resolves
' the actual horizontal and vertical placement. It then gets the panels from GetTargetADPs and
' shrinks each one through GetDivisionSizeADP. Each shrunk panel must have exactly four line/arc
' corner junctions, and only then are points taken from GetClavosPoints and turned into shapes by
' DrawClavosAtPoint. The resulting shapes live in ClavosADPs, which DrawMeLayers, CopyFromExisting
' and Dispose work on. ActualHorizontalPosition and ActualVerticalPosition are written by
' Recalculate and read by GetClavosPoints, so GetClavosPoints depends on Recalculate having set
' them first.
Imports System.Drawing
Imports ZALDETIA.ComponentLibrary.ACLD
Imports WeltaRia.PKLibrary.ClavosAdorner

Public Class ClavosAdorner
    Inherits AADPAdorner

    ''' <summary>
    ''' Backing field for TargetADPs; it stays Nothing until the getter first creates it.
    ''' </summary>
    Dim _TargetADPs As List(Of AAdvacnedDrawingParametric)
    ''' <summary>
    ''' Backing field for the generated shapes; Recalculate empties and refills it, and DrawMeLayers
    ''' draws only what it holds.
    ''' </summary>
    Dim _ClavosADPs As List(Of GeneralShapeParametric)
    ''' <summary>
    ''' Requested vertical placement. Recalculate turns BestFit into TopAndBottom, or into Centered
    ''' when a panel is too small. Any pairing that GetClavosPoints does not match explicitly,
    ''' including None, ends in its corner-placement branch.
    ''' </summary>
    Public Enum ClavosVerticalPositions
        None = 0
        TopAndBottom = 1
        Centered = 2
        BestFit = 3
    End Enum
    ''' <summary>
    ''' Requested horizontal placement, resolved the same way as the vertical one: BestFit becomes
    ''' LeftAndRight unless a panel forces Centered.
    ''' </summary>
    Public Enum ClavosHorizontalPositions
        None = 0
        LeftAndRight = 1
        Centered = 2
        BestFit = 3
    End Enum
    ''' <summary>
    ''' None makes Recalculate stop before any shape is built; Round gives two half-circle arcs, and
    ''' Square and Diamond give four lines each.
    ''' </summary>
    Public Enum ClavosTypes
        None = 0
        Round = 1
        Square = 2
        Diamond = 3
    End Enum
    ''' <summary>
    ''' Only PointToPoint changes the size math in DrawClavosAtPoint; any other value treats
    ''' ClavosSize as the side length of the diamond's square.
    ''' </summary>
    Public Enum DiamondClavosSizeOrientation
        FlatToFlat = 0
        PointToPoint = 5
    End Enum
    ''' <summary>
    ''' Typed view over the specifications held by the base class, so this adorner and the base
    ''' always share one object.
    ''' </summary>
    Public Property CalculationSpecifications As ClavosAdornerCalculationSpecifications
        Get
            Return MyBase.CalculationSpecifications
        End Get
        Set(value As ClavosAdornerCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property
    ''' <summary>
    ''' Explicit target panels; while the list is empty, GetTargetADPs works out the targets itself.
    ''' The getter recreates the list if it was set to Nothing, so reads never return Nothing.
    ''' </summary>
    Public Property TargetADPs As List(Of AAdvacnedDrawingParametric)
        Get
            If _TargetADPs Is Nothing Then
                _TargetADPs = New List(Of AAdvacnedDrawingParametric)
            End If
            Return _TargetADPs
        End Get
        Set(value As List(Of AAdvacnedDrawingParametric))
            _TargetADPs = value
        End Set
    End Property
    ''' <summary>
    ''' Lazily created like TargetADPs; Recalculate clears and refills this list rather than
    ''' replacing it.
    ''' </summary>
    Public Property ClavosADPs As List(Of GeneralShapeParametric)
        Get
            If _ClavosADPs Is Nothing Then
                _ClavosADPs = New List(Of GeneralShapeParametric)
            End If
            Return _ClavosADPs
        End Get
        Set(value As List(Of GeneralShapeParametric))
            _ClavosADPs = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the adorner to draw an open outline, sets the layer and fill defaults, and then creates
    ''' specifications bound to this instance.
    ''' </summary>
    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAdorningADP)
        Me.CloseShape = False

        ' DrawClavosAtPoint copies these settings onto every generated shape, so every clavos
        ' lands on this layer with a black fill override.
        DrawingSettings.LayerName = "Clavos"
        DrawingSettings.LayerDrawOrder = 101
        DrawingSettings.OverrideRegionFillColor = True
        DrawingSettings.RegionFillColor = Color.Black

        Me.CalculationSpecifications = New ClavosAdornerCalculationSpecifications(Me)

    End Sub


    ''' <summary>
    ''' Emits only the layers of the shapes built by the last Recalculate; the adorner's own
    ''' Components are not drawn here, and oALLayers is passed through to each shape.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oALDrawing As New ArrayList
        Dim oHiddenDrawing As ArrayList

        oHiddenDrawing = New ArrayList
        For Each oADP As AAdvacnedDrawingParametric In ClavosADPs
            oALDrawing.AddRange(oADP.DrawMeLayers(oALLayers))
        Next

        Return oALDrawing

    End Function
    ''' <summary>
    ''' Rebuilds all clavos from the current specifications and target panels; nothing is drawn
    ''' unless the size is positive and the type is not None.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' The base runs first; clearing afterwards means that an early exit below leaves no stale
        ' shapes or components behind.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        Components.Clear()
        ClavosADPs.Clear()

        ' A zero or negative size stops here, after the clearing, so nothing is drawn; the actual
        ' positions keep whatever values they had before.
        If CalculationSpecifications.ClavosSize <= 0 Then
            Exit Sub
        End If

        If CalculationSpecifications.ClavosType = ClavosTypes.None Then
            Exit Sub
        End If

        ' BestFit starts from the spread-out placement; the panel loop below can only downgrade it
        ' to Centered.
        Select Case CalculationSpecifications.ClavosHorizontalPosition
            Case ClavosHorizontalPositions.BestFit
                CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.LeftAndRight
            Case Else
                CalculationSpecifications.ActualHorizontalPosition = CalculationSpecifications.ClavosHorizontalPosition
        End Select

        Select Case CalculationSpecifications.ClavosVerticalPosition
            Case ClavosVerticalPositions.BestFit
                CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.TopAndBottom
            Case Else
                CalculationSpecifications.ActualVerticalPosition = CalculationSpecifications.ClavosVerticalPosition
        End Select

        Dim oTargetADPs As List(Of AAdvacnedDrawingParametric) = Nothing
        oTargetADPs = GetTargetADPs()

        ' Builds one shrunk offset shape per target panel, in the same order as the targets.
        Dim oClavosOffsetADPs As New List(Of AAdvacnedDrawingParametric)(oTargetADPs.Count)

        For Each oADP As AAdvacnedDrawingParametric In oTargetADPs
            oClavosOffsetADPs.Add(GetDivisionSizeADP(oADP))
        Next

        ' The actual positions are shared by all panels, so a downgrade caused by any one panel
        ' applies to every panel.
        For Each oCheckADP As AAdvacnedDrawingParametric In oClavosOffsetADPs
            If CalculationSpecifications.ClavosHorizontalPosition = ClavosHorizontalPositions.BestFit OrElse _
               CalculationSpecifications.ClavosVerticalPosition = ClavosVerticalPositions.BestFit Then
                ' When the offset failed, this can override both axes, even one that was not set
                ' to BestFit. The panel's longer side keeps its spread, and a square within 0.001
                ' is centered both ways. For example, width 10 and height 20 centers only the
                ' horizontal placement.
                If oCheckADP.InvalidOffsettedShape Then
                    If Math.Abs(oCheckADP.Width - oCheckADP.Height) < .001 Then
                        CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.Centered
                        CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.Centered
                    ElseIf oCheckADP.Width < oCheckADP.Height Then
                        CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.Centered
                    Else
                        CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.Centered
                    End If

                Else
                    ' Each axis is checked only if that axis is BestFit. For example, with a
                    ' horizontal clearance of 2 and an offset width of 1.5, the horizontal
                    ' placement becomes Centered.
                    If CalculationSpecifications.ClavosHorizontalPosition = ClavosHorizontalPositions.BestFit AndAlso
                       oCheckADP.Width < CalculationSpecifications.ClavosHorizontalClearance Then
                        CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.Centered
                    End If
                    If CalculationSpecifications.ClavosVerticalPosition = ClavosVerticalPositions.BestFit AndAlso
                       oCheckADP.Height < CalculationSpecifications.ClavosVerticalClearance Then
                        CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.Centered
                    End If
                End If
            End If
        Next

        Dim oOffsetADP As AAdvacnedDrawingParametric

        ' Counts qualifying corners; it is reset for each panel below.
        Dim iClavosCount As Integer = 0
        For Each oOffsetADP In oClavosOffsetADPs
            ' A failed offset only adds warning 4004; the panel is still counted and may still get
            ' clavos.
            If oOffsetADP.InvalidOffsettedShape Then
                Me.AddLimitation(4004, "Panel was not able to apply the clavos offset properly.", LimitationLevels.Warning, Nothing, LimitationTypes.None)
            End If
            ' Optionally adds the shrunk outline to this adorner's own components; DrawMeLayers
            ' does not draw them.
            If CalculationSpecifications.DrawOffsetPanelComponents Then
                Me.Components.AddRange(oOffsetADP.Components)
            End If
            iClavosCount = 0
            ' A vertex counts when its first two components are line-line, line-arc or arc-line;
            ' arc-arc vertices and those with fewer than two components are skipped. A plain
            ' rectangle gives 4. An arched-top panel gives 2 line-arc plus 2 line-line, which is
            ' also 4. Four rounded corners give 8 line-arc vertices.
            For Each oKVP As KeyValuePair(Of PointD, System.Collections.Generic.List(Of IComponent)) In oOffsetADP.GetAllVertexComponentParings
                If oKVP.Value.Count >= 2 Then
                    Select Case oKVP.Value(0).ComponentType
                        Case Is = ComponentTypes.Line
                            Select Case oKVP.Value(1).ComponentType
                                Case Is = ComponentTypes.Line
                                    iClavosCount = iClavosCount + 1
                                Case Is = ComponentTypes.Radius
                                    iClavosCount = iClavosCount + 1
                            End Select
                        Case Is = ComponentTypes.Radius
                            Select Case oKVP.Value(1).ComponentType
                                Case Is = ComponentTypes.Line
                                    iClavosCount = iClavosCount + 1
                                Case Is = ComponentTypes.Radius
                            End Select
                    End Select
                End If
            Next
            ' Only panels with exactly four counted corners get clavos; any other count adds
            ' warning 4005 and skips that panel.
            If iClavosCount <> 4 Then
                Me.AddLimitation(4005, "Panel is not a supported shape to draw clavos.", LimitationLevels.Warning, Nothing, LimitationTypes.None)
            Else
                For Each oPoint As PointD In GetClavosPoints(oOffsetADP)
                    Me.ClavosADPs.Add(DrawClavosAtPoint(oPoint))
                Next
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the explicit TargetADPs list itself when it has entries. Otherwise it takes the
    ''' PanelADPs of the first GrooveAdorner found among the adorned parametric's adorners. If there
    ''' is no such adorner, or its list is empty, it falls back to the adorned parametric alone, so
    ''' the result always has at least one entry.
    ''' </summary>
    Public Overridable Function GetTargetADPs() As List(Of AAdvacnedDrawingParametric)
        Dim oTargetADPs As New List(Of AAdvacnedDrawingParametric)
        If Me.TargetADPs.Count = 0 Then
            Dim oGrooveAdorner As GrooveAdorner = Nothing
            For Each oKVPAdorners As KeyValuePair(Of String, AADPAdorner) In AdorningADP.Adorners
                oGrooveAdorner = TryCast(oKVPAdorners.Value, GrooveAdorner)
                If oGrooveAdorner IsNot Nothing Then
                    oTargetADPs.AddRange(oGrooveAdorner.PanelADPs)
                    ' Only the first GrooveAdorner is used, even if there are several.
                    Exit For
                End If
            Next
            If oTargetADPs.Count = 0 Then
                oTargetADPs.Add(Me.AdorningADP)
            End If
        Else
            Return Me.TargetADPs
        End If
        Return oTargetADPs
    End Function

    ''' <summary>
    ''' Builds the shrunk outline used to place clavos. Per stile-and-rail specification, it takes
    ''' the final beading offset and the final raised-panel offset, keeps the largest value for each
    ''' side across all of them, and then adds the clavos clearances before offsetting SourceADP.
    ''' </summary>
    Public Overridable Function GetDivisionSizeADP(ByVal SourceADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Dim oOffsetSettings As New OffsetSettings
        Dim oOffsetSettingCurrent As OffsetSettings = Nothing
        Dim oOffsetSettingLast As OffsetSettings = Nothing
        Dim oOffsets As New List(Of Integer)
        Dim oCalculationSpecifications As StileAndRailWoodPanelCalculationSpecifications = TryCast(SourceADP.CalculationSpecifications, StileAndRailWoodPanelCalculationSpecifications)
        Dim oCalculationSpecificationsList As New List(Of StileAndRailWoodPanelCalculationSpecifications)
        ' With no stile-and-rail specification on SourceADP, it falls back to the stile-and-rail
        ' children of the adorned parametric when that is a special configuration, adding warning
        ' 4006. Otherwise the list stays empty and only the clearances are applied.
        If oCalculationSpecifications Is Nothing Then
            Dim oSpecialADP As SpecialConfigurationParametric = Nothing
            oSpecialADP = TryCast(AdorningADP, SpecialConfigurationParametric)

            If oSpecialADP IsNot Nothing Then
                For Each oChildADP As AAdvacnedDrawingParametric In oSpecialADP.ChildParametrics
                    If TypeOf oChildADP Is AStileAndRailPanelParametric Then
                        oCalculationSpecifications = TryCast(oChildADP.CalculationSpecifications, StileAndRailWoodPanelCalculationSpecifications)
                        If oCalculationSpecifications IsNot Nothing Then
                            oCalculationSpecificationsList.Add(oCalculationSpecifications)
                        End If
                    End If
                Next
                Me.AddLimitation(4006, "Clavos are not supported in special panel configurations.", LimitationLevels.Warning, Nothing, LimitationTypes.None)
            End If
        Else
            oCalculationSpecificationsList.Add(oCalculationSpecifications)
        End If

        If oCalculationSpecificationsList IsNot Nothing Then
            For Each Specifications As StileAndRailWoodPanelCalculationSpecifications In oCalculationSpecificationsList
                oCalculationSpecifications = Specifications

                'BeadingDetailOffestList
                oOffsets.Clear()
                ' Keys are taken in the collection's enumeration order, which decides the order
                ' the offsets are combined in.
                For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In oCalculationSpecifications.BeadingDetailOffsets
                    oOffsets.Add(oKVP.Key)
                Next

                ' Sequential types subtract the prefit from the first offset and then add each
                ' later offset onto the running result. Other types take each offset on its own
                ' minus the prefit, so only the last key survives. With offsets A then B:
                ' sequential gives (A − prefit) + B, and the other types give B − prefit.
                For i As Integer = 0 To oOffsets.Count - 1
                    Select Case oCalculationSpecifications.BeadingDetailOffsettingType
                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                            If i = 0 Then
                                oOffsetSettingCurrent = oCalculationSpecifications.BeadingDetailOffsets(oOffsets(i)) - oCalculationSpecifications.PanelPrefitOffsets
                            Else
                                If Not IsNothing(oOffsetSettingLast) Then
                                    oOffsetSettingCurrent = oOffsetSettingLast + oCalculationSpecifications.BeadingDetailOffsets(oOffsets(i))
                                End If
                            End If
                        Case Else
                            oOffsetSettingCurrent = oCalculationSpecifications.BeadingDetailOffsets(oOffsets(i)) - oCalculationSpecifications.PanelPrefitOffsets
                    End Select

                    ' Carries the running result into the next key for the sequential case.
                    oOffsetSettingLast = oOffsetSettingCurrent
                Next
                ' Merges side by side with Math.Max, starting from a new OffsetSettings, so the
                ' deepest offset from any specification wins on each side.
                If oOffsetSettingCurrent IsNot Nothing Then
                    oOffsetSettings.BottomOffset = Math.Max(oOffsetSettings.BottomOffset, oOffsetSettingCurrent.BottomOffset)
                    oOffsetSettings.TopOffset = Math.Max(oOffsetSettings.TopOffset, oOffsetSettingCurrent.TopOffset)
                    oOffsetSettings.LeftSideOffset = Math.Max(oOffsetSettings.LeftSideOffset, oOffsetSettingCurrent.LeftSideOffset)
                    oOffsetSettings.RightSideOffset = Math.Max(oOffsetSettings.RightSideOffset, oOffsetSettingCurrent.RightSideOffset)
                End If
                ' Reset so that an empty raised-panel list below does not merge the beading result
                ' a second time.
                oOffsetSettingCurrent = Nothing

                'RaisedpanelOffsetList
                oOffsets.Clear()
                For Each oKVP As KeyValuePair(Of Integer, OffsetSettings) In oCalculationSpecifications.RaisedPanelOffsets
                    oOffsets.Add(oKVP.Key)
                Next

                For i As Integer = 0 To oOffsets.Count - 1
                    Select Case oCalculationSpecifications.RaisedPanelOffsettingType
                        Case StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromPanel, StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromGlass
                            If i = 0 Then
                                oOffsetSettingCurrent = oCalculationSpecifications.RaisedPanelOffsets(oOffsets(i)) - oCalculationSpecifications.PanelPrefitOffsets
                            Else
                                If Not IsNothing(oOffsetSettingLast) Then
                                    oOffsetSettingCurrent = oOffsetSettingLast + oCalculationSpecifications.RaisedPanelOffsets(oOffsets(i))
                                End If
                            End If
                        Case Else
                            oOffsetSettingCurrent = oCalculationSpecifications.RaisedPanelOffsets(oOffsets(i)) - oCalculationSpecifications.PanelPrefitOffsets
                    End Select

                    oOffsetSettingLast = oOffsetSettingCurrent
                Next
                If oOffsetSettingCurrent IsNot Nothing Then
                    oOffsetSettings.BottomOffset = Math.Max(oOffsetSettings.BottomOffset, oOffsetSettingCurrent.BottomOffset)
                    oOffsetSettings.TopOffset = Math.Max(oOffsetSettings.TopOffset, oOffsetSettingCurrent.TopOffset)
                    oOffsetSettings.LeftSideOffset = Math.Max(oOffsetSettings.LeftSideOffset, oOffsetSettingCurrent.LeftSideOffset)
                    oOffsetSettings.RightSideOffset = Math.Max(oOffsetSettings.RightSideOffset, oOffsetSettingCurrent.RightSideOffset)
                End If
            Next
        End If

        ' Clearances are added after merging, so they apply once per side regardless of how many
        ' specifications contributed.
        oOffsetSettings.BottomOffset += Me.CalculationSpecifications.ClavosVerticalClearance
        oOffsetSettings.TopOffset += Me.CalculationSpecifications.ClavosVerticalClearance
        oOffsetSettings.LeftSideOffset += Me.CalculationSpecifications.ClavosHorizontalClearance
        oOffsetSettings.RightSideOffset += Me.CalculationSpecifications.ClavosHorizontalClearance

        ' Recalculate reads the returned shape's InvalidOffsettedShape flag, Width, Height and
        ' vertex pairings.
        Return SourceADP.GenerateOffsetShape(oOffsetSettings)
    End Function
    ''' <summary>
    ''' Turns the resolved placement into points on SourceADP. Centered with TopAndBottom gives up
    ''' to two points on the vertical centre line, LeftAndRight with Centered gives up to two on the
    ''' horizontal one, and Centered both ways gives the centre. Every other pairing gives one point
    ''' per corner quadrant.
    ''' </summary>
    Public Overridable Function GetClavosPoints(ByVal SourceADP As AAdvacnedDrawingParametric) As List(Of PointD)
        Dim oClavosPoints As New List(Of PointD)
        Dim oPanelCenter As New PointD
        Dim oVectorComponent As VectorComponent = Nothing
        ' The centre comes from StartX, StartY, Width and Height, not from GetBounds.
        oPanelCenter = New PointD(SourceADP.StartX + (SourceADP.Width / 2), SourceADP.StartY + (SourceADP.Height / 2))

        If CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.Centered AndAlso CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.TopAndBottom Then

            Dim oLineComponent As LineComponent = Nothing
            Dim oBounds As New BoundsD
            Dim oVectorComponentTop As New VectorComponent
            Dim oVectorComponentBottom As New VectorComponent
            oBounds = SourceADP.GetBounds()
            ' Vertical line at the bounds' mid x. Intersections are kept only if their vector from
            ' the centre has an x part under 0.001, so the bounds mid x and the centre x must
            ' agree that closely.
            oLineComponent = New LineComponent(New PointD(oBounds.Left + ((oBounds.Right - oBounds.Left) / 2), oBounds.Bottom), New PointD(oBounds.Left + ((oBounds.Right - oBounds.Left) / 2), oBounds.Top), False)
            For Each oPoint As PointD In oLineComponent.GetIntersectionPoints(SourceADP.Components.ToArray)
                oVectorComponent = New VectorComponent
                oVectorComponent.GenerateFromStartPointEndPoint(oPanelCenter, oPoint)
                If Math.Abs(oVectorComponent.XComponent) < 0.001 Then
                    If oVectorComponent.YComponent < 0 Then
                        ' For each side, the intersection farthest from the centre wins, which
                        ' picks the outer edge when the line crosses several components.
                        If oVectorComponentBottom.Magnitude < oVectorComponent.Magnitude Then
                            oVectorComponentBottom = oVectorComponent
                        End If
                    ElseIf oVectorComponent.YComponent > 0 Then
                        If oVectorComponentTop.Magnitude < oVectorComponent.Magnitude Then
                            oVectorComponentTop = oVectorComponent
                        End If
                    End If
                End If
            Next
            If oVectorComponentTop IsNot Nothing Then
                oClavosPoints.Add(oVectorComponentTop.GetDestinationPoint(oPanelCenter))
            End If
            If oVectorComponentBottom IsNot Nothing Then
                oClavosPoints.Add(oVectorComponentBottom.GetDestinationPoint(oPanelCenter))
            End If

        ElseIf CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.LeftAndRight AndAlso CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.Centered Then


            Dim oLineComponent As LineComponent = Nothing
            Dim oBounds As New BoundsD
            Dim oVectorComponentRight As New VectorComponent
            Dim oVectorComponentLeft As New VectorComponent
            oBounds = SourceADP.GetBounds()
            ' Horizontal counterpart of the vertical case: a line at the bounds' mid y, a filter
            ' on the y part, and the farthest hit to each side.
            oLineComponent = New LineComponent(New PointD(oBounds.Right, oBounds.Bottom + ((oBounds.Top - oBounds.Bottom) / 2)), New PointD(oBounds.Left, oBounds.Bottom + ((oBounds.Top - oBounds.Bottom) / 2)), False)
            For Each oPoint As PointD In oLineComponent.GetIntersectionPoints(SourceADP.Components.ToArray)
                oVectorComponent = New VectorComponent
                oVectorComponent.GenerateFromStartPointEndPoint(oPanelCenter, oPoint)
                If Math.Abs(oVectorComponent.YComponent) < 0.001 Then
                    If oVectorComponent.XComponent < 0 Then
                        If oVectorComponentLeft.Magnitude < oVectorComponent.Magnitude Then
                            oVectorComponentLeft = oVectorComponent
                        End If
                    ElseIf oVectorComponent.XComponent > 0 Then
                        If oVectorComponentRight.Magnitude < oVectorComponent.Magnitude Then
                            oVectorComponentRight = oVectorComponent
                        End If
                    End If
                End If
            Next
            If oVectorComponentRight IsNot Nothing Then
                oClavosPoints.Add(oVectorComponentRight.GetDestinationPoint(oPanelCenter))
            End If
            If oVectorComponentLeft IsNot Nothing Then
                oClavosPoints.Add(oVectorComponentLeft.GetDestinationPoint(oPanelCenter))
            End If

        ElseIf CalculationSpecifications.ActualHorizontalPosition = ClavosHorizontalPositions.Centered AndAlso CalculationSpecifications.ActualVerticalPosition = ClavosVerticalPositions.Centered Then

            ' Only one clavos is drawn in this case.
            oClavosPoints.Add(oPanelCenter)


        Else
            ' Each vertex is sorted into a quadrant by the signs of its vector from the centre;
            ' vertices with a zero x or y part fall into none. Within a quadrant the vertex with
            ' the largest horizontal reach wins, not the largest distance. For a panel spanning
            ' 0..10 by 0..20 with centre (5,10), vertex (10,20) gives (5,10) for the positive-x,
            ' positive-y quadrant.
            Dim oVectorComponentTopRight As New VectorComponent
            Dim oVectorComponentTopLeft As New VectorComponent
            Dim oVectorComponentBottomLeft As New VectorComponent
            Dim oVectorComponentBottomRight As New VectorComponent
            Dim bOneAndAHalfVerticies As Boolean = False
            For Each oVerCheck As PointD In SourceADP.GetAllVerticies
                oVectorComponent = New VectorComponent
                oVectorComponent.GenerateFromStartPointEndPoint(oPanelCenter, oVerCheck)
                If oVectorComponent.XComponent > 0 AndAlso oVectorComponent.YComponent > 0 Then
                    If oVectorComponentTopRight.XComponent < oVectorComponent.XComponent Then
                        oVectorComponentTopRight = oVectorComponent
                    End If
                ElseIf oVectorComponent.XComponent < 0 AndAlso oVectorComponent.YComponent > 0 Then
                    If oVectorComponentTopLeft.XComponent > oVectorComponent.XComponent Then
                        oVectorComponentTopLeft = oVectorComponent
                    End If
                ElseIf oVectorComponent.XComponent < 0 AndAlso oVectorComponent.YComponent < 0 Then
                    If oVectorComponentBottomLeft.XComponent > oVectorComponent.XComponent Then
                        oVectorComponentBottomLeft = oVectorComponent
                    End If
                ElseIf oVectorComponent.XComponent > 0 AndAlso oVectorComponent.YComponent < 0 Then
                    If oVectorComponentBottomRight.XComponent < oVectorComponent.XComponent Then
                        oVectorComponentBottomRight = oVectorComponent
                    End If
                End If
            Next
            ' A quadrant whose vector still has zero magnitude found no vertex; it adds no point,
            ' and a single warning 4007 covers any number of missing quadrants. Points are added
            ' in the order +x+y, −x+y, −x−y, +x−y.
            If oVectorComponentTopRight.Magnitude > 0 Then
                oClavosPoints.Add(oVectorComponentTopRight.GetDestinationPoint(oPanelCenter))
            Else
                bOneAndAHalfVerticies = True
            End If
            If oVectorComponentTopLeft.Magnitude > 0 Then
                oClavosPoints.Add(oVectorComponentTopLeft.GetDestinationPoint(oPanelCenter))
            Else
                bOneAndAHalfVerticies = True
            End If
            If oVectorComponentBottomLeft.Magnitude > 0 Then
                oClavosPoints.Add(oVectorComponentBottomLeft.GetDestinationPoint(oPanelCenter))
            Else
                bOneAndAHalfVerticies = True
            End If
            If oVectorComponentBottomRight.Magnitude > 0 Then
                oClavosPoints.Add(oVectorComponentBottomRight.GetDestinationPoint(oPanelCenter))
            Else
                bOneAndAHalfVerticies = True
            End If
            If bOneAndAHalfVerticies Then
                Me.AddLimitation(4007, "A corner of a panel was not found to draw a clavos.", LimitationLevels.Warning, Nothing, LimitationTypes.None)
            End If

        End If

        Return oClavosPoints
    End Function

    ''' <summary>
    ''' Builds one clavos shape centred on oPoint from the current type and size; the None type
    ''' yields a shape with no components.
    ''' </summary>
    Public Overridable Function DrawClavosAtPoint(ByVal oPoint As PointD) As AAdvacnedDrawingParametric
        Dim oClavosADP As New GeneralShapeParametric

        Select Case CalculationSpecifications.ClavosType
            Case ClavosTypes.Round
                Dim oRadiusComponent As RadiusComponent = Nothing
                ' Two half-circle arcs of radius ClavosSize / 2, covering 0 to π and π to 2π,
                ' together make a full circle.
                oRadiusComponent = New RadiusComponent(CalculationSpecifications.ClavosSize / 2, oPoint, 0, Math.PI)
                oClavosADP.Components.Add(oRadiusComponent)
                oRadiusComponent = New RadiusComponent(CalculationSpecifications.ClavosSize / 2, oPoint, Math.PI, Math.PI * 2)
                oClavosADP.Components.Add(oRadiusComponent)

            Case ClavosTypes.Square, ClavosTypes.Diamond
                Dim oLineComponent As LineComponent = Nothing
                Dim oPointA As New PointD
                Dim oPointB As New PointD
                Dim dX As Double = 0
                Dim dY As Double = 0

                ' Square: the side equals ClavosSize.
                dY = CalculationSpecifications.ClavosSize
                If CalculationSpecifications.ClavosType = ClavosTypes.Diamond AndAlso CalculationSpecifications.DiamondClavosSizeOrientation = DiamondClavosSizeOrientation.PointToPoint Then
                    ' PointToPoint makes the side s/√2, so after the 45° rotation the tip-to-tip
                    ' distance equals the size. For size 10, the side is about 7.071 and the
                    ' half-side about 3.536.
                    dY = Math.Sqrt((dY / 2) ^ 2 + (dY / 2) ^ 2)
                End If
                dX = dY / 2
                ' The outline runs from (−d,−d) to (−d,+d) to (+d,+d) to (+d,−d) and back to the
                ' start, relative to oPoint, with d the half-side.
                oPointA = New PointD(oPoint.X - dX, oPoint.Y - dX)
                oPointB = New PointD(oPoint.X - dX, oPoint.Y + dX)
                oLineComponent = New LineComponent(oPointA, oPointB, False)
                oClavosADP.Components.Add(oLineComponent)

                oPointA = oPointB
                oPointB = New PointD(oPoint.X + dX, oPoint.Y + dX)
                oLineComponent = New LineComponent(oPointA, oPointB, False)
                oClavosADP.Components.Add(oLineComponent)

                oPointA = oPointB
                oPointB = New PointD(oPoint.X + dX, oPoint.Y - dX)
                oLineComponent = New LineComponent(oPointA, oPointB, False)
                oClavosADP.Components.Add(oLineComponent)

                oPointA = oPointB
                oPointB = New PointD(oPoint.X - dX, oPoint.Y - dX)
                oLineComponent = New LineComponent(oPointA, oPointB, False)
                oClavosADP.Components.Add(oLineComponent)

                If CalculationSpecifications.ClavosType = ClavosTypes.Diamond Then
                    ' Every component here is a line, so the cast holds; each line is rotated in
                    ' place by π/4 about the centre.
                    For Each oLineComp As LineComponent In oClavosADP.Components
                        oLineComp.Rotate(oPoint, Math.PI / 4)
                    Next
                End If


        End Select

        ' Copied after the geometry is built, so every clavos takes this adorner's layer and fill
        ' settings.
        oClavosADP.DrawingSettings.CopyFromExisting(Me.DrawingSettings)
        Return oClavosADP
    End Function

    ''' <summary>
    ''' After the base copy, clones the source's generated shapes when the source is a
    ''' ClavosAdorner. The clones are appended to this instance's list, so any entries it already
    ''' holds stay.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oClavosAdorner As ClavosAdorner = TryCast(SourceObject, ClavosAdorner)
        If oClavosAdorner IsNot Nothing Then
            For Each oADP As AAdvacnedDrawingParametric In oClavosAdorner.ClavosADPs
                Me.ClavosADPs.Add(oADP.Clone)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The clone starts from the constructor defaults: layer settings and a fresh specifications
    ''' object bound to the new adorner.
    ''' </summary>
    Protected Overrides Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Return New ClavosAdorner(SourceAdorningADP)
    End Function

    ''' <summary>
    ''' Disposes the base first and then each generated shape; the ClavosADPs list keeps its
    ''' entries.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        For Each oADP As AAdvacnedDrawingParametric In ClavosADPs
            oADP.Dispose()
        Next
    End Sub

End Class
