Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.SharedLibrary.LoggerCore

'********************************************************************************************
'EDS transoms:
'   1 slab
'   Same slab type and style as the frame
'   May be swung or stationary
'   Can have different cut pieces than the frame
'   No grids or mullions
'   Can match lower or custom size
'   Can not be sill members
'   Parent frame will create a mullion split
'   Only one glass ADP
'   Allways one child DLO ADP

''' <summary>
''' Entry Door System Transom
''' </summary>
''' <remarks></remarks>
Public Class EdsTransomAdp : Inherits PKLibrary.AEdsAdp
    ''' <summary>
    ''' Value where the answer should match the lower
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const MatchLowerAnswerValue As Single = -98.0F

    ''' <summary>
    ''' Value where the answer should match the custom
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const CustomAnswerValue As Single = -99.0F

#Region " Declarations "

    ''' <summary>
    ''' The glass of the transom
    ''' </summary>
    ''' <remarks></remarks>
    Private _GlassADP As PKLibrary.EdsTransomGlassAdp

    ''' <summary>
    ''' We are matching the height of the frame/lite.
    ''' </summary>
    ''' <remarks></remarks>
    Private _matchLower As Boolean = False

    ''' <summary>
    ''' Indicates that we are sizing from the glass
    ''' </summary>
    ''' <remarks></remarks>
    Private _sizeFromGlass As Boolean

    ''' <summary>
    ''' Store Nominal Width for transom
    ''' </summary>
    ''' <remarks></remarks>
    Private _NominalWidth As Double = -1

    ''' <summary>
    ''' Store Nominal height for transom
    ''' </summary>
    ''' <remarks></remarks>
    Private _NominalHeight As Double = -1

    ''' <summary>
    ''' Used temporarily while figuring out if we need to
    ''' sync to drawing.
    ''' </summary>
    ''' <remarks></remarks>
    Private offsetCache As EdsTransomCalculationSpecifications = Nothing

    ''' <summary>
    ''' Dictionary mapping question names to list of parameters to sync.
    ''' </summary>
    ''' <remarks></remarks>
    Private alQuestionNameToParamName As Dictionary(Of String, List(Of Tuple(Of String, Boolean)))
#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New()
        ' The glass is created and parented before CalculationSpecifications, which takes this
        ' instance.
        _GlassADP = New PKLibrary.EdsTransomGlassAdp
        _GlassADP.ParentADP = Me
        DrawingSettings.LayerName = "Transom"
        DrawingSettings.OverrideRegionFillColor = True
        CalculationSpecifications = New PKLibrary.EdsTransomCalculationSpecifications(Me)

        'disable auto shape calculation
        AutoCalculateShape = False

        ' With syncing enabled, Recalculate requests a window sync at the end of each run.
        SyncingEnabled = True
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' The shape represented
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property Shape() As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get
        Set(ByVal value As ExtendedShapes)
            ' An unsupported shape throws NotImplementedException and leaves the current shape
            ' unchanged.
            If IsShapeSupported(value) Then
                MyBase.Shape = value
            Else
                Throw New NotImplementedException(String.Format("Entry Door System Transom does not support the {0} shape", value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Array of shapes this frame adp and door/transom supports
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            ' A new array is built on each call, so a caller that changes it affects no one
            ' else.
            Return New ExtendedShapes() {ExtendedShapes.Rectangle, _
                                         ExtendedShapes.ExtendedHalfRound, _
                                         ExtendedShapes.ExtendedEyebrow, _
                                         ExtendedShapes.Eyebrow, _
                                         ExtendedShapes.HalfRound, _
                                         ExtendedShapes.ExtendedEllipse, _
                                         ExtendedShapes.Ellipse}
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the source shape is one suppoted by this class/window type
    ''' </summary>
    ''' <param name="SourceShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function
    ''Checks if there is a shoulder height property
    Private Function HasShortside() As Boolean
        ' Only the extended eyebrow and the extended ellipse have a shoulder. The extended
        ' half round does not, so its shoulder question stays hidden.
        Select Case OriginalShapeOrShape
            Case ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedEllipse
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Points back to door/transom.  Overriden here to property cast to PKLibrary.EdsSystemAdp type.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Property ParentADP() As PKLibrary.EdsSystemAdp
        Get
            ' TryCast gives Nothing when the parent is not an EdsSystemAdp, so callers must
            ' handle Nothing.
            Return TryCast(MyBase.ParentADP, PKLibrary.EdsSystemAdp)
        End Get
        Set(ByVal value As PKLibrary.EdsSystemAdp)
            MyBase.ParentADP = value
        End Set
    End Property

    ''' <summary>
    ''' This property shows that List at index zero is considered frame therefore index parameter is index+1
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property SlabNumber() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Contains calculation offests/specifications for transom
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Property CalculationSpecifications() As PKLibrary.EdsTransomCalculationSpecifications
        Get
            ' CType throws InvalidCastException if the base holds any other specifications
            ' type.
            Return CType(MyBase.CalculationSpecifications, PKLibrary.EdsTransomCalculationSpecifications)
        End Get
        Set(ByVal value As PKLibrary.EdsTransomCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

    ''' <summary>
    ''' The glass of the transom
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GlassADP() As PKLibrary.EdsTransomGlassAdp
        Get
            Return _GlassADP
        End Get
        Set(ByVal value As PKLibrary.EdsTransomGlassAdp)
            _GlassADP = value
        End Set
    End Property

    ''' <summary>
    ''' We are matching the height of the frame/lite.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property MatchLower() As Boolean
        Get
            Return _matchLower
        End Get
    End Property

    ''' <summary>
    ''' Indicates if transom is being dimensioned by the Nominal value of the door
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SizeFromGlass() As Boolean
        Get
            Return _sizeFromGlass
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change acts. Switching on clears Width and Height to -1, and
            ' switching off clears the nominal sizes to -1, so sizes from the other mode are
            ' not reused. -1 is the same unset value the nominal fields start with.
            If value <> _sizeFromGlass Then
                _sizeFromGlass = value
                If _sizeFromGlass Then
                    Width = -1 'when sizing from inside, we need to make the DoorTransomADP's width invalid.
                    Height = -1 'when sizing from inside, we need to make the DoorTransomADP's height invalid.
                Else
                    NominalWidth = -1
                    NominalHeight = -1
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Store Nominal Width for transom
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NominalWidth As Double
        Get
            Return _NominalWidth
        End Get
        Set(value As Double)
            _NominalWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Store Nominal height for transom
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NominalHeight As Double
        Get
            Return _NominalHeight
        End Get
        Set(value As Double)
            _NominalHeight = value
        End Set
    End Property

#End Region

#Region " Functions "
    ''' <summary>
    ''' This method will recalculate the door/transom
    ''' </summary>
    ''' <param name="RecalculationSource">This is ADP that requested the recalculation, it could be this ADP as well.</param>
    ''' <param name="LastRecalculationSource">This is the ADP the recursive recalculations started with.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Recalculate( _
        ByVal RecalculationSource As PKLibrary.AAdvacnedDrawingParametric, _
        ByVal LastRecalculationSource As PKLibrary.AAdvacnedDrawingParametric, _
        ByVal RecalculationDirection As PKLibrary.RecalculationDirections)
        FenmeroTrace.WriteLineIf(FenmeroTrace.EdsSystemAdp.TraceVerbose, "EdsTransomAdp", "Recalculate")

        'log the recalculate call with the direction it came in from
        If HistoryEnabled Then
            AddPkLogEntry(CreatePkLogEntry(Me.GetType.Name.ToString, RecalculationDirection.ToString, "Recalculate"))
        End If

        'get the frame
        Dim oFrameAdp As EdsFrameAdp = Me.GetParentFrame()
        ' Without a parent frame, nothing is recalculated, synced or flagged.
        If oFrameAdp Is Nothing Then Exit Sub

        ' Curve sizes come from the current Width and Height, before any sizing below.
        ' Extended shapes measure the curve above the shoulder, so ShortSide is subtracted
        ' from the height first. Shapes not listed, such as Rectangle and ExtendedHalfRound,
        ' leave Radius and MinorRadius as they were.
        If Shape = ExtendedShapes.Eyebrow Then
            Radius = CalculateRadiusForEyebrow(Width, Height)
        ElseIf Shape = ExtendedShapes.HalfRound Then
            ' A half round is a semicircle on the full width, so a width of 36 gives a radius
            ' of 18.
            Radius = Width / 2.0
        ElseIf Shape = ExtendedShapes.Ellipse Then
            ' Half the width and the full curve height are handed to EllipseCalculator, and
            ' only its MinorRadius is kept.
            Dim ovalHelper As New SharedLibrary.MathHelpers.EllipseCalculator(Width / 2.0, Height, 0, True)
            MinorRadius = ovalHelper.MinorRadius
        ElseIf Shape = ExtendedShapes.ExtendedEllipse Then
            Dim ovalHelper As New SharedLibrary.MathHelpers.EllipseCalculator(Width / 2.0, Height - ShortSide, 0, True)
            MinorRadius = ovalHelper.MinorRadius
        ElseIf Shape = ExtendedShapes.ExtendedEyebrow Then
            Radius = CalculateRadiusForEyebrow(Width, Height - ShortSide)
        End If
        ' Zero or negative heights can give infinite, NaN or negative sizes here. All of them
        ' become -1, and so do values left over from earlier runs.
        If Double.IsNaN(Radius) OrElse Double.IsInfinity(Radius) OrElse Radius < 0 Then
            Radius = -1
        End If
        If Double.IsNaN(MinorRadius) OrElse Double.IsInfinity(MinorRadius) OrElse MinorRadius < 0 Then
            MinorRadius = -1
        End If

        'will the direction take place?
        If Not RecalculationDirection = PKLibrary.RecalculationDirections.FromCurrent AndAlso _
            Not RecalculationDirection = PKLibrary.RecalculationDirections.FromParent Then
        Else
            ' Only FromCurrent and FromParent resize the transom and its glass. Other
            ' directions, such as FromChild, skip to the daylight-opening offset and reuse the
            ' glass outline as it stands.
            If SizeFromGlass Then
                ' For a SizeFromGlass transom, we're going to set the ADP's shape to the original shape (i.e. ignore the calculated shape)
                GlassADP.Shape = OriginalShapeOrShape
                GlassADP.StartX = StartX
                ' The left frame-to-glass offset applies only when this transom is the first
                ' unit in its frame. The right one applies only when it is the last.
                If oFrameAdp.Units.First() Is Me Then
                    GlassADP.StartX += CalculationSpecifications.FrameToGlassOffsets.LeftSideOffset
                End If
                ' The glass is sized from the nominal answers less the nominal offsets. A
                ' nominal width of 30 with a width offset of 0.5 gives glass 29.5 wide.
                GlassADP.Width = NominalWidth - CalculationSpecifications.NominalOffsets.WidthOffset
                GlassADP.StartY = StartY + CalculationSpecifications.FrameToGlassOffsets.BottomOffset
                GlassADP.Height = NominalHeight - CalculationSpecifications.NominalOffsets.HeightOffset
                ' The glass must be recalculated here, before its height is read back to size
                ' the transom.
                GlassADP.Recalculate(Me, RecalculationSource, PKLibrary.RecalculationDirections.FromParent)
                ' For a SizeFromGlass transom, the ADP shape is based on the glass size.
                Height = GlassADP.Height + CalculationSpecifications.FrameToGlassOffsets.HeightOffset
                ' The transom width is rebuilt outward from the glass. For a transom that is
                ' both the first and the last unit, glass 29.5 wide with side offsets of 0.25
                ' each gives a width of 30.
                Width = GlassADP.Width
                If oFrameAdp.Units.First() Is Me Then
                    Width += CalculationSpecifications.FrameToGlassOffsets.LeftSideOffset
                End If
                If oFrameAdp.Units.Last() Is Me Then
                    Width += CalculationSpecifications.FrameToGlassOffsets.RightSideOffset
                End If
                ' The base recalculation runs only after Width and Height have been set from
                ' the glass.
                MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
            Else
                'Uses current calculated beginning width and decreasing alittle because the retainer fixed width 
                MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
                ' The base recalculation must run first so that the transom's own outline
                ' exists before the glass is offset inward from it. The offsets used are the
                ' ones the frame adjusts for this unit.
                OffsetInwards(Me, GlassADP, oFrameAdp.FrameModifiedOffsets(Me, CalculationSpecifications.FrameToGlassOffsets))
            End If
        End If

        ' The daylight opening always follows the glass, whatever the direction. The glass
        ' then recalculates again with both in place.
        OffsetInwards(GlassADP, GlassADP.DaylightOpeningADP, CalculationSpecifications.GlassToDaylightOpeningOffsets)
        ''Added to support Ellipse shape at the sub adps
        If Shape = ExtendedShapes.Ellipse Then
            ' Only the plain ellipse clears the shape on the glass and the daylight opening.
            ' The extended ellipse and all other shapes keep theirs.
            GlassADP.Shape = ExtendedShapes.NotSpecified
            GlassADP.DaylightOpeningADP.Shape = ExtendedShapes.NotSpecified
        End If
        GlassADP.Recalculate(Me, RecalculationSource, PKLibrary.RecalculationDirections.FromParent)

        'update/copy into adornments
        Dim oADP As PKLibrary.ImageAdorner
        For Each oADP In ImageAdorners.Values
            ' Each adorner gets the combined frame-to-glass and glass-to-daylight-opening
            ' offsets, along with a copy of the daylight-opening outline. This keeps the
            ' adorners in step with the latest glass.
            oADP.AssignedOffsetSettings = CalculationSpecifications.FrameToGlassOffsets + CalculationSpecifications.GlassToDaylightOpeningOffsets
            oADP.SimpleCopyFromExisting(GlassADP.DaylightOpeningADP)
        Next

        ' A sync is requested only after the glass, the daylight opening and the adorners are
        ' current.
        If SyncingEnabled Then
            'tell the system to tell the window trigger sync
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

        'how about going up the chain?
        If RecalculationDirection = PKLibrary.RecalculationDirections.FromCurrent AndAlso _
            Not RecalculationSource Is ParentADP AndAlso Not ParentADP Is Nothing Then
            ' Only a change started on this transom climbs to the parent, and never back to a
            ' parent that sent it, which would recurse.
            ParentADP.Recalculate(Me, RecalculationSource, PKLibrary.RecalculationDirections.FromChild)
        End If
        'this must be done last
        If SizeFromGlass Then
            ' Curved shapes still calculate when sizing from glass. The warning does not stop
            ' them.
            If Not Shape = ExtendedShapes.Rectangle Then
                AddLimitation(4102, "Sizing from glass is only supported for rectangles.", LimitationLevels.Warning, AssignedWindow, LimitationTypes.General)
            End If
        End If
    End Sub


    '' Subtracts the given offsets from source shape and gives it to target ADP. This function is created to Offset the
    '' Frame ADPs sub ADPs for only the transom horizontal frame ADPs. Since both Ellipse and Eyebrow shapes have side
    '' components between curve and line, this kind of shapes were giving error to Lines Intersect method of Polygon class.
    '' To overcome this problem the shape was cutted just before the side component and a new line was drawn to connect
    '' curve to line while Offseting from Shortside. So this new line (~drop line) is deleted from components list so that
    '' the algorithm will work again. Before:2 After:3 Color:3 USIA-2107.
    Private Sub OffsetInwards(ByVal source As AAdvacnedDrawingParametric, ByVal target As AAdvacnedDrawingParametric, ByVal offsets As OffsetSettings)
        'shape needs to offset from glass and daylight opening.
        Dim cutExtraLine As Boolean = False
        Select Case source.Shape
            Case ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedEllipse
                cutExtraLine = True
            Case Else
        End Select
        If cutExtraLine Then
            ' The cut applies only when the shape has at least four components, a positive
            ' size and shoulder, and a bottom offset that reaches the top of the straight
            ' shoulders (within 0.001). In that case the offset would land on or above the
            ' shoulder lines, so the outline is rebuilt as arcs plus one straight sill.
            If source.Components.Count >= 4 AndAlso _
                source.Width > 0 AndAlso source.Height > 0 AndAlso _
                source.ShortSide > 0 AndAlso offsets.BottomOffset > 0 AndAlso _
                source.ShortSide <= offsets.BottomOffset + 0.001 Then
                ''cut the shape not adjust the shape
                source = New GeneralShapeParametric(source)
                Dim minStartPoint As New PointD(Double.MaxValue, Double.MaxValue)
                Dim maxEndPoint As New PointD(Double.MinValue, Double.MinValue)
                Dim newComponentList As New System.Collections.Generic.List(Of IComponent)
                ' Only radius components are kept and their endpoints tracked. Lines are
                ' dropped here, and one sill line is added back afterwards.
                For Each oComponent As IComponent In source.Components
                    ''if Arc not found then we will skip.
                    If oComponent.ComponentType = ComponentTypes.Radius Then
                        Dim oArc As RadiusComponent = DirectCast(oComponent, RadiusComponent)
                        '' finding out minimal component and maximal component.
                        Dim oPoint As PointD
                        oPoint = oArc.StartPoint
                        ' Points are compared by X only, and the comparisons are strict, so on
                        ' a tie the first endpoint found is kept.
                        If oPoint.X < minStartPoint.X Then
                            minStartPoint = oPoint
                        End If
                        If oPoint.X > maxEndPoint.X Then
                            maxEndPoint = oPoint
                        End If


                        oPoint = oArc.EndPoint
                        If oPoint.X < minStartPoint.X Then
                            minStartPoint = oPoint
                        End If
                        If oPoint.X > maxEndPoint.X Then
                            maxEndPoint = oPoint
                        End If
                        newComponentList.Add(oComponent)

                    End If

                Next
                ''If all the other components are Arc then we can add Arc component else it means that shape has line segments and 
                ''it could be that Extended Ellipse for curved top and bottom.
                ''first check that all other components are Arcs.
                ''condition that we are not cutting with lines because it will give error.
                If newComponentList.Count = source.Components.Count - 3 AndAlso minStartPoint.X <> Double.MaxValue AndAlso maxEndPoint.X <> Double.MinValue Then
                    ' The cut is made only when exactly three components were not arcs. Any
                    ' other mix leaves the outline and the offsets as they were. The sentinel
                    ' checks confirm that at least one arc endpoint was recorded. The new sill
                    ' runs from the rightmost arc end to the leftmost, closing the outline
                    ' across the tops of the shoulders.
                    newComponentList.Add(New LineComponent(maxEndPoint, minStartPoint, ComponentLocations.Sill, False))
                    source.Components = newComponentList
                    ' The bottom offset is now measured from the new chord rather than from
                    ' the old sill, so the shoulder height is taken off it. With a shoulder of
                    ' 1.0 and a bottom offset of 1.25, the remaining offset is 0.25.
                    offsets = New OffsetSettings(offsets.LeftSideOffset, offsets.RightSideOffset, offsets.TopOffset, offsets.BottomOffset - source.ShortSide)
                End If
            End If
        End If
        '' This change 2005 is to copy the source shape coz source shape cannot be changed while Offseting.
        Dim autoCalculateShapeCpy As Boolean = source.AutoCalculateShape
        ' AutoCalculateShape is forced on while the offset outline is generated. It is put
        ' back to its saved value afterwards, so the source keeps its own setting.
        source.AutoCalculateShape = True
        ''For Hexagonal Frames the AutoCalculateShape property has to be 
        ''unChecked so that no of Offset Shapes would be same and in case of Hexagonal Frames this matters a lot.
        ''CopyFromExisting makes a recalculation call which unchecks the AutoCalculateShape property which we don't want.
        ''also CopyFromExisting makes a call to Me.ContainsExplicitSlabLineSettings which is a expensive call
        ''by using SimpleCopyFromExisting it makes less recalculation calls
        Dim oGeneralShapeParametric As New GeneralShapeParametric(target)
        ' The target's settings go into a fresh GeneralShapeParametric, and its components are
        ' replaced by the offset outline before the result is copied into the target.
        oGeneralShapeParametric.Components = source.GenerateOffsetShape(offsets).Components
        target.SimpleCopyFromExisting(oGeneralShapeParametric)
        'End Change 2005
        source.AutoCalculateShape = autoCalculateShapeCpy ''FENMERO Ticket 13970
    End Sub


    ''' <summary>
    ''' Calculates radius for eyebrow shape
    ''' </summary>
    ''' <param name="width"></param>
    ''' <param name="height"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateRadiusForEyebrow(ByVal width As Double, ByVal height As Double) As Double
        Dim radius As Double

        'setup for calculations
        Dim halfHeight = height / 2
        Dim squaredWidth = width * width
        Dim heightTimes8 = height * 8.0

        ' This is the circle through both ends of a chord of this width with a rise of this
        ' height: r = w²/(8h) + h/2. For a width of 36 and a height of 9, 1296 / 72 = 18, plus
        ' 4.5 gives 22.5. A height of zero divides by zero and yields infinity or NaN, which
        ' Recalculate turns into -1.
        radius = (squaredWidth / heightTimes8) + halfHeight

        Return radius
    End Function

    ''' <summary>
    ''' Adds in the glass adp
    ''' </summary>
    ''' <param name="SearchRecursively"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As PKLibrary.AAdvacnedDrawingParametric()
        'add this glass to the list
        Dim oADPs As New List(Of PKLibrary.AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        ' The glass and, when searching recursively, its descendants are placed after the base
        ' children.
        If Not GlassADP Is Nothing Then
            oADPs.Add(GlassADP)

            'if searching recursively (i.e. there are more glass adps under this glass adp) add them into our list
            If SearchRecursively Then
                oADPs.AddRange(GlassADP.GetChildADPs(SearchRecursively))
            End If
        End If

        Return oADPs.ToArray
    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oLayers As New System.Collections.ArrayList

        ' Adorner layers come first in the list and glass layers after. The transom adds no
        ' layer of its own.
        oLayers.AddRange(DrawAdorners)

        oLayers.AddRange(GlassADP.DrawMeLayers(oALLayers))

        Return oLayers
    End Function

    ''' <summary>
    ''' Setsup a PropertyToQuestion and PropertyToOther collection
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        ' With no assigned window, only the surround adorner binding is added.
        If Not AssignedWindow Is Nothing Then
            PropertyToDrawing.Add("Eds Glass Offsets")
            PropertyToDrawing.Add("Eds Images")
            PropertyToOther.Add("Parent Entry Door System", AssignedWindow)

            Dim qstTransomURS As Question
            qstTransomURS = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomUseNominalSize, True)
            If Not qstTransomURS Is Nothing Then
                ' Each standard question that is found must have the expected type, text here
                ' and numeric below, or binding stops with an error.
                If qstTransomURS.QuestionType <> QuestionTypes.eTextbox AndAlso qstTransomURS.QuestionType <> QuestionTypes.eTextareabox Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qstTransomURS.BackendName, "must be text."))
                PropertyToQuestion.Add("Eds Transom Use Nominal Size", qstTransomURS)
            End If

            Dim qst As Question
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomWidth, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Width", qst)
            End If

            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomHeight, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Height", qst)
            End If

            ''get NominalWidth Question
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomNominalGlassWidth, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Nominal Width", qst)
            End If

            ''get NominalHeightQuestion
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomNominalGlassHeight, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Nominal Height", qst)
            End If

            ''get NominalWidthOffset Question
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomNominalWidthOffset, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Nominal Width Offset", qst)
            End If

            ''get NominalHeightOffsetQuestion
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomNominalHeightOffset, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Nominal Height Offset", qst)
            End If

            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomCustomWidth, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Custom Width", qst)
            End If

            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomCustomHeight, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Custom Height", qst)
            End If
            'Added Shoulder height dimension for eyebrow and ellipse transom so there is no need of custom shortside
            qst = FindStandardQuestion(PKLibrary.AEdsAdp.StandardQuestion.TransomShoulderHeight, True)
            If Not qst Is Nothing Then
                If qst.QuestionType <> QuestionTypes.eNumeric AndAlso qst.QuestionType <> QuestionTypes.eLongNumeric Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", qst.BackendName, "must be numeric."))
                PropertyToQuestion.Add("Eds Transom Shoulder Height", qst)
            End If
            ' Width and height each need either the direct question or the nominal one. The
            ' custom and shoulder questions are optional.
            If Not PropertyToQuestion.ContainsKey("Eds Transom Width") AndAlso Not PropertyToQuestion.ContainsKey("Eds Transom Nominal Width") Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", "TransomWidth or NominalWidth", "is required."))
            If Not PropertyToQuestion.ContainsKey("Eds Transom Height") AndAlso Not PropertyToQuestion.ContainsKey("Eds Transom Nominal Height") Then Throw SharedLibrary.GenerateStandardPKError(String.Format("The standard '{0}' question {1}.", "TransomHeight or NominalHeight", "is required."))
        End If
        PropertyToDrawing.Add("Surround Adorners")
    End Sub

    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case "Parent Entry Door System"
                ' A parent sync is needed only when the parent differs from the ADP of the
                ' window set.
                Return Not AssignedWindow Is Nothing AndAlso Not AssignedWindow.ParentWindowset Is Nothing AndAlso Not ParentADP Is AssignedWindow.ParentWindowset.ADP
            Case Else
                Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
        End Select
    End Function

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case "Parent Entry Door System"
                ' CType throws if the window set's ADP is not an EdsSystemAdp.
                ParentADP = CType(AssignedWindow.ParentWindowset.ADP, PKLibrary.EdsSystemAdp)
            Case Else
                MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
        End Select
    End Sub

    ''' <summary>
    ''' Sync called either when it is time to sync or when the user answers a question, there is a call to sync
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetQuestion"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        Select Case PropertyName
            Case "Eds Transom Width"
                ' The match-lower answer is compared for exact equality, so only -98 itself
                ' counts. While matching lower, Width is not taken from the answer.
                Dim blnMatchLower As Boolean = (TargetQuestion.CurrentFloatValue = MatchLowerAnswerValue)
                If _matchLower <> blnMatchLower Then
                    If HistoryEnabled Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, "MatchLower", _matchLower.ToString, blnMatchLower.ToString, "SyncFromAssignedQuestion"))
                    End If
                    _matchLower = blnMatchLower
                End If
                If Not MatchLower Then
                    If HistoryEnabled Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Width.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                    End If
                    ' Every other answer, including the custom value -99, is written to Width
                    ' as it stands. A real custom size comes from the Custom Width question.
                    Width = TargetQuestion.CurrentFloatValue
                End If
            Case "Eds Transom Height"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Height.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                ' Height has no match-lower value, so any answer is written to it.
                Height = TargetQuestion.CurrentFloatValue

            Case "Eds Transom Custom Width"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Width.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Width = TargetQuestion.CurrentFloatValue
            Case "Eds Transom Custom Height"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Height.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Height = TargetQuestion.CurrentFloatValue

            Case "Eds Transom Shoulder Height"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, ShortSide.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                ShortSide = TargetQuestion.CurrentFloatValue

            Case "Eds Transom Nominal Width"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, NominalWidth.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                NominalWidth = TargetQuestion.CurrentFloatValue
            Case "Eds Transom Nominal Height"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, NominalHeight.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                NominalHeight = TargetQuestion.CurrentFloatValue

            Case "Eds Transom Nominal Width Offset"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, CalculationSpecifications.NominalOffsets.WidthOffset.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                ' The whole width offset goes on the left side and the right side is zeroed,
                ' and the height below does the same with bottom and top.
                ' IsSyncRequiredForQuestion compares the answers against
                ' NominalOffsets.WidthOffset and HeightOffset, so the two places must stay
                ' consistent.
                CalculationSpecifications.NominalOffsets.LeftSideOffset = TargetQuestion.CurrentFloatValue
                CalculationSpecifications.NominalOffsets.RightSideOffset = 0
            Case "Eds Transom Nominal Height Offset"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, CalculationSpecifications.NominalOffsets.HeightOffset.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.NominalOffsets.BottomOffset = TargetQuestion.CurrentFloatValue
                CalculationSpecifications.NominalOffsets.TopOffset = 0

                ''Transom Master Question TransomUseNominalSize
            Case "Eds Transom Use Nominal Size"
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, SizeFromGlass.ToString, TargetQuestion.CurrentStringValue, "SyncFromAssignedQuestion"))
                End If
                ' A null answer gives False. Any text other than True or False, in any case,
                ' throws FormatException.
                SizeFromGlass = Convert.ToBoolean(TargetQuestion.CurrentStringValue, Globalization.CultureInfo.InvariantCulture)
            Case Else
                MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
        End Select
    End Sub

    ''' <summary>
    ''' Used when syncing is requested.
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetQuestion"></param>
    ''' <returns></returns>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question) As Boolean
        Dim blnMatchLower As Boolean
        Dim qWidth As Question = Nothing
        Dim qHeight As Question = Nothing

        Select Case PropertyName
            Case "Eds Transom Width"
                If SizeFromGlass Then
                    ' We can't sync the width to the question
                    ' if we are sizing based on the glass.
                    Return False
                Else
                    blnMatchLower = TargetQuestion.CurrentFloatValue = MatchLowerAnswerValue

                    ' If the match lower variable doesn't match
                    ' the question, we need to sync
                    If blnMatchLower <> MatchLower Then
                        Return True
                    End If

                    ' If matching lower is on and the answer is still -98, no case returns
                    ' here and the base class decides.
                    If Not MatchLower Then
                        ' Zero and negative answers, including -99, never trigger a sync.
                        ' Positive answers sync when they differ from Width by more than
                        ' 0.001.
                        If Not TargetQuestion.CurrentFloatValue <= 0 AndAlso Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, Width, 0.001) Then
                            Return True
                        End If
                        Return False
                    End If
                End If
            Case "Eds Transom Height"
                If SizeFromGlass Then
                    ' We can't sync the height to the question
                    ' if we are sizing based on the glass.
                    Return False
                ElseIf Not TargetQuestion.CurrentFloatValue <= 0 AndAlso Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, Height, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Custom Width"
                ' If the width question has a positive or match lower
                ' answer, the custom width is not used
                If PropertyToQuestion.TryGetValue("Eds Transom Width", qWidth) AndAlso qWidth IsNot Nothing _
                    AndAlso (qWidth.CurrentFloatValue > 0 OrElse qWidth.CurrentFloatValue = MatchLowerAnswerValue) Then
                    Return False
                End If

                If SizeFromGlass Then
                    ' We can't sync the width to the custom question
                    ' if we are sizing based on the glass.
                    Return False
                ElseIf Not TargetQuestion.CurrentFloatValue <= 0 AndAlso Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, Width, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Custom Height"
                ' Custom height is ignored only when the height answer is positive. Unlike
                ' custom width, there is no match-lower check.
                If PropertyToQuestion.TryGetValue("Eds Transom Height", qHeight) AndAlso qHeight IsNot Nothing _
                    AndAlso qHeight.CurrentFloatValue > 0 Then
                    Return False
                ElseIf SizeFromGlass Then
                    ' We can't sync the custom height question
                    ' if we are sizing based on the glass.
                    Return False
                ElseIf Not TargetQuestion.CurrentFloatValue <= 0 AndAlso Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, Height, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Shoulder Height"
                ' Shapes without a shoulder never sync this question.
                If Not HasShortside() Then
                    Return False
                ElseIf SizeFromGlass Then
                    ' We can't sync the shoulder height question
                    ' if we are sizing based on the glass.
                    Return False
                ElseIf Not TargetQuestion.CurrentFloatValue <= 0 AndAlso Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, ShortSide, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Nominal Width"
                ' The nominal sizes sync only while sizing from glass. Unlike the other sizes,
                ' a zero or negative answer still syncs.
                If Not SizeFromGlass Then
                    Return False
                ElseIf Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, NominalWidth, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Nominal Height"
                If Not SizeFromGlass Then
                    Return False
                ElseIf Not GeneralMath.EqualWithinTolerance(TargetQuestion.CurrentFloatValue, NominalHeight, 0.001) Then
                    Return True
                End If
                Return False

            Case "Eds Transom Nominal Width Offset"
                ' The nominal offsets are compared whatever the sizing mode.
                If Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.NominalOffsets.WidthOffset, TargetQuestion.CurrentFloatValue, 0.001) Then
                    Return True
                End If
                Return False
            Case "Eds Transom Nominal Height Offset"
                If Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.NominalOffsets.HeightOffset, TargetQuestion.CurrentFloatValue, 0.001) Then
                    Return True
                End If
                Return False
            Case "Eds Transom Use Nominal Size"
                If SizeFromGlass <> Convert.ToBoolean(TargetQuestion.CurrentStringValue, Globalization.CultureInfo.InvariantCulture) Then
                    Return True
                End If
                Return False
        End Select
        Return MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion)
    End Function

    Protected Overrides Function IsSyncRequiredForDrawing(ByVal propertyName As String, ByVal parameters As PKLibrary.ParametricParameterList) As Boolean
        Select Case propertyName
            Case "Eds Glass Offsets"
                ' Only parameters whose names match AllOffsetPattern build the candidate
                ' specifications, which are created with no owner. The candidate is kept in
                ' offsetCache only when it differs from the current specifications by more
                ' than 0.001.
                offsetCache = New PKLibrary.EdsTransomCalculationSpecifications(Nothing, parameters.FindAll(Function(dpp) System.Text.RegularExpressions.Regex.IsMatch(dpp.Name, PKLibrary.EdsTransomCalculationSpecifications.AllOffsetPattern)))
                If offsetCache.EqualWithinTolerance(CalculationSpecifications, 0.001) Then offsetCache = Nothing
                Return offsetCache IsNot Nothing
            Case "Surround Adorners"
                Return IsSyncRequiredForSurroundAdorners(Me, GetParentFrame, parameters)
            Case Else
                Return MyBase.IsSyncRequiredForDrawing(propertyName, parameters)
        End Select
    End Function

    ''' <summary>
    ''' Do actual syncing of the drawing parameters.
    ''' </summary>
    ''' <param name="propertyName"></param>
    ''' <param name="parameters"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SyncFromAssignedDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList)
        Select Case propertyName
            Case "Eds Glass Offsets"
                ' This relies on offsetCache having been set by IsSyncRequiredForDrawing just
                ' before. If it is Nothing, the reads throw NullReferenceException.
                If HistoryEnabled AndAlso Not CalculationSpecifications.FrameToGlassOffsets.EqualWithinTolerance(offsetCache.FrameToGlassOffsets, 0.001) Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "Frame To Glass Offsets", CalculationSpecifications.FrameToGlassOffsets.ToString, offsetCache.FrameToGlassOffsets.ToString, "SyncFromAssignedDrawing"))
                End If
                If HistoryEnabled AndAlso Not CalculationSpecifications.GlassToDaylightOpeningOffsets.EqualWithinTolerance(offsetCache.GlassToDaylightOpeningOffsets, 0.001) Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Nothing, "Glass To DLO Offsets", CalculationSpecifications.GlassToDaylightOpeningOffsets.ToString, offsetCache.GlassToDaylightOpeningOffsets.ToString, "SyncFromAssignedDrawing"))
                End If
                CalculationSpecifications.FrameToGlassOffsets = offsetCache.FrameToGlassOffsets
                CalculationSpecifications.GlassToDaylightOpeningOffsets = offsetCache.GlassToDaylightOpeningOffsets
                ' Clearing the cache means each sync needs a fresh check first.
                offsetCache = Nothing
            Case "Surround Adorners"
                SyncSurroundAdorners(Me, GetParentFrame, parameters)
            Case Else
                MyBase.SyncFromAssignedDrawing(propertyName, parameters)
        End Select
    End Sub

    ''' <summary>
    ''' Returns all of the parameters for the drawing file from the drawing file and applies them to code
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function GetParametricParameters() As PKLibrary.ParametricParameterList
        ''returns all of the parameters for the drawing file from the drawing file and applies them to code
        DrawingParametersCache = MyBase.GetParametricParameters()
        ' The parameters are also kept in DrawingParametersCache for later use.
        Return DrawingParametersCache
    End Function

    ''' <summary>
    ''' This fuction generates a reference to the parent frame of this transom
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParentFrame() As PKLibrary.EdsFrameAdp
        If ParentADP Is Nothing Then Return Nothing
        ' The first transom frame whose units contain this transom wins, and each entry is
        ' cast to EdsFrameAdp. Nothing is returned when there is no parent or no match.
        For Each oFrame As EdsFrameAdp In ParentADP.TransomFrameAdps
            If oFrame.Units.Contains(Me) Then
                Return oFrame
            End If
        Next
        Return Nothing
    End Function

    Public Overrides Sub FilterAssignedQuestions()
        MyBase.FilterAssignedQuestions()
        Dim qWidth As Question = Nothing
        Dim qHeight As Question = Nothing
        ' The shoulder question is shown only for shapes with a shoulder.
        If PropertyToQuestion.TryGetValue("Eds Transom Shoulder Height", qWidth) AndAlso qWidth IsNot Nothing Then
            SetAssignedQuestionVisibility(qWidth, HasShortside)
        End If
        If PropertyToQuestion.TryGetValue("Eds Transom Height", qHeight) AndAlso qHeight IsNot Nothing Then
            Dim qCustomHeight As Question = Nothing
            If PropertyToQuestion.TryGetValue("Eds Transom Custom Height", qCustomHeight) AndAlso qCustomHeight IsNot Nothing Then
                ' The custom height and width questions are shown only while the main answer
                ' is exactly -99.
                SetAssignedQuestionVisibility(qCustomHeight, qHeight.CurrentFloatValue = CustomAnswerValue)
            End If
        End If
        If PropertyToQuestion.TryGetValue("Eds Transom Width", qWidth) AndAlso qWidth IsNot Nothing Then
            Dim qCustomWidth As Question = Nothing
            If PropertyToQuestion.TryGetValue("Eds Transom Custom Width", qCustomWidth) AndAlso qCustomWidth IsNot Nothing Then
                SetAssignedQuestionVisibility(qCustomWidth, qWidth.CurrentFloatValue = CustomAnswerValue)
            End If
        End If

    End Sub

    Private Sub SetAssignedQuestionVisibility(q As Question, visible As Boolean)
        ' Nothing happens unless the visibility actually changes, so repeated filtering adds
        ' no history.
        If q IsNot Nothing AndAlso q.Visible <> visible Then
            q.Visible = visible

            ' Add QA History entry for hiding a question that 
            ' is hidden when it shows/hides or shows/hides when it is hidden/hidding.
            ' If QA Script History can be viewed, only track actual runtime changes
            ' because the answers can be changed as needed to create proper answers and limitations.
            If AssignedWindow IsNot Nothing AndAlso AssignedWindow.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim qg As QuestionGroup = Nothing
                ' Search AssignedWindow.FindQuestion
                If AssignedWindow.FindQuestion(Nothing, q.BackendName, qg, q) IsNot Nothing Then
                    Dim auditAction = SharedLibrary.QAHistoryActions.Hide
                    If visible Then auditAction = SharedLibrary.QAHistoryActions.Show

                    SharedLibrary.AddQAScriptHistory(Nothing, qg.BackendName, q.BackendName, Nothing, auditAction, Nothing, AssignedWindow)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Get dictionary that maps question back end names to a list of Tuple(Of String,Boolean)
    ''' containing parameter name to sync in drawing and a Boolean that tells whether 
    ''' or not the integer value for the true or false from the StdVal column of the Question should 
    ''' be synced.  If False, then the paramter will be set to Boolean.TrueString or
    ''' Boolean.FalseString based on whether the Question's text answer converts to
    ''' true or false.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property QuestionNameToParamName As Dictionary(Of String, List(Of Tuple(Of String, Boolean)))
        Get
            ' The map is built once per instance, on first use.
            If alQuestionNameToParamName Is Nothing Then
                ' Initialize mapping of configurator questions to drawing parameters.
                alQuestionNameToParamName = New Dictionary(Of String, List(Of Tuple(Of String, Boolean)))
                AddFrameColorQuestionToParamName(alQuestionNameToParamName)
            End If
            Return alQuestionNameToParamName
        End Get
    End Property

    ''' <summary>
    ''' Defer to base class to sync the question with the matching backend name to
    ''' the drawing parameter with the name equal to backend name.  Then sync the questions
    ''' based on the dictionary of question name to array names of drawing parameter names
    ''' defined in the QuestionNameToParamName property.
    ''' </summary>
    ''' <param name="drawingInfo"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SyncStandardQuestionsToDrawingParams(ByRef drawingInfo As PKLibrary.DrawingInformation)
        MyBase.SyncStandardQuestionsToDrawingParams(drawingInfo)

        ' The mapped parameters are synced after the base sync has run.
        SyncQuestionsToDrawingParams(drawingInfo, QuestionNameToParamName)
    End Sub

#End Region

#Region " Structures "
    ''' <summary>
    ''' Conatins keys to store the sync values in the log.  
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure SyncKey
        ''' <summary>
        ''' These strings must match the literals used in the Select Case blocks and the
        ''' bindings, so a rename must change both.
        ''' </summary>
        Public Const Width As String = "Eds Transom Width"
        Public Const Height As String = "Eds Transom Height"
        Public Const CustomWidth As String = "Eds Transom Custom Width"
        Public Const CustomHeight As String = "Eds Transom Custom Height"
        Public Const ShoulderHeight As String = "Eds Transom Shoulder Height"
        Public Const ParentEdsSystem As String = "Parent Entry Door System"
        Public Const GlassOffsets As String = "Eds Glass Offsets"
        Public Const NominalWidth As String = "Eds Transom Nominal Width"
        Public Const NominalHeight As String = "Eds Transom Nominal Height"
        Public Const NominalWidthOffset As String = "Eds Transom Nominal Width Offset"
        Public Const NominalHeightOffset As String = "Eds Transom Nominal Height Offset"
        Public Const TransomUseNominalSize As String = "Eds Transom Use Nominal Size"
    End Structure
#End Region
End Class
