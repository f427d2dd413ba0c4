''' <summary>
''' Models a cross-buck configuration: two diagonal rails crossing inside the parent shape, and four
''' glass panels that fill the pieces the rails cut the parent into. Recalculate creates any missing
''' child, builds each rail as a strip of RailThickness along an extended diagonal of the parent's
''' bounding box, and clips it to the parent. It then cuts the parent by both rails and hands the
''' first four pieces to the panels. The six children live in private fields that Dispose,
''' CopyFromExisting, the XML write/load pair and GetChildADPs all walk in the same fixed order:
''' alpha rail, beta rail, then Q1 to Q4. Recalculate needs ParentParametric to be set; without it
''' only OnRecalculated is raised.
''' </summary>
Public Class CrossBuckConfigurationParametric
    Inherits SpecialConfigurationParametric

#Region "Properites"
    ''' <summary>
    ''' Rail along the diagonal from (StartX, StartY) to (StartX+Width, StartY+Height) of the
    ''' parent. It is Nothing until the first Recalculate with a parent, or until it is loaded or
    ''' copied in.
    ''' </summary>
    Private oAlphaRail As AAdvacnedDrawingParametric = Nothing
    Public Property AlphaRail() As AAdvacnedDrawingParametric
        Get
            Return oAlphaRail
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            ' Replaces the reference without disposing the previous rail; Recalculate only creates
            ' a rail when this field is Nothing, so an assigned object keeps its identity and just
            ' gets new components.
            oAlphaRail = value
            OnPropertyChanged("AlphaRail")
        End Set
    End Property

    ''' <summary>
    ''' Rail along the other diagonal, from (StartX, StartY+Height) to (StartX+Width, StartY). It is
    ''' built the same way as the alpha rail and crosses it at the split point.
    ''' </summary>
    Private oBetaRail As AAdvacnedDrawingParametric = Nothing
    Public Property BetaRail() As AAdvacnedDrawingParametric
        Get
            Return oBetaRail
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oBetaRail = value
            OnPropertyChanged("BetaRail")
        End Set
    End Property

    ''' <summary>
    ''' The four panels are filled from the pieces of the parent cut by both rails; see Recalculate
    ''' for which piece goes to which panel.
    ''' </summary>
    Private oQ1Panel As AAdvacnedDrawingParametric = Nothing
    Public Property Q1Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ1Panel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oQ1Panel = value
            OnPropertyChanged("Q1Panel")
        End Set
    End Property

    Private oQ2Panel As AAdvacnedDrawingParametric = Nothing
    Public Property Q2Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ2Panel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oQ2Panel = value
            OnPropertyChanged("Q2Panel")
        End Set
    End Property

    Private oQ3Panel As AAdvacnedDrawingParametric = Nothing
    Public Property Q3Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ3Panel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oQ3Panel = value
            OnPropertyChanged("Q3Panel")
        End Set
    End Property

    Private oQ4Panel As AAdvacnedDrawingParametric = Nothing
    Public Property Q4Panel() As AAdvacnedDrawingParametric
        Get
            Return oQ4Panel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oQ4Panel = value
            OnPropertyChanged("Q4Panel")
        End Set
    End Property


    ''' <summary>
    ''' Full width of each rail across its diagonal. Recalculate offsets half of it to each side, so
    ''' the default 3 gives 1.5 on either side of the centre line.
    ''' </summary>
    Private dRailThickness As Double = 3
    Public Property RailThickness() As Double
        Get
            Return dRailThickness
        End Get
        Set(ByVal value As Double)
            dRailThickness = value
            OnPropertyChanged("RailThickness")
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Binds a cross-buck calculation specification to this instance; the typed
    ''' CalculationSpecifications property further down casts back to that type.
    ''' </summary>
    Public Sub New()
        CalculationSpecifications = New CrossBuckConfigurationCalculationSpecifications(Me)
    End Sub
#End Region

#Region "SpecialConfigurationParametric Overrides"
    ''' <summary>
    ''' Reports this configuration as the CrossBuck kind to code that works through the base type.
    ''' </summary>
    Public Overrides ReadOnly Property StandardSpecialPanelType() As SpecialConfigurationParametric.StandardSpecialTypes
        Get
            Return SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
        End Get
    End Property

#End Region

#Region "Dispose"
    ''' <summary>
    ''' Base disposal runs first. Then each existing child is disposed and cleared, so a later
    ''' Recalculate would create new children instead of reusing disposed ones.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        If Not IsNothing(oAlphaRail) Then
            oAlphaRail.Dispose()
            oAlphaRail = Nothing
        End If

        If Not IsNothing(oBetaRail) Then
            oBetaRail.Dispose()
            oBetaRail = Nothing
        End If

        If Not IsNothing(oQ1Panel) Then
            oQ1Panel.Dispose()
            oQ1Panel = Nothing
        End If

        If Not IsNothing(oQ2Panel) Then
            oQ2Panel.Dispose()
            oQ2Panel = Nothing
        End If

        If Not IsNothing(oQ3Panel) Then
            oQ3Panel.Dispose()
            oQ3Panel = Nothing
        End If

        If Not IsNothing(oQ4Panel) Then
            oQ4Panel.Dispose()
            oQ4Panel = Nothing
        End If

    End Sub

#End Region

#Region "Recalculations"
    ''' <summary>
    ''' Regenerates rails and panels from ParentParametric's current geometry. Children are created
    ''' only when their field is Nothing, so existing ones keep their identity and only their
    ''' components change. The order matters: both rails must exist and be clipped before the parent
    ''' is subdivided by them.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        If Not IsNothing(ParentParametric) Then
            Dim oTempADP1 As New LineComponent
            Dim oTempADP2 As New LineComponent
            Dim oTempVAD1 As New VectorComponent
            Dim oTempVAD2 As New VectorComponent
            Dim oTempVAD3 As New VectorComponent
            Dim oTempVAD4 As New VectorComponent
            Dim alTmpVerticies() As PointD = ParentParametric.GetAllVerticies()
            Dim oParentOffset As GeneralShapeParametric = ParentParametric.GenerateOffsetShape(New OffsetSettings(0.1, 0.1, 0.1, 0.1))

            Dim alComponents As New Generic.List(Of IComponent)
            Dim oTmpLine As New LineComponent
            Dim alSourceLines As New Generic.List(Of IComponent)
            Dim alIntersectionPoints As New Generic.List(Of PointD)
            Dim oSplitPoint As PointD
            Dim oOffsetGeneralShape As AAdvacnedDrawingParametric = Nothing

            'First, lets cycle through the polygons and ensure that we have been instantiated and added, if so place values
            'into our source line
            If IsNothing(oAlphaRail) Then
                oAlphaRail = New GeneralShapeParametric
                oAlphaRail.AutoCalculateShape = False
                OnSubParametricAdded(Me, oAlphaRail)
            End If

            If IsNothing(oBetaRail) Then
                oBetaRail = New GeneralShapeParametric
                oBetaRail.AutoCalculateShape = False
                OnSubParametricAdded(Me, oBetaRail)
            End If

            If IsNothing(oQ1Panel) Then
                oQ1Panel = New SnRGlassPanelParametric
                oQ1Panel.AutoCalculateShape = False
                OnSubParametricAdded(Me, oQ1Panel)
            End If

            If IsNothing(oQ2Panel) Then
                oQ2Panel = New SnRGlassPanelParametric
                oQ2Panel.AutoCalculateShape = False
                OnSubParametricAdded(Me, oQ2Panel)
            End If

            If IsNothing(oQ3Panel) Then
                oQ3Panel = New SnRGlassPanelParametric
                oQ3Panel.AutoCalculateShape = False
                OnSubParametricAdded(Me, oQ3Panel)
            End If

            If IsNothing(oQ4Panel) Then
                oQ4Panel = New SnRGlassPanelParametric
                oQ4Panel.AutoCalculateShape = False
                OnSubParametricAdded(Me, oQ4Panel)
            End If

            'generate the cross hatch
            oTempADP1.StartPoint = New PointD(ParentParametric.StartX, ParentParametric.StartY)
            oTempADP1.EndPoint = New PointD(ParentParametric.StartX + ParentParametric.Width, ParentParametric.StartY + ParentParametric.Height)
            oTempADP2.StartPoint = New PointD(ParentParametric.StartX, ParentParametric.StartY + ParentParametric.Height)
            oTempADP2.EndPoint = New PointD(ParentParametric.StartX + ParentParametric.Width, ParentParametric.StartY)

            ' Each diagonal is extended 100 units past both ends. The vector is applied forward
            ' from EndPoint, then turned by pi and applied from StartPoint. This makes the rail
            ' strips overshoot the parent's outline, so clipping and subdividing cut them along
            ' the whole edge. In the example, the first diagonal of about 44.7 grows to about
            ' 244.7.
            oTempVAD1.GenerateFromStartPointEndPoint(oTempADP1.StartPoint, oTempADP1.EndPoint)
            oTempVAD1.Magnitude = 100
            oTempADP1.EndPoint = oTempVAD1.GetDestinationPoint(oTempADP1.EndPoint)
            oTempVAD1.Direction += Math.PI
            oTempADP1.StartPoint = oTempVAD1.GetDestinationPoint(oTempADP1.StartPoint)

            oTempVAD1.GenerateFromStartPointEndPoint(oTempADP2.StartPoint, oTempADP2.EndPoint)
            oTempVAD1.Magnitude = 100
            oTempADP2.EndPoint = oTempVAD1.GetDestinationPoint(oTempADP2.EndPoint)
            oTempVAD1.Direction += Math.PI
            oTempADP2.StartPoint = oTempVAD1.GetDestinationPoint(oTempADP2.StartPoint)

            Dim oIntersection As PointD
            ' The split point is where the diagonals cross, which for a non-degenerate box is its
            ' centre, (20,10) in the example. If several points come back, the loop keeps the last
            ' one.
            For Each oIntersection In oTempADP1.GetIntersectionPoints(oTempADP2)
                oSplitPoint = oIntersection
            Next oIntersection

            'Generate first rail
            oTempVAD1.GenerateFromStartPointEndPoint(oTempADP1.StartPoint, oTempADP1.EndPoint)
            oTempVAD1.GenerateFromMagnitudeAndDirection(RailThickness / 2, oTempVAD1.Direction + (Math.PI / 2.0))
            oTempVAD2.GenerateFromStartPointEndPoint(oTempADP1.StartPoint, oTempADP1.EndPoint)
            oTempVAD2.GenerateFromMagnitudeAndDirection(RailThickness / 2, oTempVAD2.Direction - (Math.PI / 2.0))

            ' The four lines form a closed strip around the extended diagonal: one long side, the
            ' far end cap, the other long side back, and the near end cap.
            oAlphaRail.Components.Clear()
            oAlphaRail.Components.Add(New LineComponent(oTempVAD1.GetDestinationPoint(oTempADP1.StartPoint), oTempVAD1.GetDestinationPoint(oTempADP1.EndPoint)))
            oAlphaRail.Components.Add(New LineComponent(oTempVAD1.GetDestinationPoint(oTempADP1.EndPoint), oTempVAD2.GetDestinationPoint(oTempADP1.EndPoint)))
            oAlphaRail.Components.Add(New LineComponent(oTempVAD2.GetDestinationPoint(oTempADP1.EndPoint), oTempVAD2.GetDestinationPoint(oTempADP1.StartPoint)))
            oAlphaRail.Components.Add(New LineComponent(oTempVAD2.GetDestinationPoint(oTempADP1.StartPoint), oTempVAD1.GetDestinationPoint(oTempADP1.StartPoint)))

            'Determine the offset object from the parent object
            alComponents = New Generic.List(Of IComponent)
            alComponents.AddRange(ParentParametric.GetReversedComponents())
            alComponents.AddRange(oAlphaRail.GetReversedComponents())
            oOffsetGeneralShape = oAlphaRail.GetFilledObject(alComponents.ToArray(), oSplitPoint)

            If Not IsNothing(oOffsetGeneralShape) Then
                oAlphaRail.CopyFromExisting(oOffsetGeneralShape)
                oAlphaRail.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
            End If

            'Generate second rail
            oTempVAD1.GenerateFromStartPointEndPoint(oTempADP2.StartPoint, oTempADP2.EndPoint)
            oTempVAD1.GenerateFromMagnitudeAndDirection(RailThickness / 2, oTempVAD1.Direction + (Math.PI / 2.0))
            oTempVAD2.GenerateFromStartPointEndPoint(oTempADP2.StartPoint, oTempADP2.EndPoint)
            oTempVAD2.GenerateFromMagnitudeAndDirection(RailThickness / 2, oTempVAD2.Direction - (Math.PI / 2.0))

            oBetaRail.Components.Clear()
            oBetaRail.Components.Add(New LineComponent(oTempVAD1.GetDestinationPoint(oTempADP2.StartPoint), oTempVAD1.GetDestinationPoint(oTempADP2.EndPoint)))
            oBetaRail.Components.Add(New LineComponent(oTempVAD1.GetDestinationPoint(oTempADP2.EndPoint), oTempVAD2.GetDestinationPoint(oTempADP2.EndPoint)))
            oBetaRail.Components.Add(New LineComponent(oTempVAD2.GetDestinationPoint(oTempADP2.EndPoint), oTempVAD2.GetDestinationPoint(oTempADP2.StartPoint)))
            oBetaRail.Components.Add(New LineComponent(oTempVAD2.GetDestinationPoint(oTempADP2.StartPoint), oTempVAD1.GetDestinationPoint(oTempADP2.StartPoint)))

            'Determine the offset object from the parent object
            alComponents = New Generic.List(Of IComponent)
            alComponents.AddRange(ParentParametric.GetReversedComponents())
            alComponents.AddRange(oBetaRail.GetReversedComponents())
            oOffsetGeneralShape = oBetaRail.GetFilledObject(alComponents.ToArray(), oSplitPoint)

            If Not IsNothing(oOffsetGeneralShape) Then
                oBetaRail.CopyFromExisting(oOffsetGeneralShape)
                oBetaRail.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
            End If

            Dim oLineX As New LineComponent
            Dim oX As Double
            oLineX.StartPoint = New PointD(oSplitPoint.X, -100)
            oLineX.EndPoint = New PointD(oSplitPoint.X, 100)
            alIntersectionPoints = oLineX.GetIntersectionPoints(oAlphaRail.Components.ToArray())
            If alIntersectionPoints.Count = 2 Then
                Dim oTmpVector As New VectorComponent
                oTmpVector.GenerateFromStartPointEndPoint(alIntersectionPoints(0), alIntersectionPoints(1))
                oX = oTmpVector.Magnitude
            End If

            Dim oLineY As New LineComponent
            Dim oY As Double
            oLineY.StartPoint = New PointD(-100, oSplitPoint.Y)
            oLineY.EndPoint = New PointD(100, oSplitPoint.Y)
            alIntersectionPoints = oLineY.GetIntersectionPoints(oAlphaRail.Components.ToArray())
            If alIntersectionPoints.Count = 2 Then
                Dim oTmpVector As New VectorComponent
                oTmpVector.GenerateFromStartPointEndPoint(alIntersectionPoints(0), alIntersectionPoints(1))
                oY = oTmpVector.Magnitude
            End If

            alComponents = New Generic.List(Of IComponent)
            alComponents.AddRange(ParentParametric.GetReversedComponents())
            alComponents.AddRange(oAlphaRail.Components)
            alComponents.AddRange(oBetaRail.Components)

            'Get the components of first sub division
            Dim alTempGeneralShapes As New Generic.List(Of AAdvacnedDrawingParametric)
            ' The parent is cut by the alpha rail, then each resulting piece by the beta rail,
            ' with tolerance 0.1. Pieces are collected in the order the two calls return them.
            For Each oADP As AAdvacnedDrawingParametric In ParentParametric.GetSubdividedADP(oAlphaRail, 0.1, New Generic.List(Of PointD))
                For Each oTempADP As AAdvacnedDrawingParametric In oADP.GetSubdividedADP(oBetaRail, 0.1, New Generic.List(Of PointD))
                    alTempGeneralShapes.Add(oTempADP)
                Next
            Next

            ' The first four pieces go to Q2, Q3, Q1 and Q4 in that order, and extra pieces are
            ' ignored. If fewer than four come back, the remaining panels keep their previous
            ' shape. Each panel is recalculated with this object as the last source and FromParent
            ' as the direction.
            For i As Integer = 0 To alTempGeneralShapes.Count - 1
                Select Case i
                    Case 0
                        oQ2Panel.CopyFromExisting(alTempGeneralShapes(i))
                        oQ2Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    Case 1
                        oQ3Panel.CopyFromExisting(alTempGeneralShapes(i))
                        oQ3Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    Case 2
                        oQ1Panel.CopyFromExisting(alTempGeneralShapes(i))
                        oQ1Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    Case 3
                        oQ4Panel.CopyFromExisting(alTempGeneralShapes(i))
                        oQ4Panel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                End Select
            Next

            ' ChildParametrics is rebuilt from the fields on each pass with a parent, so it lists
            ' exactly the six current children, rails first, then Q1 to Q4.
            ChildParametrics.Clear()
            ChildParametrics.Add(oAlphaRail)
            ChildParametrics.Add(oBetaRail)
            ChildParametrics.Add(oQ1Panel)
            ChildParametrics.Add(oQ2Panel)
            ChildParametrics.Add(oQ3Panel)
            ChildParametrics.Add(oQ4Panel)

        End If

        ' This is raised even when there is no parent, in which case nothing else has changed.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

#End Region

#Region "Copy and Persistence"

    ''' <summary>
    ''' Copies the base state and the thickness, then takes a Clone of each child instead of the
    ''' source's reference. A Nothing child in the source clears the local field, so the next
    ''' Recalculate creates that child again.
    ''' </summary>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As CrossBuckConfigurationParametric)
        MyBase.CopyFromExisting(DirectCast(SourceObject, SpecialConfigurationParametric))

        dRailThickness = SourceObject.dRailThickness

        If Not IsNothing(SourceObject.oAlphaRail) Then
            oAlphaRail = SourceObject.oAlphaRail.Clone()
        Else
            oAlphaRail = Nothing
        End If

        If Not IsNothing(SourceObject.oBetaRail) Then
            oBetaRail = SourceObject.oBetaRail.Clone()
        Else
            oBetaRail = Nothing
        End If

        If Not IsNothing(SourceObject.oQ1Panel) Then
            oQ1Panel = SourceObject.oQ1Panel.Clone()
        Else
            oQ1Panel = Nothing
        End If

        If Not IsNothing(SourceObject.oQ2Panel) Then
            oQ2Panel = SourceObject.oQ2Panel.Clone()
        Else
            oQ2Panel = Nothing
        End If

        If Not IsNothing(SourceObject.oQ3Panel) Then
            oQ3Panel = SourceObject.oQ3Panel.Clone()
        Else
            oQ3Panel = Nothing
        End If

        If Not IsNothing(SourceObject.oQ4Panel) Then
            oQ4Panel = SourceObject.oQ4Panel.Clone()
        Else
            oQ4Panel = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The new instance first gets its own calculation specification from the constructor; all
    ''' other state is then copied from this one.
    ''' </summary>
    Public Overloads Function Clone() As CrossBuckConfigurationParametric
        Dim oClonedObject As New CrossBuckConfigurationParametric
        oClonedObject.CopyFromExisting(Me)

        Return oClonedObject
    End Function

#End Region

#Region "Calculation Specifications"
    ''' <summary>
    ''' Gives a typed view of the base specification. The getter's DirectCast throws
    ''' InvalidCastException if anything other than a cross-buck specification was stored through
    ''' the base property.
    ''' </summary>
    Public Overloads Property CalculationSpecifications() As CrossBuckConfigurationCalculationSpecifications
        Get
            Return DirectCast(MyBase.CalculationSpecifications, CrossBuckConfigurationCalculationSpecifications)
        End Get
        Set(ByVal value As CrossBuckConfigurationCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property
#End Region

#Region "Persistence"
    ''' <summary>
    ''' Each existing child is written as a named wrapper element around its own raw serialization,
    ''' passing ForStandard and ForHashCode through. RailThickness is always written, as a Value
    ''' attribute formatted with the current culture.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        If Not IsNothing(oAlphaRail) Then
            Writer.WriteStartElement("AlphaRail")
            Writer.WriteRaw(oAlphaRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oBetaRail) Then
            Writer.WriteStartElement("BetaRail")
            Writer.WriteRaw(oBetaRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oQ1Panel) Then
            Writer.WriteStartElement("Q1Panel")
            Writer.WriteRaw(oQ1Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oQ2Panel) Then
            Writer.WriteStartElement("Q2Panel")
            Writer.WriteRaw(oQ2Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oQ3Panel) Then
            Writer.WriteStartElement("Q3Panel")
            Writer.WriteRaw(oQ3Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oQ4Panel) Then
            Writer.WriteStartElement("Q4Panel")
            Writer.WriteRaw(oQ4Panel.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        Writer.WriteStartElement("RailThickness")
        Writer.WriteAttributeString("Value", dRailThickness.ToString())
        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Handles one child node at a time. Each known name loads a fresh child from the node's first
    ''' child, replaces the field and appends any conversion errors; unknown names go to the base.
    ''' RailThickness is parsed from FoundStandardValue with the current culture, which matches how
    ''' it is written. An empty value keeps the current thickness, and a non-numeric one makes
    ''' Double.Parse throw FormatException.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim strConversionErrors As String = ""

        Select Case SourceNode.Name
            Case "AlphaRail"
                Dim oTmpSubPanel As New GeneralShapeParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oAlphaRail = oTmpSubPanel
            Case "BetaRail"
                Dim oTmpSubPanel As New GeneralShapeParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oBetaRail = oTmpSubPanel
            Case "Q1Panel"
                Dim oTmpSubPanel As New SnRGlassPanelParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oQ1Panel = oTmpSubPanel
            Case "Q2Panel"
                Dim oTmpSubPanel As New SnRGlassPanelParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oQ2Panel = oTmpSubPanel
            Case "Q3Panel"
                Dim oTmpSubPanel As New SnRGlassPanelParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oQ3Panel = oTmpSubPanel
            Case "Q4Panel"
                Dim oTmpSubPanel As New SnRGlassPanelParametric()
                strConversionErrors += oTmpSubPanel.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                oQ4Panel = oTmpSubPanel
            Case "RailThickness"
                If FoundStandardValue.Length > 0 Then
                    dRailThickness = Double.Parse(FoundStandardValue)
                End If
            Case Else
                strConversionErrors += MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return strConversionErrors
    End Function
#End Region


    ''' <summary>
    ''' Starts from the base list and appends each existing child in the fixed order. When
    ''' SearchRecursively is True, each child is followed by its own descendants; missing children
    ''' are skipped.
    ''' </summary>
    Public Overrides Function GetChildADPs(Optional ByVal SearchRecursively As Boolean = False) As WeltaRia.PKLibrary.AAdvacnedDrawingParametric()
        Dim alChildParametrics As New Generic.List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If Not IsNothing(oAlphaRail) Then
            alChildParametrics.Add(oAlphaRail)
            If SearchRecursively Then alChildParametrics.AddRange(oAlphaRail.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oBetaRail) Then
            alChildParametrics.Add(oBetaRail)
            If SearchRecursively Then alChildParametrics.AddRange(oBetaRail.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oQ1Panel) Then
            alChildParametrics.Add(oQ1Panel)
            If SearchRecursively Then alChildParametrics.AddRange(oQ1Panel.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oQ2Panel) Then
            alChildParametrics.Add(oQ2Panel)
            If SearchRecursively Then alChildParametrics.AddRange(oQ2Panel.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oQ3Panel) Then
            alChildParametrics.Add(oQ3Panel)
            If SearchRecursively Then alChildParametrics.AddRange(oQ3Panel.GetChildADPs(SearchRecursively))
        End If
        If Not IsNothing(oQ4Panel) Then
            alChildParametrics.Add(oQ4Panel)
            If SearchRecursively Then alChildParametrics.AddRange(oQ4Panel.GetChildADPs(SearchRecursively))
        End If

        Return alChildParametrics.ToArray
    End Function

End Class
