' Lays out an entry door system frame and decides how to draw it. During a from-parent
' recalculation, units and mulls are placed left to right and the frame is sized from them. The
' base recalculation, adorners, door intermediate items, the inside shape and the mull covers are
' then derived in that order. Drawing either renders the frame body plus its inside shape, or only
' the surround adorner, depending on whether the adorner registered under FrameAdornerKey is valid
' for drawing. The color, offset and version members all read that same adorner, so it must stay
' under that key.
Option Strict On
Option Explicit On
Option Infer On

Imports DorroTo.RenderControl.Primes



Public Class EdsFrameAdp
    Inherits AEdsAdp


#Region " Constants "

    ''' <summary>
    ''' Mull cover shapes are cleared and rebuilt on every RecalculateMullCovers call. DrawMeLayers
    ''' emits them even when DrawChildrenParametrics is False.
    ''' </summary>
    Private MullCovers As New List(Of AAdvacnedDrawingParametric)

    ''' <summary>
    ''' Represents the name of the only adorner on the frame
    ''' </summary>
    Private Const FrameAdornerKey As String = "FrameAdorner"

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Creates the adorner that will support the frame drawing
    ''' </summary>
    Public Sub New()
        ' Shape is assigned through the overriding setter below, so an unsupported value would
        ' throw NotImplementedException here in the constructor.
        AutoCalculateShape = False
        DrawingSettings.LayerName = "Frame"
        DrawingSettings.OverrideRegionFillColor = True
        DrawingSettings.LayerDrawOrder = 1000
        Shape = ExtendedShapes.Rectangle
        Dim frameAdorner As New EdsFrameSurroundAdorner(Me, "Frame")
        ' The surround adorner uses the same layer order as the frame, so both draw at the same
        ' depth.
        frameAdorner.DrawingSettings.LayerDrawOrder = 1000
        Adorners.Add(FrameAdornerKey, frameAdorner)
    End Sub
#End Region

#Region " Properties "

    Private ReadOnly Property FrameSideColor As Drawing.Color
        Get
            ' The DirectCast depends on the constructor having stored an EdsFrameSurroundAdorner
            ' under FrameAdornerKey.
            Dim FrameAdorner As EdsFrameSurroundAdorner = DirectCast(Adorners(FrameAdornerKey), EdsFrameSurroundAdorner)
            ' Sides take the left fill color, and SetMullDrawingSettings and
            ' RecalculateIntermediateItems apply it to vertical mulls and intermediate items.
            Return GetColor(FrameAdorner.CalculationSpecifications.SideColors.LeftFill)
        End Get
    End Property

    Private ReadOnly Property FrameHeadColor As Drawing.Color
        Get
            Dim FrameAdorner As EdsFrameSurroundAdorner = DirectCast(Adorners(FrameAdornerKey), EdsFrameSurroundAdorner)
            Return GetColor(FrameAdorner.CalculationSpecifications.SideColors.HeadFill)
        End Get
    End Property

    Friend ReadOnly Property DoorFrameOffsets As OffsetSettings
        Get
            Dim FrameAdorner As EdsFrameSurroundAdorner = DirectCast(Adorners(FrameAdornerKey), EdsFrameSurroundAdorner)
            Return FrameAdorner.CalculationSpecifications.Offsets
        End Get
    End Property


    ''' <summary>
    ''' Returns SurroundSides only when the FrameAdornerKey entry reports ValidForDrawing, and
    ''' otherwise SingleBackground. V1 and VX are never returned.
    ''' </summary>
    Public ReadOnly Property FrameDrawingVersion As FrameDrawingVersions
        Get

            For Each Adorner As KeyValuePair(Of String, AADPAdorner) In Adorners
                Select Case Adorner.Key
                    Case FrameAdornerKey
                        If Adorner.Value.ValidForDrawing Then
                            Return FrameDrawingVersions.SurroundSides
                        End If
                End Select
            Next

            'default option
            Return FrameDrawingVersions.SingleBackground

        End Get
    End Property

    Public Overrides Property Shape() As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get
        Set(ByVal value As ExtendedShapes)
            If IsShapeSupported(value) Then
                MyBase.Shape = value
            Else
                Throw New System.NotImplementedException(String.Format("Entry Door System Frame does not support the {0} shape", value))
            End If
        End Set
    End Property


    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        ' Delegates to EdsTransomAdp, so a frame accepts exactly the shapes a transom accepts.
        Return EdsTransomAdp.IsShapeSupported(SourceShape)
    End Function

    ''' <summary>
    ''' Shadows the base property with a typed view, so a parent that is not an EdsSystemAdp reads
    ''' as Nothing and the Recalculate checks treat the frame as having no parent.
    ''' </summary>
    Public Overloads Property ParentADP As EdsSystemAdp
        Get
            Return TryCast(MyBase.ParentADP, EdsSystemAdp)
        End Get
        Set(ByVal value As EdsSystemAdp)
            MyBase.ParentADP = value
        End Set
    End Property

    Private mUnits As List(Of AEdsAdp)
    Public ReadOnly Property Units As List(Of AEdsAdp)
        Get
            ' Created on first access, so callers never receive Nothing.
            If mUnits Is Nothing Then
                mUnits = New List(Of AEdsAdp)
            End If
            Return mUnits
        End Get
    End Property

    Private mMulls As List(Of AMullADP)
    Public ReadOnly Property Mulls() As List(Of AMullADP)
        Get
            If mMulls Is Nothing Then
                mMulls = New List(Of AMullADP)
            End If
            Return mMulls
        End Get
    End Property

    Private mInsideFrame As AAdvacnedDrawingParametric
    Public Property InsideOfFrame As AAdvacnedDrawingParametric
        Get
            ' The default inside shape captures this frame's Shape at first access. Recalculate
            ' later overwrites its geometry through SimpleCopyFromExisting.
            If mInsideFrame Is Nothing Then
                Dim genericShape As New GeneralShapeParametric With {.ParentADP = Me, .Shape = Me.Shape, .AutoCalculateShape = False}
                mInsideFrame = genericShape
            End If
            Return mInsideFrame
        End Get
        Set(value As AAdvacnedDrawingParametric)
            Me.mInsideFrame = value
        End Set
    End Property

    ' Do the children of the frame need to Account for using frame ?
    Friend ReadOnly Property UnitsAreTransoms As Boolean
        Get
            ' Only the first unit is tested, so an empty list gives False. RecalculateMullCovers
            ' then casts every neighbouring unit to EdsTransomAdp when this is True.
            Return TryCast(Units.FirstOrDefault, EdsTransomAdp) IsNot Nothing
        End Get
    End Property

#End Region

#Region " Methods "
    Public Overrides Sub Recalculate(ByVal RecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, ByVal LastRecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        If HistoryEnabled Then AddPkLogEntry(CreatePkLogEntry(Me.GetType().Name.ToString, RecalculationDirection.ToString, "Recalculate"))

        Select Case RecalculationDirection
            Case RecalculationDirections.FromParent
                ' Positions are pushed to the children only when coming from an EdsSystemAdp
                ' parent and at least one unit exists.
                If ParentADP IsNot Nothing AndAlso Units.Count > 0 Then
                    'Primary stack
                    Dim InsideItem As AAdvacnedDrawingParametric = Nothing
                    ' Units and mulls alternate from StartX. For example, with StartX 0, units 36
                    ' wide and a mull 2 wide: unit 0 sits at 0, mull 0 at 36, and unit 1 at 38,
                    ' ending at 74.
                    Dim PositionPointer As Double = StartX
                    Dim YPosition As Double = StartY
                    For Index As Integer = 0 To Units.Count - 1
                        InsideItem = Units(Index)
                        InsideItem.StartX = PositionPointer
                        InsideItem.StartY = YPosition
                        InsideItem.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                        'If Using transom in frame then just copy the dimesions to ensure proper gapping.
                        If UnitsAreTransoms AndAlso InsideItem.Shape <> ExtendedShapes.Rectangle Then
                            ' A non-rectangular transom passes its geometry onto the frame so the
                            ' gapping follows its outline. Width and Height are reset from the
                            ' units after the loop.
                            SimpleCopyFromExisting(InsideItem)
                        End If

                        PositionPointer = InsideItem.StartX + InsideItem.Width

                        ' Mull Index follows unit Index and is placed only if that many mulls
                        ' exist.
                        If Mulls.Count > Index Then
                            InsideItem = Mulls(Index)
                            InsideItem.StartX = PositionPointer
                            InsideItem.StartY = YPosition
                            InsideItem.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)
                            PositionPointer = InsideItem.StartX + InsideItem.Width
                            ' Passing True hides the mull when the frame draws as a single
                            ' background.
                            SetMullDrawingSettings(InsideItem, True)
                        End If


                    Next Index
                    ' Spans from the first unit's start to the last unit's end, so interior mull
                    ' widths are included. In the example above this gives 74 - 0 = 74.
                    Width = Units.Last.EndX - Units.First.StartX
                    Height = Units.First.Height
                End If

        End Select


        ' The base recalculation runs after layout so that it sees the new Width and Height.
        ' Adorners come next, because the inside shape and mull covers read the adorner's face
        ' thickness and validity.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        RecalculateAdorners()
        RecalculateIntermediateItems()

        If ParentADP IsNot Nothing Then
            Dim FrameAdorner As EdsFrameSurroundAdorner = DirectCast(Adorners(FrameAdornerKey), EdsFrameSurroundAdorner)
            ' The inside shape becomes the offset shape that GenerateOffsetShape returns for the
            ' face thickness.
            InsideOfFrame.SimpleCopyFromExisting(GenerateOffsetShape(FrameAdorner.CalculationSpecifications.FaceThickness))
            InsideOfFrame.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

            If UnitsAreTransoms Then
                InsideOfFrame.DrawParametric = False
            End If

            RecalculateMullCovers()


        End If
        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub


    Private Sub RecalculateMullCovers()
        mullCovers.Clear()
        ' Covers are built only for rectangular surround-style frames with at least one mull and
        ' fewer mulls than units, which guarantees that Units(I + 1) exists. For example, 2 units
        ' and 1 mull qualify.
        If Me.FrameDrawingVersion = EdsFrameAdp.FrameDrawingVersions.SurroundSides AndAlso Shape = ExtendedShapes.Rectangle _
            AndAlso Mulls.Count <> 0 AndAlso Mulls.Count < Units.Count Then
            For I = 0 To Mulls.Count - 1
                Dim mull = Mulls(I)
                ' The real mull is hidden and the cover is drawn in its place, copying the mull's
                ' drawing settings.
                mull.DrawParametric = False
                Dim mullcover As New GeneralShapeParametric
                mullcover.DrawingSettings.CopyFromExisting(mull.DrawingSettings)
                mullcover.Shape = ExtendedShapes.Rectangle
                mullcover.AutoCalculateShape = False
                Dim frameAdorner = DirectCast(Me.Adorners(EdsFrameAdp.FrameAdornerKey), EdsFrameSurroundAdorner)
                ' For example, a mull with StartY 0 and Height 80, a BottomOffset of 2 and a
                ' HeightOffset of 4 gives a cover with StartY 2 and Height 76.
                mullcover.StartY = mull.StartY + frameAdorner.CalculationSpecifications.FaceThickness.BottomOffset
                mullcover.Height = mull.Height - frameAdorner.CalculationSpecifications.FaceThickness.HeightOffset
                mullcover.StartX = mull.StartX

                mullcover.Width = mull.Width

                If UnitsAreTransoms Then
                    Dim leftUnit = DirectCast(Units(i), EdsTransomAdp)
                    Dim rightUnit = DirectCast(Units(i + 1), EdsTransomAdp)
                    ' With transoms, the cover widens by the neighbouring glass-to-daylight
                    ' offsets. A mull at StartX 36 with Width 2, a left unit right offset of 0.5
                    ' and a right unit left offset of 0.75 gives StartX 35.5 and Width 3.25.
                    mullcover.StartX = mull.StartX - leftUnit.CalculationSpecifications.GlassToDaylightOpeningOffsets.RightSideOffset
                    mullcover.Width = mull.Width + leftUnit.CalculationSpecifications.GlassToDaylightOpeningOffsets.RightSideOffset + rightUnit.CalculationSpecifications.GlassToDaylightOpeningOffsets.LeftSideOffset
                End If
                mullcover.Recalculate()
                mullCovers.Add(mullcover)
            Next

        End If
    End Sub
    Friend Sub SetMullDrawingSettings(mull As AAdvacnedDrawingParametric, mullWithinFrame As Boolean)

        ' Visibility is reset first so that a mull hidden by an earlier call can show again.
        mull.DrawParametric = True

        If mullWithinFrame AndAlso Me.FrameDrawingVersion = EdsFrameAdp.FrameDrawingVersions.SingleBackground Then mull.DrawParametric = False
        ' Horizontal mulls take the head color, and all others take the side color.
        If mull.AssignedMull IsNot Nothing AndAlso mull.AssignedMull.MullOrientation = WeltaRia.MullOrientations.Horizantal Then
            mull.DrawingSettings.RegionFillColor = FrameHeadColor
        Else
            mull.DrawingSettings.RegionFillColor = FrameSideColor
        End If
        ' An empty color switches the override off and falls back to a SOLID fill, while any set
        ' color uses CUSTOM.
        mull.DrawingSettings.OverrideRegionFillColor = Not (mull.DrawingSettings.RegionFillColor.IsEmpty)
        If mull.DrawingSettings.OverrideRegionFillColor Then
            mull.FillStyle = PrimeFill.CUSTOM
        Else
            mull.FillStyle = PrimeFill.SOLID
        End If
    End Sub

    Private Sub RecalculateIntermediateItems()
        For Each II In GetIntermediateItems()
            ' Intermediate items span the frame height less the door frame offsets. They are drawn
            ' only in surround mode and take the frame's layer and side color.
            II.StartY = StartY + DoorFrameOffsets.BottomOffset
            II.Height = Height - DoorFrameOffsets.HeightOffset
            II.Recalculate(Me, Nothing, RecalculationDirections.FromParent)
            II.DrawParametric = (Me.FrameDrawingVersion = FrameDrawingVersions.SurroundSides)
            II.DrawingSettings.LayerName = DrawingSettings.LayerName
            II.DrawingSettings.LayerDrawOrder = DrawingSettings.LayerDrawOrder
            II.DrawingSettings.RegionFillColor = FrameSideColor
            II.DrawingSettings.OverrideRegionFillColor = Not (II.DrawingSettings.RegionFillColor.IsEmpty)
        Next
    End Sub
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        ' The choice is recomputed on each draw. A single background draws the frame body and
        ' inside shape, while surround mode draws only the adorners.
        DrawParametric = True
        If Me.FrameDrawingVersion = FrameDrawingVersions.SurroundSides Then
            DrawParametric = False
        End If


        DrawingSettings.RegionFillColor = FrameSideColor


        Dim oResults As New ArrayList
        If DrawParametric Then
            oResults.AddRange(MyBase.DrawMeLayers(oALLayers))

            ' The inside shape copies the frame's drawing settings on every draw, so it shares the
            ' side fill set above.
            InsideOfFrame.DrawingSettings.CopyFromExisting(DrawingSettings)
            oResults.AddRange(InsideOfFrame.DrawMeLayers(oALLayers))
        Else
            oResults.AddRange(DrawAdorners())
        End If


        ' Units and mulls are appended after the frame, and covers and intermediate items are
        ' appended last, regardless of DrawChildrenParametrics.
        If DrawChildrenParametrics Then
            For Each adp In Units
                oResults.AddRange(adp.DrawMeLayers(oALLayers))
            Next
            For Each adp In Mulls
                oResults.AddRange(adp.DrawMeLayers(oALLayers))
            Next
        End If
        For Each adp In MullCovers
            oResults.AddRange(adp.DrawMeLayers(oALLayers))
        Next

        For Each item In GetIntermediateItems()
            oResults.AddRange(item.DrawMeLayers(oALLayers))
        Next

        Return oResults
    End Function

    Protected Overrides Function GetClonedInstance() As WeltaRia.PKLibrary.AAdvacnedDrawingParametric
        ' Returns a bare frame, and CopyFromExisting then fills in its state.
        Return New EdsFrameAdp
    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As WeltaRia.PKLibrary.AAdvacnedDrawingParametric)

        MyBase.CopyFromExisting(SourceObject)

        Dim sourceCopy = TryCast(SourceObject, EdsFrameAdp)
        If sourceCopy IsNot Nothing Then
            If sourceCopy.InsideOfFrame IsNot Nothing Then
                ' The inside shape is cloned rather than shared and is reparented to this frame.
                Me.InsideOfFrame = sourceCopy.InsideOfFrame.Clone
                Me.InsideOfFrame.ParentADP = Me
            Else
                Me.InsideOfFrame = Nothing
            End If
        End If
    End Sub

    Public Overrides Function GetChildADPs(searchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' The order is base children, then the inside shape, units and mulls, with each child
        ' followed by its descendants when searching recursively. Reading InsideOfFrame creates it
        ' if it is absent.
        Dim list As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(searchRecursively))
        If InsideOfFrame IsNot Nothing Then
            list.Add(InsideOfFrame)
            If searchRecursively Then list.AddRange(InsideOfFrame.GetChildADPs(searchRecursively))
        End If

        For Each unit In Units
            list.Add(unit)
            If searchRecursively Then list.AddRange(unit.GetChildADPs(searchRecursively))
        Next
        For Each mull In Mulls
            list.Add(mull)
            If searchRecursively Then list.AddRange(mull.GetChildADPs(searchRecursively))
        Next
        Return list.ToArray
    End Function

    ''' <summary>
    ''' Creates offsets based on the unit location within the frame and the start or end of the frame
    ''' </summary>
    Public Function FrameModifiedOffsets(unitAdp As AEdsAdp, offsets As OffsetSettings) As OffsetSettings
        ' The result is a clone, so the caller's offsets stay untouched.
        Dim newOffsets As OffsetSettings = offsets.Clone
        Dim firstUnit = Units.FirstOrDefault
        Dim lastUnit = Units.LastOrDefault

        ' With several units, the interior sides lose their offsets by reference comparison. Of 3
        ' units, the first keeps only its left offset, the middle keeps neither, and the last
        ' keeps only its right. A single unit or an empty list keeps both.
        If firstUnit IsNot Nothing AndAlso lastUnit IsNot Nothing AndAlso firstUnit IsNot lastUnit Then
            If unitAdp IsNot firstUnit Then
                newOffsets.LeftSideOffset = 0
            End If
            If unitAdp IsNot lastUnit Then
                newOffsets.RightSideOffset = 0
            End If
        End If
        Return newOffsets
    End Function

    Private Function GetIntermediateItems() As IEnumerable(Of EdsIntermediateItem)
        ' Only door units contribute, and their item lists are flattened. The query is
        ' re-evaluated on each enumeration.
        Return Units.OfType(Of EdsDoorAdp)().SelectMany(Function(door) door.IntermediateItems)
    End Function


#End Region

#Region "Subs"

    Public Enum FrameDrawingVersions As Integer
        ''' <summary>
        ''' Indicates that the frame will be an uninterrupted rectangular shape on the back
        ''' </summary>
        ''' <remarks>Overriding the ADP shape will have no effect</remarks>
        SingleBackground = 0
        ''' <summary>
        ''' Indicates that the frame will be four panels which are configurable in regard to shape and offsets
        ''' </summary>
        SurroundSides = 1
        ' Members the PK libraries name (appended).
        V1 = 6
        VX = 7
    End Enum
#End Region

End Class
