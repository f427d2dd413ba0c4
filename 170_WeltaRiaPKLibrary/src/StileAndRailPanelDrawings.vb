' Defines two stile-and-rail panel parametrics, one for glass and one for wood, that each own
' general-shape details rebuilt from the panel's own outline on every Recalculate. The glass panel
' keeps a glass shape and a daylight-opening (DLO) shape. The DLO is offset from the glass, from
' the panel, or from a chain of beading offsets. The wood panel keeps one wood shape. Drawing
' returns the details' layers, then builds beading rings and, for wood, raised-panel rings on the
' fly from offset settings sorted by integer key, with linking lines between rings. Details are
' serialized as nested XML elements and reported as child parametrics, so Recalculate must run
' before drawing, breakout or glass export reflect a new outline.
Imports WeltaRia
Imports DorroTo.RenderControl.Drawing
Imports ZALDETIA.DataAccess

''' <summary>
''' Glass panel parametric whose two private shape details are owned by this object, copied on clone
''' and written and read as GlassDetail and DLODetail elements.
''' </summary>
Public Class SnRGlassPanelParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Glass shape; it takes the panel's outline on each Recalculate and is the source for
    ''' glass-based DLO and beading offsets.
    ''' </summary>
    Private oGlassDetail As New GeneralShapeParametric
    ''' <summary>
    ''' Daylight-opening shape; it is replaced on each Recalculate by an offset shape chosen by
    ''' DLOOffsettingType.
    ''' </summary>
    Private oDLODetail As New GeneralShapeParametric

#Region " "
    Public Sub New()
        MyBase.new()
        'set the drawing settings
        DrawingSettings.LayerName = "Glass Panel"
        ' The panel settings are filled in before the details copy them, so both details start on
        ' the "Glass Panel" layer with draw and selection order 100.
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100
        'setup the shape of the glass
        oGlassDetail.DrawingSettings.CopyFromExisting(DrawingSettings)
        oGlassDetail.CloseShape = True
        ' Takes the panel's AutoCalculateShape value at construction time only; a later change on
        ' the panel is not passed on to the glass here.
        oGlassDetail.AutoCalculateShape = AutoCalculateShape
        'setup the shape of the DLO
        oDLODetail.DrawingSettings.CopyFromExisting(DrawingSettings)
        ' The DLO copies the panel settings first, then gets its own layer name and a solid fill,
        ' so it draws as a filled region above the glass outline settings.
        oDLODetail.DrawingSettings.LayerName = "Daylight Opening"
        oDLODetail.CloseShape = True
        oDLODetail.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.Solid
        oDLODetail.AutoCalculateShape = AutoCalculateShape

        'make a new calc specs
        Me.CalculationSpecifications = New StileAndRailGlassPanelCalculationSpecifications(Me)

    End Sub
    Public Overrides ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.GlassPanel
        End Get
    End Property
#End Region

#Region " ADrawingParametric Methods "
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            ' Identifies this parametric as the glass panel kind to code that switches on
            ' AdvancedDrawingParametricTypes.
            Return AdvancedDrawingParametricTypes.SnRGlassPanel
        End Get
    End Property
    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.GlassPanel
        End Get
    End Property
    ''' <summary>
    ''' Order matters: the base recalculation settles the panel outline, the glass copies it, the
    ''' DLO is derived from the glass or the panel, and OnRecalculated fires last so listeners see
    ''' both details updated.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As ADrawingParametric.RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'if we are recalculating the glass, do so - the shape is copied from the parent panel by default
        'also, set the glass shape to follow the shape of the parent panel, 
        '   similar to the panel being calculated from the stiles and rails
        '   the panel prefit offsets should already have been accounted for 
        oGlassDetail.SimpleCopyFromExisting(Me)
        ' The panel passes itself as the last source and FromParent as the direction, so the glass
        ' recalculates as a child of this panel.
        oGlassDetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        'now attempt to generate the DLO from the end part
        oDLODetail.AutoCalculateShape = False
        ' There is no Case Else, so an offsetting type outside these three leaves the DLO holding
        ' whatever shape it had from the previous recalculation.
        Select Case CalculationSpecifications.DLOOffsettingType

            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromGlass
                oDLODetail.SimpleCopyFromExisting(oGlassDetail.GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromPanel
                oDLODetail.SimpleCopyFromExisting(GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
            Case StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.FromBeadingDetail
                'if we have an outer beading detail, generate from it
                If CalculationSpecifications.BeadingDetailOffsets.Count > 0 Then


                    'now we know we ahve offsets, grab each key
                    Dim aOffsetKeys As New List(Of Integer)
                    For Each oPair As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
                        aOffsetKeys.Add(oPair.Key)
                    Next
                    ' Keys are sorted so rings are produced inner-to-outer by key, not by
                    ' dictionary order; for example, keys {3,1,2} are processed as 1, 2, 3.
                    aOffsetKeys.Sort()

                    Dim oPrev As AAdvacnedDrawingParametric = Nothing
                    ' The DLO ends up as the shape from the last sorted key. With keys {1,2,3} and
                    ' SequentiallyFromGlass, ring 1 offsets the glass, ring 2 offsets ring 1 and
                    ' ring 3 offsets ring 2, and ring 3 becomes the DLO. With FromGlass, each ring
                    ' offsets the glass on its own, and only key 3's ring is used.
                    For i As Integer = 0 To aOffsetKeys.Count - 1
                        Dim oCur As AAdvacnedDrawingParametric = Nothing
                        Select Case CalculationSpecifications.BeadingDetailOffsettingType
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.FromGlass
                                oCur = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, _
                                 AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                ' In the sequential modes only the first ring picks its base
                                ' (glass or panel); each later ring builds on the one before, so a
                                ' chain of three 5-unit offsets gives a total offset of 15.
                                If i = 0 Then
                                    Select Case CalculationSpecifications.BeadingDetailOffsettingType
                                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                            oCur = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                                        Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel
                                            oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                                    End Select
                                Else
                                    ' Unlike the drawing loop, this line has no null check on the
                                    ' previous ring; it relies on the first pass always setting
                                    ' oPrev in the sequential branch.
                                    oCur = oPrev.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                                End If
                            ' Any other beading offsetting type offsets the panel outline
                            ' independently for each key.
                            Case Else
                                oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                        End Select
                        oPrev = oCur
                    Next
                    oDLODetail.SimpleCopyFromExisting(oPrev)

                Else
                    oDLODetail.SimpleCopyFromExisting(GenerateOffsetShape(CalculationSpecifications.DLOOffsets))
                End If

        End Select


        ' The DLO is recalculated as a child of the panel after its new shape is in place,
        ' matching the glass step above.
        oDLODetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub
    ''' <summary>
    ''' Returns the glass and DLO layers when each is valid for drawing, then regenerates the
    ''' beading rings with the same key ordering and modes as Recalculate. These rings are not
    ''' stored; they are built anew on each draw.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim alReturn As New ArrayList

        'DRAW THE SHAPE STUFF
        'draw up the glass
        If oGlassDetail.ValidForDrawing Then alReturn.AddRange(oGlassDetail.DrawMeLayers(oALLayers))
        'draw up the dlo
        If oDLODetail.ValidForDrawing Then alReturn.AddRange(oDLODetail.DrawMeLayers(oALLayers))


        'now attempt to draw up the beading deatil
        'first, ned to sort the keys
        Dim aOffsetKeys As New List(Of Integer)
        For Each oPair As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
            aOffsetKeys.Add(oPair.Key)
        Next
        aOffsetKeys.Sort()
        ' oPrev advances only when a ring is valid for drawing, so in the sequential modes a ring
        ' that cannot be drawn is skipped and the next ring offsets the last drawn one instead.
        Dim oPrev As AAdvacnedDrawingParametric = Nothing
        For i As Integer = 0 To aOffsetKeys.Count - 1
            Dim oCur As AAdvacnedDrawingParametric = Nothing
            Select Case CalculationSpecifications.BeadingDetailOffsettingType
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.FromGlass
                    oCur = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, _
                     AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                    If i = 0 Then
                        Select Case CalculationSpecifications.BeadingDetailOffsettingType
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                                oCur = oGlassDetail.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                            Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel
                                oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                        End Select
                    Else
                        ' Here a missing previous ring leaves oCur as Nothing, and the ring is
                        ' skipped instead of failing.
                        If Not IsNothing(oPrev) Then oCur = oPrev.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                    End If
                Case Else
                    oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
            End Select
            If Not IsNothing(oCur) Then
                ' Each generated ring is put on the "Beading Detail" layer regardless of the layer
                ' it inherited from its source shape.
                oCur.DrawingSettings.LayerName = "Beading Detail"
                If oCur.ValidForDrawing Then
                    alReturn.AddRange(oCur.DrawMeLayers(oALLayers))
                    'also draw the linking lines
                    If Not IsNothing(oPrev) Then
                        ' Linking lines join this ring to the previous drawn ring, or to the panel
                        ' itself for the first drawn ring, so the rings appear connected from the
                        ' panel edge inward.
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPrev, oCur)))
                    Else
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oCur)))
                    End If
                    oPrev = oCur
                End If
            End If
        Next


        Return alReturn
    End Function
    ''' <summary>
    ''' Draws detached copies of the glass and DLO moved to the given location, leaving the live
    ''' details untouched. Dimension reports come from the glass copy only when DrawReporting is
    ''' set.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, _
                                                    ByVal DrawReporting As Boolean, _
                                                    ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList
        Dim alReturn As New ArrayList

        ' Working copies are created up front, so objGlass still exists for the reporting call
        ' even if the glass branch is not taken.
        Dim objGlass As New GeneralShapeParametric
        Dim objDLO As New GeneralShapeParametric

        'GLASS DETAIL Draw component breakout
        If Not IsNothing(oGlassDetail) Then
            'copy the existing glass detail to the blob selection
            objGlass.CopyFromExisting(oGlassDetail)

            'translate the retrieved glass detail to the origin
            objGlass.Translate(New PointD(oGlassDetail.StartX, oGlassDetail.StartY), New PointD(XLocation, YLocation))

            'draw up the blob selection of the opening
            alReturn.AddRange(objGlass.DrawMeLayers(Nothing))
        End If

        'DLO DETAIL Draw component breakout
        If Not IsNothing(oDLODetail) Then
            'copy the existing DLO detail to the blob selection
            objDLO.CopyFromExisting(oDLODetail)

            'translate the retrieved DLO detail relative to the glass origin
            objDLO.Translate(New PointD(oGlassDetail.StartX, oGlassDetail.StartY), New PointD(XLocation, YLocation))

            'draw up the blob selection of the opening
            alReturn.AddRange(objDLO.DrawMeLayers(Nothing))
        End If

        If DrawReporting Then alReturn.AddRange(objGlass.DrawDimensionReports(ReportingSettings))

        'return the dimensioning array list
        Return alReturn
    End Function
#End Region

#Region " AStileAndRailPanelParametric "

#End Region

#Region " Copy Methods "
    ''' <summary>
    ''' Typed copy that hides the base version. The base copies the shared panel state, then both
    ''' details are replaced with clones of the source's details instead of the ones this instance's
    ''' constructor made.
    ''' </summary>
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As SnRGlassPanelParametric)
        MyBase.CopyFromExisting(SourceObject)

        oGlassDetail = SourceObject.oGlassDetail.Clone
        oDLODetail = SourceObject.oDLODetail.Clone
    End Sub
    ''' <summary>
    ''' Builds a fresh panel through the constructor, so layer and calculation settings are
    ''' initialised before CopyFromExisting overwrites them.
    ''' </summary>
    Public Function Clone() As SnRGlassPanelParametric
        Dim oReturn As New SnRGlassPanelParametric
        oReturn.CopyFromExisting(Me)
        Return oReturn
    End Function
    ''' <summary>
    ''' Typed view over the base CalculationSpecifications; the getter returns the base value as the
    ''' glass type, which holds because the constructor stores a
    ''' StileAndRailGlassPanelCalculationSpecifications.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As StileAndRailGlassPanelCalculationSpecifications
        Get
            Return MyBase.CalculationSpecifications
        End Get
        Set(ByVal Value As StileAndRailGlassPanelCalculationSpecifications)
            MyBase.CalculationSpecifications = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a new WeltaRia.Glass from the last recalculated state: the glass bounds, shape and
    ''' one segment per glass component in order, then the DLO bounds and segments in the DO fields.
    ''' </summary>
    Public Function GenerateZALDETIAGlass() As WeltaRia.Glass
        Dim oReturn As New WeltaRia.Glass

        'set the locations etc
        oReturn.StartX = oGlassDetail.StartX
        oReturn.StartY = oGlassDetail.StartY

        oReturn.Width = oGlassDetail.Width
        oReturn.Height = oGlassDetail.Height

        oReturn.GlassShape = oGlassDetail.Shape

        'GLASS COMPONENT STUFF
        For Each oComponent As IComponent In Me.oGlassDetail.Components
            ' Segments are generated straight from each component with no direction handling,
            ' which is where this method differs from UpdateZALDETIAGlass.
            oReturn.GlassSegments.Add(oComponent.GenerateSegment)
        Next

        'DLO COMPONENT STUFF
        oReturn.DOStartX = oDLODetail.StartX
        oReturn.DOStartY = oDLODetail.StartY

        oReturn.DOWidth = oDLODetail.Width
        oReturn.DOHeight = oDLODetail.Height

        For Each oComponent As IComponent In Me.oDLODetail.Components
            oReturn.DOSegments.Add(oComponent.GenerateSegment)
        Next

        Return oReturn
    End Function
    ''' <summary>
    ''' Writes the same fields as GenerateZALDETIAGlass into an existing Glass object, and returns
    ''' True on every path that completes.
    ''' </summary>
    Public Function UpdateZALDETIAGlass(ByVal SourceGlass As WeltaRia.Glass) As Boolean
        Dim oReturn As WeltaRia.Glass = Me.GenerateZALDETIAGlass
        'set the locations etc
        SourceGlass.StartX = oGlassDetail.StartX
        SourceGlass.StartY = oGlassDetail.StartY

        SourceGlass.Width = oGlassDetail.Width
        SourceGlass.Height = oGlassDetail.Height

        SourceGlass.GlassShape = oGlassDetail.Shape

        'GLASS COMPONENT STUFF
        SourceGlass.GlassSegments.Clear()
        For Each oComponent As IComponent In Me.oGlassDetail.Components
            'if we have a reverse line, generate the segment from the reverse
            Dim oLine As IComponent = oComponent
            ' A radius with a negative sweep is replaced by its reverse line before the
            ' segment is generated. GenerateZALDETIAGlass does not do this, so the two methods
            ' can give different segments for the same shape.
            If oComponent.ComponentType = ComponentTypes.Radius AndAlso DirectCast(oComponent, RadiusComponent).SweepAngle < 0.0 Then
                oLine = DirectCast(oComponent, RadiusComponent).GenerateReverseLine
            End If
            SourceGlass.GlassSegments.Add(oLine.GenerateSegment)
        Next

        'DLO COMPONENT STUFF
        SourceGlass.DOStartX = oDLODetail.StartX
        SourceGlass.DOStartY = oDLODetail.StartY

        SourceGlass.DOWidth = oDLODetail.Width
        SourceGlass.DOHeight = oDLODetail.Height
        ' DLO segments are cleared and rebuilt the same way as the glass segments, with the same
        ' negative-sweep handling.
        SourceGlass.DOSegments.Clear()
        For Each oComponent As IComponent In Me.oDLODetail.Components
            'if we have a reverse line, generate the segment from the reverse
            Dim oLine As IComponent = oComponent
            ' A radius whose sweep is below zero, for example -90, is replaced by its reverse line
            ' before the segment is made; a zero or positive sweep is used as is.
            If oComponent.ComponentType = ComponentTypes.Radius AndAlso DirectCast(oComponent, RadiusComponent).SweepAngle < 0.0 Then
                oLine = DirectCast(oComponent, RadiusComponent).GenerateReverseLine
            End If
            SourceGlass.DOSegments.Add(oLine.GenerateSegment)
        Next

        Return True

    End Function


#Region " Serialization"

    ''' <summary>
    ''' Writes the base data first, then the glass and DLO serializations as raw XML inside their
    ''' own elements. The same flags are passed on, so standard and hash-code output cover both
    ''' details.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'append the glass data
        Writer.WriteStartElement("GlassDetail")
        ' WriteRaw inserts the child's serialized text without escaping, so GetSerialization must
        ' return well-formed XML for the document to stay valid.
        Writer.WriteRaw(oGlassDetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()

        'append the DLO data
        Writer.WriteStartElement("DLODetail")
        Writer.WriteRaw(oDLODetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Called once per child node. GlassDetail and DLODetail are loaded from their first child
    ''' node, and any other node name goes to the base, whose error text is the only text returned.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sError As String = ""
        Select Case SourceNode.Name
            Case "GlassDetail"
                ' Recreates a missing detail before loading, so a load never dereferences a detail
                ' field that is Nothing.
                If IsNothing(oGlassDetail) Then oGlassDetail = New GeneralShapeParametric
                oGlassDetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)


            Case "DLODetail"
                If IsNothing(oDLODetail) Then oDLODetail = New GeneralShapeParametric
                oDLODetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)


            Case Else
                sError += MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sError
    End Function

#End Region

    ''' <summary>
    ''' Lists the base children first, then the glass and, when recursive, its children, then the
    ''' DLO and its children, so callers see both details as child parametrics.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim alReturn As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        alReturn.Add(oGlassDetail)
        If SearchRecursively Then alReturn.AddRange(oGlassDetail.GetChildADPs(SearchRecursively))
        alReturn.Add(oDLODetail)
        If SearchRecursively Then alReturn.AddRange(oDLODetail.GetChildADPs(SearchRecursively))

        Return alReturn.ToArray
    End Function

End Class

''' <summary>
''' Wood panel parametric with a single owned wood shape; its beading and raised-panel rings are
''' generated only when drawing.
''' </summary>
Public Class SnRWoodPanelParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Wood shape that takes the panel's outline on each Recalculate; it is also the detail copied,
    ''' serialized and moved for breakout.
    ''' </summary>
    Private oWoodDetail As New GeneralShapeParametric

#Region " "
    Public Sub New()
        ' The base is constructed before the layer settings and the wood-specific calculation
        ' specifications are applied.
        MyBase.new()
        'set the drawing settings
        DrawingSettings.LayerName = "Wood Panel"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100

        'make a new calc specs
        Me.CalculationSpecifications = New StileAndRailWoodPanelCalculationSpecifications(Me)

        'draw settings should refect coming from the parente panel
        oWoodDetail.DrawingSettings.CopyFromExisting(DrawingSettings)

    End Sub
    Public Overrides ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.WoodPanel
        End Get
    End Property
#End Region

#Region " ADrawingParametric Methods "
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRWoodPanel
        End Get
    End Property
    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.WoodPanel
        End Get
    End Property
    ''' <summary>
    ''' Same order as the glass panel: base recalculation, copy of the panel outline into the wood
    ''' detail, child recalculation, then OnRecalculated last.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As ADrawingParametric.RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'recalculate the wood - the shape is copied from the parent panel by default
        'also, set the wood shape to follow the shape of the parent panel, 
        '   similar to the panel being calculated from the stiles and rails
        '   the panel prefit offsets should already have been accounted for 
        oWoodDetail.SimpleCopyFromExisting(Me)
        ' The panel passes itself as the last source and FromParent as the direction, so the wood
        ' detail recalculates as a child of this panel.
        oWoodDetail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub
    ''' <summary>
    ''' Draws the wood shape, then beading rings, then raised-panel rings, each set sorted by
    ''' integer key. The raised rings reuse the last drawn beading ring so their first linking line
    ''' starts from it.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim alReturn As New ArrayList

        'draw up the wood
        If oWoodDetail.ValidForDrawing Then alReturn.AddRange(oWoodDetail.DrawMeLayers(oALLayers))

        '-------------------
        'Beading detail
        '--------------------
        Dim aOffsetKeys As New List(Of Integer)
        Dim oPrev As AAdvacnedDrawingParametric = Nothing

        Dim oPrevRaised As AAdvacnedDrawingParametric = Nothing
        ' The same key list is reused for both ring sets, so it is cleared before each fill.
        aOffsetKeys.Clear()
        For Each oPair As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.BeadingDetailOffsets
            aOffsetKeys.Add(oPair.Key)
        Next
        aOffsetKeys.Sort()
        oPrev = Nothing

        For i As Integer = 0 To aOffsetKeys.Count - 1
            Dim oCur As AAdvacnedDrawingParametric = Nothing
            Select Case CalculationSpecifications.BeadingDetailOffsettingType
                Case AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromPanel, _
                     AStileAndRailPanelCalculationSpecification.BeadingDetailOffsettingTypes.SequentiallyFromGlass
                    ' Both sequential modes act the same here: the first ring offsets the panel
                    ' and later rings offset the previous drawn ring.
                    If i = 0 Then
                        ' Rings taken from the panel outline have the panel prefit offsets
                        ' subtracted from their setting first. Rings chained from a previous ring
                        ' use their setting unchanged.
                        oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
                    Else
                        If Not IsNothing(oPrev) Then oCur = oPrev.GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)))
                    End If
                Case Else

                    ' In the non-sequential modes every ring offsets the panel independently, with
                    ' the prefit offsets subtracted each time.
                    oCur = GenerateOffsetShape(CalculationSpecifications.BeadingDetailOffsets(aOffsetKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
            End Select
            If Not IsNothing(oCur) Then
                oCur.DrawingSettings.LayerName = "Beading Detail"
                If oCur.ValidForDrawing Then
                    alReturn.AddRange(oCur.DrawMeLayers(oALLayers))
                    'also draw the linking lines
                    If Not IsNothing(oPrev) Then
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPrev, oCur)))
                    Else
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oCur)))
                    End If
                    ' As in the glass panel, the chain moves on only after a ring is valid for
                    ' drawing, so an undrawable ring neither appears nor becomes the base for the
                    ' next.
                    oPrev = oCur
                End If
            End If
        Next
        'Raised Panel
        '--------------------
        '--------------------
        aOffsetKeys.Clear()

        For Each oPair As KeyValuePair(Of Integer, OffsetSettings) In CalculationSpecifications.RaisedPanelOffsets
            aOffsetKeys.Add(oPair.Key)
        Next
        aOffsetKeys.Sort()

        ' oPrev is deliberately not reset, so it still holds the last drawn beading ring for the
        ' first raised ring's linking line.
        oPrevRaised = Nothing
        For i As Integer = 0 To aOffsetKeys.Count - 1
            Dim oCur As AAdvacnedDrawingParametric = Nothing
            Select Case CalculationSpecifications.RaisedPanelOffsettingType
                Case StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromPanel, _
                     StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.SequentiallyFromGlass
                    If i = 0 Then
                        ' The first raised ring offsets the panel outline, not a beading ring,
                        ' with the prefit offsets subtracted just as for beading rings.
                        oCur = GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets(aOffsetKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
                    Else
                        If Not IsNothing(oPrevRaised) Then oCur = oPrevRaised.GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets(aOffsetKeys(i)))
                    End If
                Case Else
                    oCur = GenerateOffsetShape(CalculationSpecifications.RaisedPanelOffsets(aOffsetKeys(i)) - CalculationSpecifications.PanelPrefitOffsets)
            End Select
            If Not IsNothing(oCur) Then
                oCur.DrawingSettings.LayerName = "Raised Detail"
                If oCur.ValidForDrawing Then
                    alReturn.AddRange(oCur.DrawMeLayers(oALLayers))
                    'also draw the linking lines
                    If Not IsNothing(oPrevRaised) Then
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPrevRaised, oCur)))
                    ElseIf Not IsNothing(oPrev) Then
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(oPrev, oCur)))
                    Else
                        alReturn.Add(SharedLibrary.DrawingHelpers.GenerateGenericLayer(oCur.DrawingSettings.LayerName, SharedLibrary.DrawingHelpers.GetLinkingLines(Me, oCur)))
                    End If
                    oPrevRaised = oCur
                End If
            End If
        Next

        Return alReturn
    End Function
    ''' <summary>
    ''' Draws a moved copy of the wood shape at the given location. Unlike the glass panel, it never
    ''' draws dimension reports, whatever DrawReporting says.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, _
                                                    ByVal DrawReporting As Boolean, _
                                                    ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList
        Dim alReturn As New ArrayList

        If Not IsNothing(oWoodDetail) Then
            'copy the existing wood detail to the blob selection
            Dim objBlob As New GeneralShapeParametric
            objBlob.CopyFromExisting(oWoodDetail)

            'translate the retrieved wood detail to the origin
            objBlob.Translate(New PointD(objBlob.StartX, objBlob.StartY), New PointD(XLocation, YLocation))

            'draw up the blob selection of the opening
            alReturn.AddRange(objBlob.DrawMeLayers(Nothing))
        End If

        Return alReturn
    End Function
#End Region

#Region " AStileAndRailPanelParametric "

#End Region

#Region " Copy Methods "
    ''' <summary>
    ''' Typed copy that hides the base version; after the base state is copied, the wood detail is
    ''' replaced with a clone of the source's detail.
    ''' </summary>
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As SnRWoodPanelParametric)
        MyBase.CopyFromExisting(SourceObject)

        oWoodDetail = SourceObject.oWoodDetail.Clone
    End Sub
    ''' <summary>
    ''' Goes through the constructor so layer and calculation settings exist before the copy
    ''' overwrites state.
    ''' </summary>
    Public Function Clone() As SnRWoodPanelParametric
        Dim oReturn As New SnRWoodPanelParametric
        oReturn.CopyFromExisting(Me)
        Return oReturn
    End Function
    ''' <summary>
    ''' Typed view over the base specifications; it relies on the constructor having stored a
    ''' StileAndRailWoodPanelCalculationSpecifications.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As StileAndRailWoodPanelCalculationSpecifications
        Get
            Return MyBase.CalculationSpecifications
        End Get
        Set(ByVal Value As StileAndRailWoodPanelCalculationSpecifications)
            MyBase.CalculationSpecifications = Value
        End Set
    End Property
#End Region
#Region " Serialization"

    ''' <summary>
    ''' Writes the base data, then the wood serialization as raw XML inside a WoodDetail element,
    ''' passing the same standard and hash-code flags on.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'append the wood data
        Writer.WriteStartElement("WoodDetail")
        Writer.WriteRaw(oWoodDetail.GetSerialization(ForStandard, ForHashCode))
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' A WoodDetail node is loaded into the wood shape, recreating it first if it is Nothing. Any
    ''' other node name goes to the base, whose error text is returned.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sError As String = ""
        Select Case SourceNode.Name
            Case "WoodDetail"
                If IsNothing(oWoodDetail) Then oWoodDetail = New GeneralShapeParametric
                oWoodDetail.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            Case Else
                sError += MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sError
    End Function

#End Region

    ''' <summary>
    ''' Lists the base children, then the wood detail, and its children when recursive.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim alReturn As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        alReturn.Add(oWoodDetail)
        If SearchRecursively Then alReturn.AddRange(oWoodDetail.GetChildADPs(SearchRecursively))

        Return alReturn.ToArray
    End Function

End Class
