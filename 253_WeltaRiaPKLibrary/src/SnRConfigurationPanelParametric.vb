' Models a stile-and-rail configuration panel that splits its own outline into a row or column of
' sub-panels separated by intermediate rails or stiles, or, when it has no sub-panels, holds a
' single assigned glass, wood or special panel. Setting PanelCount grows or trims the Panels and
' IntermediateItems arrays in step, keeping one fewer separator than sub-panels, and then rebuilds
' the assigned panel. Recalculate refits the assigned panel, places and clips every separator, and
' only then fills each sub-panel from the region bounded by this outline and its neighbouring
' separators, so separators must be current before panels are filled. Drawing, breakout, copying,
' serialization and GetChildADPs all walk these same children, and loading intermediate items
' depends on SnRConfigurationType having been read first.
Option Explicit On

Imports WeltaRia.Components
Imports WeltaRia.PKLibrary.StileAndRailPanelParametric
Imports System.Xml

Public Class SnRConfigurationPanelParametric
    Inherits AStileAndRailPanelParametric

    ''' <summary>
    ''' Starts with no sub-panels and empty child arrays. Because PanelCount is 0 and the field
    ''' default is Glass, the final regeneration builds an assigned glass panel from this panel's
    ''' offset shape.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DrawingSettings.LayerName = "Configuration Panel"
        oPanels = New SnRConfigurationPanelParametric() {}
        oIntermediateItems = New AStileAndRailPanelParametric() {}
        RegenerateAssignedPanel()
    End Sub
    ''' <summary>
    ''' Only ByRow and ByColumn are acted on below. ByRow separates sub-panels with horizontal rails
    ''' placed along Y, and ByColumn with vertical stiles placed along X. With any other value,
    ''' RegenerateConfigurationItems adds panels but no separators.
    ''' </summary>
    Public Enum SnRConfigurationTypes
        ByRow = 0
        ByColumn = 1
        ' Members the PK libraries name (appended).
        HorizontalBays = 9
        MultiBay = 10
        SnR_IntermediateRail = 11
        SnR_IntermediateStile = 12
        Standard = 13
    End Enum

    ''' <summary>
    ''' Disposes every owned child (sub-panels, separators and the assigned panel) and drops the
    ''' arrays. The parent slab is not owned, so only its reference is cleared.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        iPanelCount = 0
        If oPanels IsNot Nothing Then
            For Each iSnRPanel As SnRConfigurationPanelParametric In oPanels
                iSnRPanel.Dispose()
            Next
            oPanels = Nothing
        End If
        If oIntermediateItems IsNot Nothing Then
            For Each iSnRConfigurationPanel As AStileAndRailPanelParametric In oIntermediateItems
                iSnRConfigurationPanel.Dispose()
            Next
            oIntermediateItems = Nothing
        End If
        If oAssignedPanelParametric IsNot Nothing Then
            oAssignedPanelParametric.Dispose()
            oAssignedPanelParametric = Nothing
        End If
        oParentSlab = Nothing
    End Sub

    Public Overrides ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.ConfigurationPanel
        End Get
    End Property

    Private oSnRConfigurationType As SnRConfigurationTypes = SnRConfigurationTypes.ByRow
    ''' <summary>
    ''' Setting it does not convert separators already in IntermediateItems. Their class must match
    ''' the type, since several loops cast each item to the rail or stile class the type implies.
    ''' </summary>
    Public Property SnRConfigurationType() As SnRConfigurationTypes
        Get
            Return oSnRConfigurationType
        End Get
        Set(ByVal value As SnRConfigurationTypes)
            oSnRConfigurationType = value
            OnPropertyChanged("SnRConfigurationType")
        End Set
    End Property

    ''' <summary>
    ''' Number of sub-panels; IntermediateItems holds one fewer. The setters below keep the two in
    ''' step, while copying and loading write this field directly without regeneration.
    ''' </summary>
    Private iPanelCount As Integer = 0
    Public Property PanelCount() As Integer
        Get
            Return iPanelCount
        End Get
        Set(ByVal value As Integer)
            ' Storing the new count before regenerating lets RegenerateConfigurationItems compare
            ' it against the current array length to decide whether to add or trim.
            iPanelCount = value
            RegenerateConfigurationItems()
            OnPropertyChanged("PanelCount")
        End Set
    End Property

    ''' <summary>
    ''' Derived, not stored: with 3 panels it reports 2, and with none it reports -1. Setting it
    ''' routes through PanelCount, so the arrays are rebuilt the same way.
    ''' </summary>
    Public Property IntermediateItemCount() As Integer
        Get
            Return PanelCount - 1
        End Get
        Set(ByVal value As Integer)
            PanelCount = value + 1
        End Set
    End Property

    Private oPanels() As SnRConfigurationPanelParametric
    Public Property Panels() As SnRConfigurationPanelParametric()
        Get
            Return oPanels
        End Get
        Set(ByVal value As SnRConfigurationPanelParametric())
            ' Replaces the array without creating separators or regenerating the assigned panel.
            ' The count is taken from the new length, so the caller must supply a matching
            ' IntermediateItems array.
            oPanels = value
            iPanelCount = value.Length
            OnPropertyChanged("Panels")
        End Set
    End Property

    Private oIntermediateItems() As AStileAndRailPanelParametric
    Public Property IntermediateItems() As AStileAndRailPanelParametric()
        Get
            Return oIntermediateItems
        End Get
        Set(ByVal value As AStileAndRailPanelParametric())
            oIntermediateItems = value
            ' n separators imply n + 1 sub-panels. RegenerateConfigurationItems overrides this
            ' count by assigning Panels afterwards.
            iPanelCount = value.Length + 1
            OnPropertyChanged("IntermediateItems")
        End Set
    End Property

    ''' <summary>
    ''' Single fill used only while there are no sub-panels; RegenerateAssignedPanel rebuilds or
    ''' clears it.
    ''' </summary>
    Private oAssignedPanelParametric As AStileAndRailPanelParametric = Nothing
    Public Property AssignedPanelParametric() As AStileAndRailPanelParametric
        Get
            Return oAssignedPanelParametric
        End Get
        Set(ByVal value As AStileAndRailPanelParametric)
            oAssignedPanelParametric = value
            OnPropertyChanged("AssignedPanelParametric")
        End Set
    End Property

    Private oAssignedPanelType As SnRPanelTypes = SnRPanelTypes.Glass
    ''' <summary>
    ''' Only Wood, Glass and Special produce an assigned panel in RegenerateAssignedPanel and in the
    ''' AssignedPanelParametric loader. Complex and every other value leave none.
    ''' </summary>
    Public Enum SnRPanelTypes
        Wood
        Glass
        Special
        Complex
        ' Members the PK libraries name (appended).
        FlatPanel = 10
        Invalid = 11
        SpecialPanel = 12
        Square = 13
        StockSplitterBar = 14
    End Enum

    Public Property AssignedPanelType() As SnRPanelTypes
        Get
            Return oAssignedPanelType
        End Get
        Set(ByVal value As SnRPanelTypes)
            ' The value does not always stick: when PanelCount is at least 1,
            ' RegenerateAssignedPanel replaces it with Complex.
            oAssignedPanelType = value
            RegenerateAssignedPanel()
            OnPropertyChanged("AssignedPanelType")
        End Set
    End Property

    ''' <summary>
    ''' Read only by RecalculateIntermediateStile, where it makes stiles span and divide the
    ''' parent's bounds instead of this panel's. ParentParametric must then be set.
    ''' </summary>
    Private bRecalculateFromParent As Boolean = False
    Public Property RecalculateFromParent() As Boolean
        Get
            Return bRecalculateFromParent
        End Get
        Set(ByVal value As Boolean)
            bRecalculateFromParent = value
            OnPropertyChanged("RecalculateFromParent")
        End Set
    End Property

    ''' <summary>
    ''' Consulted first by GetParentDoorSystem. It is not disposed with this panel.
    ''' </summary>
    Private oParentSlab As StileAndRailSlab = Nothing
    Public Property ParentSlab() As StileAndRailSlab
        Get
            Return oParentSlab
        End Get
        Set(ByVal value As StileAndRailSlab)
            oParentSlab = value
            OnPropertyChanged("ParentSlab")
        End Set
    End Property

    ''' <summary>
    ''' True when any rail of a ByRow configuration is inherited from a continuous rail; ByColumn
    ''' always gives False. Each item is cast to the rail class, so ByRow items must be rails.
    ''' </summary>
    Public ReadOnly Property HasContinuousIntermediateRails() As Boolean
        Get
            If SnRConfigurationType = SnRConfigurationTypes.ByRow Then
                For Each oSnRIntermediateRail As SnRIntermediateRailParametric In IntermediateItems
                    If oSnRIntermediateRail.IsInheritedFromContinuousRail Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property

#Region "Build Configuration"
    ''' <summary>
    ''' Grows or trims the child arrays to match PanelCount. New sub-panels are rectangles parented
    ''' here, and each one after the first is preceded by a 5-unit separator of the current type, so
    ''' going from 0 to 3 panels adds separators before panels 1 and 2. Trimming removes from the
    ''' end: 3 to 1 removes two panels and two separators, and 3 to 0 removes three panels and both
    ''' separators. The assigned panel is regenerated whether or not the arrays changed.
    ''' </summary>
    Private Sub RegenerateConfigurationItems()
        If oPanels.Length <> PanelCount Then
            ' Working lists start from the current arrays, so existing children keep their
            ' identity and settings.
            Dim oPanelList As New List(Of SnRConfigurationPanelParametric)(Panels)
            Dim oIntermediateItemList As New List(Of AStileAndRailPanelParametric)(IntermediateItems)
            If oPanels.Length < PanelCount Then
                For iCount As Integer = oPanels.Length To PanelCount - 1
                    Dim oNewPanel As New SnRConfigurationPanelParametric()
                    oNewPanel.Shape = ExtendedShapes.Rectangle
                    oNewPanel.ParentParametric = Me
                    oPanelList.Add(oNewPanel)

                    ' The first panel has nothing before it to separate from, which keeps
                    ' separators one fewer than panels.
                    If iCount > 0 Then
                        Select Case SnRConfigurationType
                            Case SnRConfigurationTypes.ByRow
                                Dim oNewRail As New SnRIntermediateRailParametric()
                                oNewRail.Shape = ExtendedShapes.StandardHorizontalRect
                                oNewRail.OriginalShape = ExtendedShapes.StandardHorizontalRect
                                oNewRail.FaceDimension = 5
                                oNewRail.Height = 5
                                oNewRail.ParentParametric = Me
                                oNewRail.ParentConfigurationPanel = Me
                                oIntermediateItemList.Add(oNewRail)
                                ' The separator is announced through OnSubParametricAdded before
                                ' the panel it precedes.
                                Me.OnSubParametricAdded(Me, oNewRail)

                            Case SnRConfigurationTypes.ByColumn
                                Dim oNewStile As New SnRIntermediateStileParametric()
                                oNewStile.Shape = ExtendedShapes.StandardVerticalRect
                                oNewStile.OriginalShape = ExtendedShapes.StandardVerticalRect
                                oNewStile.FaceDimension = 5
                                oNewStile.Width = 5
                                oNewStile.ParentParametric = Me
                                oNewStile.ParentConfigurationPanel = Me
                                oNewStile.AutoCalculateShape = False
                                oIntermediateItemList.Add(oNewStile)
                                Me.OnSubParametricAdded(Me, oNewStile)
                        End Select

                    End If
                    Me.OnSubParametricAdded(Me, oNewPanel)
                Next
            ElseIf oPanels.Length > PanelCount Then
                For iCount As Integer = PanelCount To oPanels.Length - 1
                    oPanelList.RemoveAt(oPanelList.Count - 1)
                    ' Guarded because panels outnumber separators by one, so trimming to zero
                    ' would otherwise remove from an empty list.
                    If oIntermediateItemList.Count > 0 Then oIntermediateItemList.RemoveAt(oIntermediateItemList.Count - 1)
                Next
            End If
            ' Panels is assigned last. Its setter resets the count to the Panels length, which
            ' stays 0 when no sub-panel is left, where the IntermediateItems setter would give 1.
            IntermediateItems = oIntermediateItemList.ToArray()
            Panels = oPanelList.ToArray()
        End If
        RegenerateAssignedPanel()
    End Sub

    ''' <summary>
    ''' With any sub-panels present, the type is forced to Complex: the nested setter call re-enters
    ''' here and clears the assigned panel, and the outer Select then clears it again. Otherwise
    ''' Glass, Wood and Special each get a new panel shaped from this panel's outline with default
    ''' OffsetSettings, parented here and announced. Any other type leaves none.
    ''' </summary>
    Private Sub RegenerateAssignedPanel()
        If PanelCount >= 1 And AssignedPanelType <> SnRPanelTypes.Complex Then
            AssignedPanelType = SnRPanelTypes.Complex
        End If
        Select Case AssignedPanelType
            Case SnRPanelTypes.Glass
                AssignedPanelParametric = New SnRGlassPanelParametric
                AssignedPanelParametric.SimpleCopyFromExisting(GenerateOffsetShape(New OffsetSettings), True)
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)

            Case SnRPanelTypes.Wood
                AssignedPanelParametric = New SnRWoodPanelParametric
                AssignedPanelParametric.SimpleCopyFromExisting(GenerateOffsetShape(New OffsetSettings), True)
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)

            Case SnRPanelTypes.Special
                AssignedPanelParametric = New SnRSpecialPanelParametric()
                AssignedPanelParametric.SimpleCopyFromExisting(GenerateOffsetShape(New OffsetSettings), True)
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)

            Case Else
                AssignedPanelParametric = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Walks up the hierarchy: the slab answers if set; otherwise the parent is asked. The parent
    ''' is cast to a configuration panel, so a parent of another type makes CType throw. Returns
    ''' Nothing when neither is set.
    ''' </summary>
    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        If Not IsNothing(ParentSlab) Then
            Return ParentSlab.GetParentDoorSystem()
        ElseIf Not IsNothing(ParentParametric) Then
            Return CType(ParentParametric, SnRConfigurationPanelParametric).GetParentDoorSystem()
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Drawing"
#Region "Properties"
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRConfigurationPanel
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.SnRConfigurationPanel
        End Get
    End Property
#End Region

#Region "Recalculate"
    ''' <summary>
    ''' Order matters. The base outline is recalculated first, then the assigned panel, then fixed
    ''' separators are moved with this panel, then every separator is placed and clipped. Sub-panels
    ''' are filled last because RecalculatePanel bounds each one by the separators' freshly computed
    ''' components.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Skipped when the call came up from the assigned panel itself, so its shape is not
        ' regenerated over the result it just produced. Otherwise it gets this panel's outline
        ' offset by its own prefit offsets and recalculates as a child.
        If LastRecalculationSource IsNot AssignedPanelParametric AndAlso AssignedPanelParametric IsNot Nothing Then
            AssignedPanelParametric.SimpleCopyFromExisting(GenerateOffsetShape(AssignedPanelParametric.CalculationSpecifications.PanelPrefitOffsets))
            AssignedPanelParametric.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        If SnRConfigurationType = SnRConfigurationTypes.ByRow Then
            ' Uses the Y
            For Each oNewSnRIntermediateItem As AStileAndRailPanelParametric In IntermediateItems
                ' Fixed separators keep Position as an offset from this panel's start, so they
                ' move with it: Position 20 with StartY 100 gives StartY 120. Rails inherited from
                ' a continuous rail are left where they are.
                If oNewSnRIntermediateItem.FixedPosition AndAlso Not CType(oNewSnRIntermediateItem, SnRIntermediateRailParametric).IsInheritedFromContinuousRail Then
                    oNewSnRIntermediateItem.StartY = oNewSnRIntermediateItem.Position + StartY
                End If
            Next
        Else
            ' Uses the X
            For Each oNewSnRIntermediateItem As AStileAndRailPanelParametric In IntermediateItems
                If oNewSnRIntermediateItem.FixedPosition Then
                    oNewSnRIntermediateItem.StartX = oNewSnRIntermediateItem.Position + StartX
                End If
            Next
        End If
        ' Separators are recalculated in index order; floating ones measure from fixed neighbours,
        ' whose positions were set just above.
        For iCount As Integer = 0 To IntermediateItems.Length - 1
            Select Case SnRConfigurationType
                Case SnRConfigurationTypes.ByRow
                    RecalculateIntermediateRail(RecalculationSource, iCount)
                Case SnRConfigurationTypes.ByColumn
                    RecalculateIntermediateStile(RecalculationSource, iCount)
            End Select
        Next

        For iCount As Integer = 0 To Panels.Length - 1
            RecalculatePanel(RecalculationSource, iCount)
        Next

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' <summary>
    ''' Rebuilds rail A as a horizontal strip across this panel's full X range, either at its fixed
    ''' position or spaced evenly, then clipped by intersection with this panel. Rails inherited
    ''' from a continuous rail are left untouched.
    ''' </summary>
    Private Sub RecalculateIntermediateRail(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal A As Integer)
        Dim oIntermediateRail As SnRIntermediateRailParametric = CType(IntermediateItems(A), SnRIntermediateRailParametric)
        If oIntermediateRail.IsInheritedFromContinuousRail Then
            Exit Sub
        End If

        Dim oClone As New GeneralShapeParametric(oIntermediateRail)
        oClone.Shape = oIntermediateRail.OriginalShapeOrShape

        oClone.StartX = StartX
        oClone.Width = Width

        ' Floating rails are spread evenly between the nearest fixed rails below and above, or
        ' between this panel's bottom and top when none is fixed. Lower indices are treated as
        ' lying lower.
        If oIntermediateRail.FixedPosition = False Then
            Dim iBottomRef As Double = StartY
            Dim iTopRef As Double = StartY + Height

            Dim iBottomIndexRef As Integer = -1
            Dim iTopIndexRef As Integer = IntermediateItems.Length
            Dim iItemsBetweenRefs As Integer = 0
            Dim iTopOffset As Double = 0
            ' Half the face dimension of the first item is used as the inset for every rail,
            ' whichever one is being placed.
            Dim iBottomOffset As Double = IntermediateItems(0).FaceDimension / 2
            For iCount As Integer = A - 1 To 0 Step -1
                If IntermediateItems(iCount).FixedPosition = True Then
                    iBottomIndexRef = iCount
                    iBottomRef = IntermediateItems(iCount).StartY + IntermediateItems(iCount).Height
                    Exit For
                End If
            Next
            For iCount As Integer = A + 1 To IntermediateItems.Length - 1
                If IntermediateItems(iCount).FixedPosition = True Then
                    iTopIndexRef = iCount
                    iTopRef = IntermediateItems(iCount).StartY
                    Exit For
                End If
            Next

            iItemsBetweenRefs = (iTopIndexRef - (iBottomIndexRef + 1))
            ' Even spacing of rail centres: with StartY 0, Height 100, two floating rails and item
            ' 0 of face dimension 5, the span is 100 + 2.5 - (0 - 2.5) = 105, and dividing by 3
            ' gives 35.
            iTopOffset = (iTopRef + iBottomOffset - (iBottomRef - iBottomOffset)) / (iItemsBetweenRefs + 1)

            ' Continuing with rail height 5: rail 0 gets -2.5 + 35 - 2.5 = 30 and rail 1 gets -2.5
            ' + 70 - 2.5 = 65, so their centres sit at 32.5 and 67.5. Position stores this
            ' relative to StartY.
            oClone.StartY = iBottomRef - iBottomOffset + (iTopOffset * (A - iBottomIndexRef)) - (IntermediateItems(A).Height / 2)
            oIntermediateRail.Position = oClone.StartY - StartY
        End If

        oClone.Recalculate()

        Dim oIObject As AAdvacnedDrawingParametric
        ' When the strip intersects this panel, the clipped result is used; otherwise the
        ' unclipped strip is copied as it is.
        oIObject = oClone.GetIntersectionObject(Me)
        If oIObject IsNot Nothing Then
            oIntermediateRail.SimpleCopyFromExisting(oIObject)
        Else
            oIntermediateRail.SimpleCopyFromExisting(oClone)
        End If
        ' Properties are refreshed from the copied components before the rail recalculates as a
        ' child, so it works from the new geometry.
        oIntermediateRail.RecalcuatePropertiesFromComponents()
        oIntermediateRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

    End Sub

    ''' <summary>
    ''' Same placement scheme as rails, but along X. Stile A becomes a vertical strip reaching 100
    ''' units past both ends of this panel (or of the parent when RecalculateFromParent), so it
    ''' overshoots before being clipped by intersection with this panel.
    ''' </summary>
    Private Sub RecalculateIntermediateStile(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal A As Integer)
        Dim oIntermediateStile As SnRIntermediateStileParametric = CType(IntermediateItems(A), SnRIntermediateStileParametric)
        Dim oClone As New GeneralShapeParametric(oIntermediateStile)
        oClone.Shape = ExtendedShapes.StandardVerticalRect
        If RecalculateFromParent Then
            oClone.StartY = ParentParametric.StartY - 100
            oClone.Height = ParentParametric.Height + 200
        Else
            oClone.StartY = StartY - 100
            oClone.Height = Height + 200
        End If

        If IntermediateItems(A).FixedPosition = False Then

            Dim iLeftRef As Double = StartX
            Dim iRightRef As Double = StartX + Width

            Dim iLeftIndexRef As Integer = -1
            Dim iRightIndexRef As Integer = IntermediateItems.Length
            Dim iItemsBetweenRefs As Integer = 0
            Dim iRightOffset As Double = 0
            ' The inset is half the width of the first item and applies to every stile. The
            ' default references span this panel's X range unless RecalculateFromParent switches
            ' them to the parent's.
            Dim iLeftOffset As Double = IntermediateItems(0).Width / 2

            If RecalculateFromParent Then
                iLeftRef = ParentParametric.StartX
                iRightRef = ParentParametric.StartX + ParentParametric.Width
            End If

            For iCount As Integer = A - 1 To 0 Step -1
                If IntermediateItems(iCount).FixedPosition = True Then
                    iLeftIndexRef = iCount
                    iLeftRef = IntermediateItems(iCount).StartX + IntermediateItems(iCount).Width
                    Exit For
                End If
            Next
            For iCount As Integer = A + 1 To IntermediateItems.Length - 1
                If IntermediateItems(iCount).FixedPosition = True Then
                    iRightIndexRef = iCount
                    iRightRef = IntermediateItems(iCount).StartX
                    Exit For
                End If
            Next

            iItemsBetweenRefs = (iRightIndexRef - (iLeftIndexRef + 1))
            ' Same arithmetic as for rails. With X 0, Width 60 and one floating stile of width 4,
            ' the spacing is (60 + 2 - (0 - 2)) / 2 = 32 and StartX = -2 + 32 - 2 = 28, which
            ' centres the stile at 30.
            iRightOffset = (iRightRef + iLeftOffset - (iLeftRef - iLeftOffset)) / (iItemsBetweenRefs + 1)
            oClone.StartX = iLeftRef - iLeftOffset + (iRightOffset * (A - iLeftIndexRef)) - (IntermediateItems(A).Width / 2)
            ' Position is kept relative to this panel's StartX even when the references came from
            ' the parent.
            oIntermediateStile.Position = oClone.StartX - StartX
        End If

        oClone.Recalculate()

        Dim oIObject As AAdvacnedDrawingParametric
        oIObject = oClone.GetIntersectionObject(Me)

        Dim bHasPolyline As Boolean = True

        ' A truncated hip stile whose head length lies strictly between 0 and its face dimension
        ' is built as a trapezoid. Otherwise, or if either intersection below is missing, the
        ' ordinary strip path further down runs.
        If oIntermediateStile.OriginalShapeOrShape = ExtendedShapes.TruncatedHipStile AndAlso _
            oIntermediateStile.HeadLength > 0 AndAlso _
            oIntermediateStile.HeadLength < oIntermediateStile.FaceDimension Then

            'Create Isosceles trapezoid
            Dim oTapperStile As New GeneralShapeParametric(oClone)
            oTapperStile.FaceDimension = oIntermediateStile.HeadLength
            ' The narrow strip is centred on the full one: face 5 and head 3 shift it right by 1,
            ' so it covers the middle 3 units.
            oTapperStile.StartX += (oIntermediateStile.FaceDimension - oIntermediateStile.HeadLength) / 2
            oTapperStile.Recalculate()

            Dim oTapperIObj As AAdvacnedDrawingParametric = oTapperStile.GetIntersectionObject(Me)


            If oTapperIObj IsNot Nothing AndAlso oIObject IsNot Nothing Then
                ' Keeps the sill edge of the full-width intersection and the head edge of the
                ' narrow one, joined by new sloping sides. The components are then ordered
                ' clockwise before properties are rebuilt.
                oIntermediateStile.Components = CombineIntermediateComponentsForIsoscelesTrapezoid(oIObject.Components, oTapperIObj.Components)

                oIntermediateStile.SortComponentsClockwise()
                oIntermediateStile.RecalcuatePropertiesFromComponents()
                oIntermediateStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                bHasPolyline = False

            End If
        End If

        ' Ordinary path: the clipped strip if it intersects this panel, otherwise the unclipped
        ' strip.
        If bHasPolyline Then
            If oIObject IsNot Nothing Then
                oIntermediateStile.SimpleCopyFromExisting(oIObject)
            Else
                oIntermediateStile.SimpleCopyFromExisting(oClone)
            End If
            oIntermediateStile.RecalcuatePropertiesFromComponents()
            oIntermediateStile.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If
    End Sub

    ''' <summary>
    ''' Fills sub-panel A from the region enclosed by this panel's reversed outline and the
    ''' separators on either side. With 3 panels and 2 separators, panel 0 uses separator 0, panel 1
    ''' uses separators 0 and 1, and panel 2 uses separator 1. A seed point just inside the region
    ''' goes to GetFilledObject, and when nothing comes back the sub-panel keeps its previous shape.
    ''' </summary>
    Private Sub RecalculatePanel(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal A As Integer)

        Dim oBoundingComponents As New List(Of IComponent)
        oBoundingComponents.AddRange(GetReversedComponents())

        If A > 0 Then
            oBoundingComponents.AddRange(IntermediateItems(A - 1).Components)
        End If

        If A < Panels.Length - 1 Then
            oBoundingComponents.AddRange(IntermediateItems(A).Components)
        End If

        Dim Origin As PointD
        Select Case SnRConfigurationType
            Case SnRConfigurationTypes.ByRow
                If A > 0 Then
                    ' For a row, the seed starts at the top-left corner of the rail below. If that
                    ' corner lies on this panel's right edge (within 0.001), GetLeftTopPoint is
                    ' used instead, and Y is raised to at least the rail's EndY.
                    Origin = SharedLibrary.DrawingHelpers.GetTopLeftPoint(IntermediateItems(A - 1).GetAllVerticies())
                    If Math.Abs(Origin.X - EndX) < 0.001 Then
                        Origin = SharedLibrary.DrawingHelpers.GetLeftTopPoint(IntermediateItems(A - 1).GetAllVerticies())
                    End If
                    Origin.Y = Math.Max(Origin.Y, IntermediateItems(A - 1).EndY)
                Else
                    ' The first sub-panel seeds from this panel's left-bottom corner, raised to at
                    ' least the highest sill point.
                    Origin = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(GetAllVerticies())
                    Origin.Y = Math.Max(Origin.Y, GetSillComponentMaxY())
                End If

            Case SnRConfigurationTypes.ByColumn
                If A > 0 Then
                    Origin = SharedLibrary.DrawingHelpers.GetRightBottomPoint(IntermediateItems(A - 1).GetAllVerticies())
                Else
                    Origin = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(GetAllVerticies())
                End If
                Origin.Y = Math.Max(Origin.Y, GetSillComponentMaxY())
        End Select

        ' Nudging the seed by 0.01 on both axes moves it off the edges it was taken from and into
        ' the region to fill.
        Origin.X += 0.01
        Origin.Y += 0.01
        Dim oIShape As AAdvacnedDrawingParametric = Panels(A).GetFilledObject(oBoundingComponents.ToArray(), New PointD(Origin.X, Origin.Y))
        If oIShape IsNot Nothing Then
            Panels(A).SimpleCopyFromExisting(oIShape)
            Panels(A).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest Y reached by sill components, never below StartY. Line components
    ''' contribute both endpoints, radius components their bounds' Top, and other component types
    ''' are ignored. With StartY 0 and sill lines ending at Y 0 and 2, the result is 2.
    ''' </summary>
    Private Function GetSillComponentMaxY() As Double
        Dim oMaxY As Double = StartY
        For Each oComp As IComponent In Components
            Select Case oComp.ComponentLocation
                Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                    Select Case oComp.ComponentType
                        Case ComponentTypes.Radius
                            Dim oBounds As BoundsD = CType(oComp, RadiusComponent).GetBounds()
                            If oBounds.Top > oMaxY Then
                                oMaxY = oBounds.Top
                            End If
                        Case ComponentTypes.Line
                            Dim oLine As LineComponent = CType(oComp, LineComponent)
                            If oLine.StartY > oMaxY Then
                                oMaxY = oLine.StartY
                            End If
                            If oLine.EndY > oMaxY Then
                                oMaxY = oLine.EndY
                            End If
                    End Select
            End Select
        Next
        Return oMaxY
    End Function

    ''' <summary>
    ''' Builds a trapezoid from two intersections of the same stile. From the full-width one it
    ''' keeps every edge except the sides and heads, noting the left side's start and the right
    ''' side's end; from the narrow one it keeps every edge except the sides and sills, noting the
    ''' left side's end and the right side's start. Two new side lines join those point pairs,
    ''' giving a full-width sill and a head of HeadLength.
    ''' </summary>
    Private Function CombineIntermediateComponentsForIsoscelesTrapezoid(ByVal intermediateComponents As List(Of IComponent), ByVal cloneComponents As List(Of IComponent)) As List(Of IComponent)
        Dim oCombinedComponents As New List(Of IComponent)

        Dim oLeftIPoint As PointD = Nothing
        Dim oRightIPoint As PointD = Nothing

        Dim oLeftCPoint As PointD = Nothing
        Dim oRightCPoint As PointD = Nothing

        For Each oComponent As IComponent In intermediateComponents
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oLeftIPoint = oComponent.StartPoint
                Case ComponentLocations.RightSide
                    oRightIPoint = oComponent.EndPoint
                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                    ' do nothing
                Case Else
                    oCombinedComponents.Add(oComponent)
            End Select
        Next

        For Each oComponent As IComponent In cloneComponents
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oLeftCPoint = oComponent.EndPoint
                Case ComponentLocations.RightSide
                    oRightCPoint = oComponent.StartPoint
                Case ComponentLocations.Sill, ComponentLocations.LeftSill, ComponentLocations.RightSill
                    ' nothing
                Case Else
                    oCombinedComponents.Add(oComponent)
            End Select
        Next

        oCombinedComponents.Add(New LineComponent(oLeftIPoint, oLeftCPoint, ComponentLocations.LeftSide, False))
        oCombinedComponents.Add(New LineComponent(oRightCPoint, oRightIPoint, ComponentLocations.RightSide, False))
        Return oCombinedComponents
    End Function

#End Region


#Region "CompileLayers"
    ''' <summary>
    ''' Collects children's layers only when DrawChildrenParametrics is set: the assigned panel
    ''' first, then sub-panels, then separators, each only if ValidForDrawing. The result is empty
    ''' otherwise.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturnLayers As New ArrayList
        If DrawChildrenParametrics Then
            If AssignedPanelParametric IsNot Nothing Then
                If (AssignedPanelParametric.ValidForDrawing()) Then
                    oReturnLayers.AddRange(AssignedPanelParametric.DrawMeLayers(oALLayers))
                End If
            End If

            For Each oPanel As AStileAndRailPanelParametric In Panels
                If oPanel.ValidForDrawing() Then
                    oReturnLayers.AddRange(oPanel.DrawMeLayers(oALLayers))
                End If
            Next

            For Each oIntermediateItem As AStileAndRailPanelParametric In IntermediateItems
                If oIntermediateItem.ValidForDrawing() Then
                    oReturnLayers.AddRange(oIntermediateItem.DrawMeLayers(oALLayers))
                End If
            Next
        End If
        Return oReturnLayers
    End Function
#End Region

    ''' <summary>
    ''' Draws a translated copy, so this panel's own position is untouched; the copy's StartX/StartY
    ''' move to the given location and its adorners are removed. The copy's children are stacked in
    ''' a column one width plus 5 to the right, each lowered by its height plus 5 before drawing;
    ''' with width 30 at X 0 they start at X 35. X is restored before returning, while the lowered Y
    ''' is left for the caller.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList
        Dim oBreakoutLayers As New ArrayList
        Dim oNewSnR As New SnRConfigurationPanelParametric()
        oNewSnR.CopyFromExisting(Me)
        oNewSnR.Adorners.Clear()
        oNewSnR.Translate(New PointD(oNewSnR.StartX, oNewSnR.StartY), New PointD(XLocation, YLocation))
        oBreakoutLayers.AddRange(oNewSnR.DrawMeLayers(Nothing))

        XLocation += oNewSnR.Width + 5

        If Not IsNothing(oNewSnR.AssignedPanelParametric) Then
            YLocation -= oNewSnR.AssignedPanelParametric.Height + 5
            oBreakoutLayers.AddRange(oNewSnR.AssignedPanelParametric.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        Select Case SnRConfigurationType
            Case SnRConfigurationTypes.ByRow
                For Each oSnRIntermediateItem As SnRIntermediateRailParametric In oNewSnR.IntermediateItems
                    YLocation -= oSnRIntermediateItem.Height + 5
                    oBreakoutLayers.AddRange(oSnRIntermediateItem.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
                Next
            Case SnRConfigurationTypes.ByColumn
                For Each oSnRIntermediateItem As SnRIntermediateStileParametric In oNewSnR.IntermediateItems
                    YLocation -= oSnRIntermediateItem.Height + 5
                    oBreakoutLayers.AddRange(oSnRIntermediateItem.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
                Next
        End Select

        For Each oSnRPanel As SnRConfigurationPanelParametric In oNewSnR.Panels
            YLocation -= oSnRPanel.Height + 5
            oBreakoutLayers.AddRange(oSnRPanel.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        Next

        XLocation -= oNewSnR.Width + 5
        If DrawReporting Then
            oBreakoutLayers.AddRange(oNewSnR.DrawDimensionReports(ReportingSettings))
        End If

        Return oBreakoutLayers
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Scalar fields are copied straight into the backing fields, bypassing the setters, so no
    ''' regeneration or change notification happens. Sub-panels, separators and the assigned panel
    ''' are cloned, while the parent slab is shared by reference. Nothing beyond the base copy
    ''' happens when the source is not a configuration panel.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSnRSource As SnRConfigurationPanelParametric = TryCast(SourceObject, SnRConfigurationPanelParametric)
        If oSnRSource IsNot Nothing Then
            oSnRConfigurationType = oSnRSource.oSnRConfigurationType
            iPanelCount = oSnRSource.iPanelCount
            oAssignedPanelType = oSnRSource.oAssignedPanelType
            bRecalculateFromParent = oSnRSource.bRecalculateFromParent
            If Not IsNothing(oSnRSource.oPanels) Then
                Dim oPanels As New List(Of SnRConfigurationPanelParametric)
                For Each oPanel As SnRConfigurationPanelParametric In oSnRSource.oPanels
                    oPanels.Add(CType(oPanel.Clone(), SnRConfigurationPanelParametric))
                Next
                Me.oPanels = oPanels.ToArray
            Else
                Me.oPanels = Nothing
            End If
            If Not IsNothing(oSnRSource.oIntermediateItems) Then
                Dim oIntermediateItems As New List(Of AStileAndRailPanelParametric)
                For Each oIntermediateItem As AStileAndRailPanelParametric In oSnRSource.oIntermediateItems
                    oIntermediateItems.Add(CType(oIntermediateItem.Clone(), AStileAndRailPanelParametric))
                Next
                Me.oIntermediateItems = oIntermediateItems.ToArray
            Else
                Me.oIntermediateItems = Nothing
            End If
            If Not IsNothing(oSnRSource.oAssignedPanelParametric) Then
                oAssignedPanelParametric = CType(oSnRSource.oAssignedPanelParametric.Clone(), AStileAndRailPanelParametric)
            Else
                oAssignedPanelParametric = Nothing
            End If
            oParentSlab = oSnRSource.oParentSlab
        End If
    End Sub

    ''' <summary>
    ''' Returns a fresh configuration panel; its constructor already builds a default assigned glass
    ''' panel.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New SnRConfigurationPanelParametric
    End Function

    ''' <summary>
    ''' Scalar values are written only when they differ from a freshly constructed panel: enums as
    ''' integers and the flag as True or False, matching the parsers in LoadCustomSerialization.
    ''' Child arrays are written whenever present, even when empty. SnRConfigurationType precedes
    ''' IntermediateItems and AssignedPanelType precedes AssignedPanelParametric, since the loader
    ''' reads the earlier value when choosing which class to create.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        Dim oDefaultSnR As New SnRConfigurationPanelParametric()

        If oSnRConfigurationType <> oDefaultSnR.oSnRConfigurationType Then
            Writer.WriteStartElement("SnRConfigurationType")
            Writer.WriteAttributeString(SerializationAttributeValue, CInt(oSnRConfigurationType).ToString())
            Writer.WriteEndElement()
        End If

        If iPanelCount <> oDefaultSnR.iPanelCount Then
            Writer.WriteStartElement("PanelCount")
            Writer.WriteAttributeString(SerializationAttributeValue, iPanelCount.ToString())
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oPanels) Then
            Writer.WriteStartElement("Panels")
            For Each oC As SnRConfigurationPanelParametric In oPanels
                Writer.WriteRaw(oC.GetSerialization(ForStandard, ForHashCode))
            Next
            ' end the tag
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oIntermediateItems) Then
            Writer.WriteStartElement("IntermediateItems")
            ' Each item is cast to the class the configuration type implies; any other type writes
            ' an empty element.
            Select Case oSnRConfigurationType
                Case SnRConfigurationTypes.ByRow
                    For Each oI As SnRIntermediateRailParametric In oIntermediateItems

                        Writer.WriteRaw(oI.GetSerialization(ForStandard, ForHashCode))
                    Next

                Case SnRConfigurationTypes.ByColumn
                    For Each oI As SnRIntermediateStileParametric In oIntermediateItems
                        Writer.WriteRaw(oI.GetSerialization(ForStandard, ForHashCode))
                    Next
            End Select


            ' end the tag
            Writer.WriteEndElement()
        End If
        If oAssignedPanelType <> oDefaultSnR.oAssignedPanelType Then
            Writer.WriteStartElement("AssignedPanelType")
            Writer.WriteAttributeString(SerializationAttributeValue, CInt(oAssignedPanelType).ToString())
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oAssignedPanelParametric) Then
            Writer.WriteStartElement("AssignedPanelParametric")
            Writer.WriteRaw(oAssignedPanelParametric.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        If bRecalculateFromParent <> oDefaultSnR.bRecalculateFromParent Then
            Writer.WriteStartElement("RecalculateFromParent")
            Writer.WriteAttributeString(SerializationAttributeValue, bRecalculateFromParent.ToString())
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Handles one child node per call and returns the concatenated messages from loaded children.
    ''' Unknown node names go to the base class.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim ReturnString As String = ""
        ' populate properties for every non-traditional node type.  usually just call the subobject, and let it perform everything exactly like it would perform from the Top.
        Select Case SourceNode.Name
            Case "SnRConfigurationType"
                If FoundStandardValue.Length > 0 Then
                    oSnRConfigurationType = CType(Integer.Parse(FoundStandardValue), SnRConfigurationTypes)
                End If
            Case "PanelCount"
                If FoundStandardValue.Length > 0 Then
                    iPanelCount = Integer.Parse(FoundStandardValue)
                End If
            Case "Panels"
                Dim oPanels As New List(Of SnRConfigurationPanelParametric)
                For Each oChildNode As Xml.XmlNode In SourceNode.ChildNodes
                    Dim oPanel As New SnRConfigurationPanelParametric
                    oPanel.ParentParametric = Me
                    ReturnString &= oPanel.LoadSerialization(oChildNode, CheckPKUpdate)
                    oPanels.Add(oPanel)
                Next
                ' An empty element leaves the current array in place rather than replacing it with
                ' an empty one.
                If oPanels.Count > 0 Then
                    Me.oPanels = oPanels.ToArray
                End If
            Case "IntermediateItems"
                Dim oIntermediateItems As New List(Of AStileAndRailPanelParametric)
                ' Each separator's class comes from the configuration type loaded so far, which is
                ' ByRow by default, so rails are built unless ByColumn was already read.
                Select Case oSnRConfigurationType
                    Case SnRConfigurationTypes.ByRow
                        For Each oChildNode As Xml.XmlNode In SourceNode.ChildNodes
                            Dim oII As New SnRIntermediateRailParametric
                            oII.ParentParametric = Me
                            oII.ParentConfigurationPanel = Me
                            ReturnString &= oII.LoadSerialization(oChildNode, CheckPKUpdate)
                            oIntermediateItems.Add(oII)
                        Next

                    Case SnRConfigurationTypes.ByColumn
                        For Each oChildNode As Xml.XmlNode In SourceNode.ChildNodes
                            Dim oII As New SnRIntermediateStileParametric
                            oII.ParentParametric = Me
                            oII.ParentConfigurationPanel = Me
                            ReturnString &= oII.LoadSerialization(oChildNode, CheckPKUpdate)
                            oIntermediateItems.Add(oII)
                        Next
                End Select
                If oIntermediateItems.Count > 0 Then
                    Me.oIntermediateItems = oIntermediateItems.ToArray
                End If
            Case "AssignedPanelType"
                If FoundStandardValue.Length > 0 Then
                    oAssignedPanelType = CType(Integer.Parse(FoundStandardValue), SnRPanelTypes)
                    ' Rebuilding here means a loaded count of 1 or more turns the type into
                    ' Complex and clears the assigned panel. Otherwise Wood, Glass and Special get
                    ' a fresh panel that the AssignedPanelParametric element can then load into.
                    RegenerateAssignedPanel()
                End If
            Case "AssignedPanelParametric"
                ' A panel is created only if none exists, using the loaded type. Its data is read
                ' from the element's first child.
                If IsNothing(oAssignedPanelParametric) Then
                    Select Case oAssignedPanelType
                        Case SnRPanelTypes.Wood
                            oAssignedPanelParametric = New SnRWoodPanelParametric
                        Case SnRPanelTypes.Glass
                            oAssignedPanelParametric = New SnRGlassPanelParametric
                        Case SnRPanelTypes.Special
                            oAssignedPanelParametric = New SnRSpecialPanelParametric
                    End Select
                End If
                If Not IsNothing(oAssignedPanelParametric) Then
                    oAssignedPanelParametric.ParentParametric = Me
                    ReturnString &= oAssignedPanelParametric.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

                End If
            Case "RecalculateFromParent"
                If FoundStandardValue.Length > 0 Then
                    bRecalculateFromParent = Boolean.Parse(FoundStandardValue)
                End If

            Case Else
                ReturnString &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select
        Return ReturnString
    End Function

#End Region

    ''' <summary>
    ''' Lists base children first, then sub-panels, separators and the assigned panel. When
    ''' searching recursively, each child is followed by its own descendants, so the list is
    ''' depth-first.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oChildADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If Not IsNothing(oPanels) Then
            For Each oPanel As SnRConfigurationPanelParametric In oPanels
                oChildADPs.Add(oPanel)
                If SearchRecursively Then
                    oChildADPs.AddRange(oPanel.GetChildADPs(SearchRecursively))
                End If
            Next
        End If
        If Not IsNothing(oIntermediateItems) Then
            For Each oIntermediateItem As AStileAndRailPanelParametric In oIntermediateItems
                oChildADPs.Add(oIntermediateItem)
                If SearchRecursively Then
                    oChildADPs.AddRange(oIntermediateItem.GetChildADPs(SearchRecursively))
                End If
            Next
        End If

        If Not IsNothing(oAssignedPanelParametric) Then
            oChildADPs.Add(oAssignedPanelParametric)
            If SearchRecursively Then
                oChildADPs.AddRange(oAssignedPanelParametric.GetChildADPs(SearchRecursively))
            End If
        End If

        Return oChildADPs.ToArray
    End Function

End Class
