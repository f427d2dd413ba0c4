''' <summary>
''' Divides a stile-and-rail area into a row or a column of child configuration panels, separated by
''' generated intermediate rails or stiles. While the area has no children, it is filled instead by
''' one assigned glass, wood or special panel. Setting PanelCount rebuilds the Panels and
''' IntermediateItems arrays, keeping one fewer intermediate item than panels. It then re-evaluates
''' the assigned panel, which becomes Complex (no assigned panel) once any child panel exists.
''' Recalculate places the intermediate items first, spacing the unfixed ones evenly between fixed
''' neighbours, and then fits each child panel to the region those items bound. Copying, XML
''' serialization, breakout drawing and child searches all walk these same three child members.
''' </summary>
Public Class SnRConfigurationPanelParametric
    Inherits AStileAndRailPanelParametric

    Public Enum SnRConfigurationTypes
        ByRow
        ByColumn
    End Enum
    Public Enum SnRPanelTypes
        Wood
        Glass
        Special
        Complex
    End Enum

    Private oSnRConfigurationType As SnRConfigurationTypes = SnRConfigurationTypes.ByRow
    ''' <summary>
    ''' Number of child panels. The PanelCount, Panels and IntermediateItems setters keep it in step
    ''' with oPanels, and loading writes it directly.
    ''' </summary>
    Private iPanelCount As Integer = 0
    Private oPanels() As SnRConfigurationPanelParametric
    Private oIntermediateItems() As AStileAndRailPanelParametric
    ''' <summary>
    ''' The single filling panel, used while there are no child panels. It is Nothing whenever the
    ''' assigned type is Complex.
    ''' </summary>
    Private oAssignedPanelParametric As AStileAndRailPanelParametric = Nothing
    Private oAssignedPanelType As SnRPanelTypes = SnRPanelTypes.Glass

    ''' <summary>
    ''' When set, ByColumn stiles take their vertical extent and their outer spacing bounds from
    ''' ParentParametric instead of from this panel.
    ''' </summary>
    Private bRecalculateFromParent As Boolean = False
    ''' <summary>
    ''' Set on a top-level configuration panel. GetParentDoorSystem checks it before it checks
    ''' ParentParametric.
    ''' </summary>
    Private oParentSlab As StileAndRailSlab = Nothing

    Public Sub New()
        MyBase.New()
        'Set the default layer
        Me.Drawingsettings.LayerName = "Configuration Panel"

        ' Empty arrays with upper bound -1, not Nothing, so that RegenerateConfigurationItems can
        ' read Length and build lists from them on the first PanelCount change.
        ReDim oPanels(-1)
        ReDim oIntermediateItems(-1)

        ' With PanelCount 0 and the default Glass type, this builds a glass panel shaped from a
        ' default offset of this panel's outline.
        RegenerateAssignedPanel()
    End Sub
#Region "Dispose"
    ''' <summary>
    ''' Disposes every child panel, every intermediate item and the assigned panel. The parent slab
    ''' reference is only dropped, not disposed.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        iPanelCount = 0

        Dim oPanel As SnRConfigurationPanelParametric
        Dim oIntermediateItem As AStileAndRailPanelParametric
        If Not (oPanels Is Nothing) Then
            For Each oPanel In oPanels
                oPanel.Dispose()
            Next
            oPanels = Nothing
        End If
        If Not (oIntermediateItems Is Nothing) Then
            For Each oIntermediateItem In oIntermediateItems
                oIntermediateItem.Dispose()
            Next
            oIntermediateItems = Nothing
        End If
        If Not (oAssignedPanelParametric Is Nothing) Then
            oAssignedPanelParametric.Dispose()
            oAssignedPanelParametric = Nothing
        End If
        oParentSlab = Nothing


    End Sub
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
        Get
            Return AStileAndRailPanelParametric.StileAndRailPanelTypes.ConfigurationPanel
        End Get
    End Property
    Public Property SnRConfigurationType() As SnRConfigurationTypes
        Get
            Return Me.oSnRConfigurationType
        End Get
        Set(ByVal Value As SnRConfigurationTypes)
            ' Changing the type does not rebuild existing intermediate items. Recalculate,
            ' HasContinuousIntermediateRails, DrawComponentBreakout and serialization still cast
            ' those items to rails for ByRow and to stiles for ByColumn. The type is therefore
            ' expected to be set before PanelCount adds items.
            Me.oSnRConfigurationType = Value
            Me.OnPropertyChanged("SnRConfigurationType")
        End Set
    End Property
    Public Property PanelCount() As Integer
        Get
            Return Me.iPanelCount
        End Get
        Set(ByVal Value As Integer)
            ' The count is stored first because RegenerateConfigurationItems compares the array
            ' length with it, and RegenerateAssignedPanel reads it to decide whether to switch to
            ' Complex.
            Me.iPanelCount = Value
            RegenerateConfigurationItems()
            Me.OnPropertyChanged("PanelCount")
        End Set
    End Property
    Public Property IntermediateItemCount() As Integer
        Get
            ' Derived, never stored: PanelCount 3 gives 2, and PanelCount 0 gives -1. Setting 2
            ' sets PanelCount to 3, which regenerates the items.
            Return PanelCount - 1
        End Get
        Set(ByVal Value As Integer)
            PanelCount = Value + 1
        End Set
    End Property
    Public Property Panels() As SnRConfigurationPanelParametric()
        Get
            Return Me.oPanels
        End Get
        Set(ByVal Value As SnRConfigurationPanelParametric())
            ' Replaces the array as given and syncs the count to its length, with no regeneration
            ' and no parent assignment. A Nothing value throws on Length.
            Me.oPanels = Value
            iPanelCount = Value.Length
            Me.OnPropertyChanged("Panels")
        End Set
    End Property
    Public Property IntermediateItems() As AStileAndRailPanelParametric()
        Get
            Return Me.oIntermediateItems
        End Get
        Set(ByVal Value As AStileAndRailPanelParametric())
            ' Sets the count to the length plus one without regenerating, so an empty array gives
            ' PanelCount 1 until Panels is assigned after it.
            Me.oIntermediateItems = Value
            Me.iPanelCount = Value.Length + 1
            Me.OnPropertyChanged("IntermediateItems")
        End Set
    End Property
    Public Property AssignedPanelParametric() As AStileAndRailPanelParametric
        Get
            Return Me.oAssignedPanelParametric
        End Get
        Set(ByVal value As AStileAndRailPanelParametric)
            Me.oAssignedPanelParametric = value
            OnPropertyChanged("AssignedPanelParametric")
        End Set
    End Property
    Public Property AssignedPanelType() As SnRPanelTypes
        Get
            Return Me.oAssignedPanelType
        End Get
        Set(ByVal Value As SnRPanelTypes)
            Me.oAssignedPanelType = Value

            ' The assigned panel is rebuilt at once. When PanelCount is at least 1,
            ' RegenerateAssignedPanel forces the type back to Complex, so a non-Complex value
            ' cannot stay while child panels exist.
            RegenerateAssignedPanel()

            Me.OnPropertyChanged("AssignedPanelType")
        End Set
    End Property
    Public Property RecalculateFromParent() As Boolean
        Get
            Return Me.bRecalculateFromParent
        End Get
        Set(ByVal value As Boolean)
            Me.bRecalculateFromParent = value
            OnPropertyChanged("RecalculateFromParent")
        End Set
    End Property
    Public Overloads Property ParentSlab() As StileAndRailSlab
        Get
            Return Me.oParentSlab
        End Get
        Set(ByVal value As StileAndRailSlab)
            Me.oParentSlab = value
            OnPropertyChanged("ParentSlab")
        End Set
    End Property
    Public ReadOnly Property HasContinuousIntermediateRails() As Boolean
        Get
            ' Only rows can hold continuous rails, so in ByColumn the loop and its cast to rails
            ' are skipped. Returns True at the first rail inherited from a continuous rail.
            If SnRConfigurationType = SnRConfigurationTypes.ByRow Then
                Dim oIntermediateRail As SnRIntermediateRailParametric
                For Each oIntermediateRail In IntermediateItems
                    If oIntermediateRail.IsInheritedFromContinuousRail Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property
#End Region

#Region "Regeneration"
    ''' <summary>
    ''' Grows or shrinks both lists to match PanelCount, then always re-evaluates the assigned
    ''' panel. Example: going from 0 to 3 adds panels 0, 1 and 2, plus an intermediate item before
    ''' panels 1 and 2, ending with 3 panels and 2 items.
    ''' </summary>
    Private Sub RegenerateConfigurationItems()
        ' When the length already matches, nothing is added or removed, but the assigned panel is
        ' still re-evaluated below.
        If oPanels.Length <> PanelCount Then
            Dim lstPanels As New List(Of SnRConfigurationPanelParametric)(Me.Panels)
            Dim lstIntermediateItems As New List(Of AStileAndRailPanelParametric)(Me.IntermediateItems)

            Dim i As Integer 'Counter
            Dim oPanel As SnRConfigurationPanelParametric
            Dim oIntermediateRail As SnRIntermediateRailParametric
            Dim oIntermediateStile As SnRIntermediateStileParametric
            If oPanels.Length < PanelCount Then 'Add
                'Add First
                For i = oPanels.Length To PanelCount - 1

                    ' Each new child starts as a plain rectangle parented to this panel. Its real
                    ' outline comes from GetFilledObject in Recalculate.
                    oPanel = New SnRConfigurationPanelParametric
                    oPanel.Shape = ExtendedShapes.Rectangle
                    oPanel.ParentParametric = Me
                    lstPanels.Add(oPanel)

                    'Intermediate Items
                    If i > 0 Then 'There is at least one intermediate item
                        ' The item's class follows the current configuration type. The 5-unit face
                        ' is a starting size; the position is set in Recalculate.
                        Select Case SnRConfigurationType
                            Case SnRConfigurationTypes.ByRow
                                oIntermediateRail = New SnRIntermediateRailParametric
                                oIntermediateRail.Shape = ExtendedShapes.StandardHorizontalRect
                                oIntermediateRail.FaceDimension = 5
                                oIntermediateRail.Height = 5 'Just for cleanliness in the parameters windows
                                oIntermediateRail.ParentParametric = Me
                                oIntermediateRail.ParentConfigurationPanel = Me
                                lstIntermediateItems.Add(oIntermediateRail)
                                OnSubParametricAdded(Me, oIntermediateRail)
                            Case SnRConfigurationTypes.ByColumn
                                oIntermediateStile = New SnRIntermediateStileParametric
                                oIntermediateStile.Shape = ExtendedShapes.StandardVerticalRect
                                oIntermediateStile.FaceDimension = 5
                                oIntermediateStile.Width = 5 'Just for cleanliness in the parameters windows
                                oIntermediateStile.ParentParametric = Me
                                oIntermediateStile.ParentConfigurationPanel = Me
                                ' AutoCalculateShape is turned off only for stiles. Recalculate
                                ' sets their shape and vertical extent itself.
                                oIntermediateStile.AutoCalculateShape = False
                                lstIntermediateItems.Add(oIntermediateStile)
                                OnSubParametricAdded(Me, oIntermediateStile)
                        End Select
                    End If

                    OnSubParametricAdded(Me, oPanel)
                Next
            ElseIf oPanels.Length > PanelCount Then 'Remove
                ' Each step drops the last panel and, while any remain, the last intermediate
                ' item. From 3 to 1 this removes two panels and both items; from 3 to 0 it removes
                ' three panels and both items. Removed objects are only dropped from the lists,
                ' with no Dispose or notification here.
                For i = PanelCount To oPanels.Length - 1
                    lstPanels.RemoveAt(lstPanels.Count - 1)
                    If lstIntermediateItems.Count > 0 Then lstIntermediateItems.RemoveAt(lstIntermediateItems.Count - 1)
                Next
            End If
            ' IntermediateItems is assigned first and Panels second, so the final count comes from
            ' the panels, which stays 0 when no panel is left.
            IntermediateItems = lstIntermediateItems.ToArray
            Panels = lstPanels.ToArray
        End If

        RegenerateAssignedPanel()
    End Sub
    ''' <summary>
    ''' Example: with PanelCount 2 and type Glass, the type is set to Complex, and that setter
    ''' re-enters this method. Both passes then reach Case Else and leave no assigned panel. Once
    ''' the type is Complex, lowering PanelCount to 0 keeps it Complex, so no assigned panel returns
    ''' until another type is set.
    ''' </summary>
    Private Sub RegenerateAssignedPanel()
        If PanelCount >= 1 And AssignedPanelType <> SnRPanelTypes.Complex Then
            AssignedPanelType = SnRPanelTypes.Complex
        End If
        Select Case AssignedPanelType
            Case SnRPanelTypes.Glass
                AssignedPanelParametric = New SnRGlassPanelParametric
                ' The new panel takes its geometry from an offset of this panel's outline with
                ' default OffsetSettings. Recalculate later redoes this using the panel's own
                ' prefit offsets.
                DirectCast(AssignedPanelParametric, AAdvacnedDrawingParametric).CopyFromExisting(GenerateOffsetShape(New OffsetSettings))
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)
            Case SnRPanelTypes.Wood
                AssignedPanelParametric = New SnRWoodPanelParametric
                DirectCast(AssignedPanelParametric, AAdvacnedDrawingParametric).CopyFromExisting(GenerateOffsetShape(New OffsetSettings))
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)
            Case SnRPanelTypes.Special
                AssignedPanelParametric = New SnRSpecialPanelParametric
                DirectCast(AssignedPanelParametric, AAdvacnedDrawingParametric).CopyFromExisting(GenerateOffsetShape(New OffsetSettings))
                AssignedPanelParametric.ParentParametric = Me
                OnSubParametricAdded(Me, AssignedPanelParametric)
            Case Else
                AssignedPanelParametric = Nothing
        End Select
    End Sub
#End Region

    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        ' Walks upward. A panel with a ParentSlab asks the slab. Otherwise the parent must itself
        ' be a configuration panel, since DirectCast throws for any other type, and the search
        ' recurses. Returns Nothing when neither parent is set.
        If Not IsNothing(ParentSlab) Then
            Return ParentSlab.GetParentDoorSystem
        ElseIf Not IsNothing(ParentParametric) Then
            Return DirectCast(ParentParametric, SnRConfigurationPanelParametric).GetParentDoorSystem
        End If

        Return Nothing
    End Function

#Region "Drawing"
    'Recalculation
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRConfigurationPanel
        End Get
    End Property
    Public Overrides ReadOnly Property SubUnitType() As ParadigmPlus.SubUnitTypes
        Get
            Return ParadigmPlus.SubUnitTypes.ProductLine
        End Get
    End Property
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Order matters here. The base outline comes first, then the assigned panel, then the
        ' intermediate items, and only then the child panels, whose regions are bounded by the
        ' already placed intermediate items.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Skipped when this recalculation came back from the assigned panel itself, so the change
        ' is not pushed straight back into it. Also skipped when there is no assigned panel, as
        ' under Complex.
        If LastRecalculationSource IsNot oAssignedPanelParametric AndAlso Not IsNothing(oAssignedPanelParametric) Then
            AssignedPanelParametric.SimpleCopyFromExisting(GenerateOffsetShape(AssignedPanelParametric.CalculationSpecifications.PanelPrefitOffsets))
            AssignedPanelParametric.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        Dim i As Integer 'Counter
        'Intermediate Items
        For i = 0 To IntermediateItems.Length - 1
            'Determine if the object is inherited from a continuous rail
            Dim bIsContinuous As Boolean = False
            ' Continuous rails exist only in ByRow, and such items are left untouched by this
            ' loop.
            If SnRConfigurationType = SnRConfigurationTypes.ByRow AndAlso DirectCast(IntermediateItems(i), SnRIntermediateRailParametric).IsInheritedFromContinuousRail Then
                bIsContinuous = True
            End If

            If bIsContinuous = False Then
                Select Case SnRConfigurationType
                    Case SnRConfigurationTypes.ByRow
                        'Recalculate from Parent
                        IntermediateItems(i).StartX = StartX
                        ' A row rail always spans the full width of this panel; only its vertical
                        ' position is computed.
                        IntermediateItems(i).Width = Width

                        'Accomodate nonuniform intermediate rail spacing
                        If IntermediateItems(i).FixedPosition = False Then
                            ' Free rails are spread evenly between the nearest fixed rails on
                            ' either side, or between this panel's bottom and top when there are
                            ' none. Example: StartY 0, Height 100, two free rails of height 5 and
                            ' face 5. The bounds are 0 and 100, the free count is 2, and the
                            ' spacing is (102.5 + 2.5) / 3 = 35. Rail 0 gets StartY 0 - 2.5 + 35 -
                            ' 2.5 = 30 and rail 1 gets 65, so their centres sit at 32.5 and 67.5.
                            Dim dLowerBound As Double = StartY
                            Dim dUpperBound As Double = StartY + Height
                            Dim iLowerIndex As Integer = -1
                            Dim iUpperIndex As Integer = IntermediateItems.Length
                            Dim iFreeCount As Integer = 0
                            Dim dSpacing As Double = 0
                            ' Every free rail uses item 0's face dimension, not its own, for the
                            ' half-face padding.
                            Dim dHalfFace As Double = IntermediateItems(0).FaceDimension / 2
                            Dim j As Integer 'Counter

                            'Find the nearest fixed item below
                            For j = i To 0 Step -1
                                ' The search starts at i, which is itself free, so only fixed
                                ' neighbours match. A fixed rail below contributes its top edge as
                                ' the lower bound.
                                If IntermediateItems(j).FixedPosition Then
                                    iLowerIndex = j
                                    dLowerBound = IntermediateItems(j).StartY + IntermediateItems(j).Height
                                    Exit For
                                End If
                            Next
                            'Find the nearest fixed item above
                            For j = i To IntermediateItems.Length - 1
                                If IntermediateItems(j).FixedPosition Then
                                    iUpperIndex = j
                                    dUpperBound = IntermediateItems(j).StartY
                                    Exit For
                                End If
                            Next

                            ' Counts the free items between the two bounds, where index -1 and
                            ' Length stand for the panel edges. Dividing the padded span by that
                            ' count plus one gives equal gaps.
                            iFreeCount = iUpperIndex - (iLowerIndex + 1)
                            dSpacing = (dUpperBound + dHalfFace - (dLowerBound - dHalfFace)) / (iFreeCount + 1)
                            ' Puts the item's centre at dSpacing times its index distance from the
                            ' lower fixed item, measured from the padded lower bound.
                            IntermediateItems(i).StartY = dLowerBound - dHalfFace + dSpacing * (i - iLowerIndex) - IntermediateItems(i).Height / 2
                        End If
                    Case SnRConfigurationTypes.ByColumn
                        'Recalculate from Parent
                        IntermediateItems(i).Shape = ExtendedShapes.StandardVerticalRect
                        If RecalculateFromParent Then
                            ' Stiles are made 100 units longer at each end than the reference
                            ' outline. GetIntersectionObject(Me) below then supplies the shape
                            ' that is kept.
                            IntermediateItems(i).StartY = ParentParametric.StartY - 100
                            IntermediateItems(i).Height = ParentParametric.Height + 200
                        Else
                            IntermediateItems(i).StartY = StartY - 100
                            IntermediateItems(i).Height = Height + 200
                        End If

                        'Accomodate nonuniform intermediate item spacing
                        If IntermediateItems(i).FixedPosition = False Then
                            ' Applies the same even-spacing rule as rows, along X, with item 0's
                            ' width as padding. With RecalculateFromParent, the outer bounds come
                            ' from the parent instead of this panel.
                            Dim dLowerBound As Double = StartX
                            Dim dUpperBound As Double = StartX + Width
                            Dim iLowerIndex As Integer = -1
                            Dim iUpperIndex As Integer = IntermediateItems.Length
                            Dim iFreeCount As Integer = 0
                            Dim dSpacing As Double = 0
                            Dim dHalfWidth As Double = IntermediateItems(0).Width / 2
                            Dim j As Integer 'Counter

                            If RecalculateFromParent Then
                                dLowerBound = ParentParametric.StartX
                                dUpperBound = ParentParametric.StartX + ParentParametric.Width
                            End If

                            'Find the nearest fixed item to the left
                            For j = i To 0 Step -1
                                If IntermediateItems(j).FixedPosition Then
                                    iLowerIndex = j
                                    dLowerBound = IntermediateItems(j).StartX + IntermediateItems(j).Width
                                    Exit For
                                End If
                            Next
                            'Find the nearest fixed item to the right
                            For j = i To IntermediateItems.Length - 1
                                If IntermediateItems(j).FixedPosition Then
                                    iUpperIndex = j
                                    dUpperBound = IntermediateItems(j).StartX
                                    Exit For
                                End If
                            Next

                            iFreeCount = iUpperIndex - (iLowerIndex + 1)
                            dSpacing = (dUpperBound + dHalfWidth - (dLowerBound - dHalfWidth)) / (iFreeCount + 1)
                            IntermediateItems(i).StartX = dLowerBound - dHalfWidth + dSpacing * (i - iLowerIndex) - IntermediateItems(i).Width / 2
                        End If
                End Select


                'Recalculate Normally
                IntermediateItems(i).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)


                'Update any parametrics to the intersection object
                Dim oIntersectionObject As AAdvacnedDrawingParametric = IntermediateItems(i).GetIntersectionObject(Me)
                ' When an intersection with this panel exists, the item takes its geometry,
                ' rebuilds its properties from its components and recalculates again. With no
                ' intersection, the first recalculation stands.
                If Not IsNothing(oIntersectionObject) Then
                    IntermediateItems(i).SimpleCopyFromExisting(oIntersectionObject)
                    IntermediateItems(i).RecalcuatePropertiesFromComponents()

                    IntermediateItems(i).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                End If
            End If

        Next

        'Panels
        Dim iPanel As Integer 'Counter
        ' Panel k lies between intermediate items k-1 and k, which relies on IntermediateItems
        ' having one fewer entry than Panels. The first and last panels use this panel's own
        ' outline on their open side.
        For iPanel = 0 To Panels.Length - 1
            Dim ptDropPoint As PointD
            Select Case SnRConfigurationType
                Case SnRConfigurationTypes.ByRow
                    'Calculate the point point
                    Dim lstSearchItems As New List(Of IComponent)
                    ' The search boundaries are this panel's reversed components plus the
                    ' components of the intermediate items on either side of panel iPanel.
                    lstSearchItems.AddRange(GetReversedComponents)
                    If iPanel > 0 Then 'Not the first row
                        lstSearchItems.AddRange(IntermediateItems(iPanel - 1).Components)
                        ' The seed is the left-top corner of the rail below, or this panel's
                        ' left-bottom corner for the first row. It is nudged 0.001 right and 1 up
                        ' so it lies inside the area rather than on a boundary.
                        ptDropPoint = SharedLibrary.DrawingHelpers.GetLeftTopPoint(IntermediateItems(iPanel - 1).GetAllVerticies)
                    Else
                        ptDropPoint = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(GetAllVerticies)
                    End If
                    If iPanel < Panels.Length - 1 Then
                        lstSearchItems.AddRange(IntermediateItems(iPanel).Components)
                    End If

                    Dim oObject As AAdvacnedDrawingParametric = Panels(iPanel).GetFilledObject(lstSearchItems.ToArray, New PointD(ptDropPoint.X + 0.001, ptDropPoint.Y + 1))
                    ' When no filled object is found, the child keeps its previous geometry and is
                    ' not recalculated.
                    If Not IsNothing(oObject) Then
                        Panels(iPanel).SimpleCopyFromExisting(oObject)
                        Panels(iPanel).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    End If
                Case SnRConfigurationTypes.ByColumn
                    'Calculate the point point
                    Dim lstSearchItems As New List(Of IComponent)
                    lstSearchItems.AddRange(GetReversedComponents)
                    If iPanel > 0 Then 'Not the first column
                        lstSearchItems.AddRange(IntermediateItems(iPanel - 1).Components)
                        ' Columns seed from the right-bottom corner of the stile to their left,
                        ' with the same nudges applied below.
                        ptDropPoint = SharedLibrary.DrawingHelpers.GetRightBottomPoint(IntermediateItems(iPanel - 1).GetAllVerticies)
                    Else
                        ptDropPoint = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(GetAllVerticies)
                    End If
                    ptDropPoint.X += 0.001
                    ptDropPoint.Y += 1
                    If iPanel < Panels.Length - 1 Then
                        lstSearchItems.AddRange(IntermediateItems(iPanel).Components)
                    End If

                    Dim oObject As AAdvacnedDrawingParametric = Panels(iPanel).GetFilledObject(lstSearchItems.ToArray, New PointD(ptDropPoint.X, ptDropPoint.Y))
                    If Not IsNothing(oObject) Then
                        Panels(iPanel).SimpleCopyFromExisting(oObject)
                        Panels(iPanel).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                    End If
            End Select
        Next

        ' Raised only after the assigned panel, the intermediate items and the child panels have
        ' all been updated.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub
    'Drawing
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALPrimitives As New ArrayList
        ' This panel adds no primitives of its own. Children are drawn only when
        ' DrawChildrenParametrics is set, in the order assigned panel, child panels, then
        ' intermediate items; otherwise the list stays empty.
        If DrawChildrenParametrics Then
            'Draw assigned item
            If Not IsNothing(AssignedPanelParametric) AndAlso AssignedPanelParametric.ValidForDrawing Then
                oALPrimitives.AddRange(AssignedPanelParametric.DrawMeLayers(oALLayers))
            End If

            Dim oPanel As AStileAndRailPanelParametric
            For Each oPanel In Panels
                If oPanel.ValidForDrawing Then
                    oALPrimitives.AddRange(oPanel.DrawMeLayers(oALLayers))
                End If
            Next

            Dim oIntermediateItem As AStileAndRailPanelParametric
            For Each oIntermediateItem In IntermediateItems
                If oIntermediateItem.ValidForDrawing Then
                    oALPrimitives.AddRange(oIntermediateItem.DrawMeLayers(oALLayers))
                End If
            Next

        End If

        Return oALPrimitives
    End Function

    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList
        Dim oAL As New ArrayList
        ' Works on a copy, so translating to the breakout location leaves this panel where it is.
        Dim oParametric As New SnRConfigurationPanelParametric
        oParametric.CopyFromExisting(Me)

        oParametric.Translate(New PointD(oParametric.StartX, oParametric.StartY), New PointD(XLocation, YLocation))


        oAL.AddRange(oParametric.DrawMeLayers(Nothing))
        ' Sub-breakouts stack in a column one width plus 5 to the right, each moving YLocation
        ' down by its height plus 5. X is restored at the end, but YLocation stays lowered for the
        ' caller.
        XLocation += oParametric.Width + 5

        If Not IsNothing(oParametric.AssignedPanelParametric) Then
            YLocation -= (oParametric.AssignedPanelParametric.Height + 5)
            oAL.AddRange(oParametric.AssignedPanelParametric.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        End If

        ' Reads this panel's type, which CopyFromExisting also gave the copy.
        Select Case SnRConfigurationType
            Case SnRConfigurationTypes.ByRow
                Dim oIntermediateRail As SnRIntermediateRailParametric
                For Each oIntermediateRail In oParametric.IntermediateItems
                    YLocation -= (oIntermediateRail.Height + 5)
                    oAL.AddRange(oIntermediateRail.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
                Next
            Case SnRConfigurationTypes.ByColumn
                Dim oIntermediateStile As SnRIntermediateStileParametric
                For Each oIntermediateStile In oParametric.IntermediateItems
                    YLocation -= (oIntermediateStile.Height + 5)
                    oAL.AddRange(oIntermediateStile.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
                Next
        End Select


        Dim oPanel As AStileAndRailPanelParametric
        For Each oPanel In oParametric.Panels
            YLocation -= (oPanel.Height + 5)
            oAL.AddRange(oPanel.DrawComponentBreakout(XLocation, YLocation, DrawReporting, ReportingSettings))
        Next

        XLocation -= oParametric.Width + 5
        If DrawReporting Then
            oAL.AddRange(oParametric.DrawDimensionReports(ReportingSettings))
        End If

        Return oAL

    End Function

#End Region

#Region "Copy/Load/Serialize/Clone"
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SnRConfigurationPanelParametric)
        ' Makes a deep copy: child panels, intermediate items and the assigned panel are cloned,
        ' while the parent slab is shared by reference. Fields are written directly, so no setter
        ' runs and nothing regenerates.
        MyBase.CopyFromExisting(SourceObject)
        Me.oSnRConfigurationType = SourceObject.oSnRConfigurationType
        Me.iPanelCount = SourceObject.iPanelCount
        Me.oAssignedPanelType = SourceObject.oAssignedPanelType
        Me.bRecalculateFromParent = SourceObject.bRecalculateFromParent

        'Copy the panels
        If Not IsNothing(SourceObject.oPanels) Then
            Dim oPanels As New List(Of SnRConfigurationPanelParametric)
            Dim oPanel As SnRConfigurationPanelParametric
            For Each oPanel In SourceObject.oPanels
                oPanels.Add(oPanel.Clone)
            Next
            Me.oPanels = oPanels.ToArray
        Else
            Me.oPanels = Nothing
        End If

        'Copy the intermediate items
        If Not IsNothing(SourceObject.oIntermediateItems) Then
            Dim oIntermediateItems As New List(Of AStileAndRailPanelParametric)
            Dim oIntermediateItem As AStileAndRailPanelParametric
            For Each oIntermediateItem In SourceObject.oIntermediateItems
                oIntermediateItems.Add(oIntermediateItem.Clone)
            Next
            Me.oIntermediateItems = oIntermediateItems.ToArray
        Else
            Me.oIntermediateItems = Nothing
        End If

        'Copy the assigned item
        If Not IsNothing(SourceObject.oAssignedPanelParametric) Then
            Me.oAssignedPanelParametric = SourceObject.oAssignedPanelParametric.Clone
        Else
            Me.oAssignedPanelParametric = Nothing
        End If



        Me.oParentSlab = SourceObject.oParentSlab
    End Sub
    ''' <summary>
    ''' Shadows the base Clone, so callers holding this type get a full copy built through
    ''' CopyFromExisting.
    ''' </summary>
    Public Shadows Function Clone() As SnRConfigurationPanelParametric
        Dim oClone As New SnRConfigurationPanelParametric
        oClone.CopyFromExisting(Me)
        Return oClone
    End Function
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' A fresh instance supplies the defaults, so scalar values are written only when they
        ' differ from it.
        Dim oDefault As New SnRConfigurationPanelParametric

        ' The configuration type is written before IntermediateItems, because
        ' LoadCustomSerialization needs it to pick the item class.
        If oSnRConfigurationType <> oDefault.oSnRConfigurationType Then
            Writer.WriteStartElement("SnRConfigurationType")
            Writer.WriteAttributeString("Value", CType(oSnRConfigurationType, Integer).ToString)
            Writer.WriteEndElement()
        End If
        If iPanelCount <> oDefault.iPanelCount Then
            Writer.WriteStartElement("PanelCount")
            Writer.WriteAttributeString("Value", iPanelCount.ToString)
            Writer.WriteEndElement()
        End If
        ' Panels and IntermediateItems are written whenever their arrays exist, even when empty,
        ' with each child's own serialization inlined.
        If Not IsNothing(oPanels) Then
            Writer.WriteStartElement("Panels")
            Dim oPanel As SnRConfigurationPanelParametric
            For Each oPanel In oPanels
                Writer.WriteRaw(oPanel.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement()
        End If
        If Not IsNothing(oIntermediateItems) Then
            Writer.WriteStartElement("IntermediateItems")

            Select Case SnRConfigurationType
                Case SnRConfigurationTypes.ByRow
                    Dim oIntermediateRail As SnRIntermediateRailParametric
                    For Each oIntermediateRail In oIntermediateItems
                        Writer.WriteRaw(oIntermediateRail.GetSerialization(ForStandard, ForHashCode))
                    Next
                Case SnRConfigurationTypes.ByColumn
                    Dim oIntermediateStile As SnRIntermediateStileParametric
                    For Each oIntermediateStile In oIntermediateItems
                        Writer.WriteRaw(oIntermediateStile.GetSerialization(ForStandard, ForHashCode))
                    Next
            End Select

            Writer.WriteEndElement()
        End If
        If oAssignedPanelType <> oDefault.oAssignedPanelType Then
            Writer.WriteStartElement("AssignedPanelType")
            Writer.WriteAttributeString("Value", CType(oAssignedPanelType, Integer).ToString)
            Writer.WriteEndElement()
        End If

        If Not IsNothing(oAssignedPanelParametric) Then
            Writer.WriteStartElement("AssignedPanelParametric")
            Writer.WriteRaw(oAssignedPanelParametric.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If bRecalculateFromParent <> oDefault.bRecalculateFromParent Then
            Writer.WriteStartElement("RecalculateFromParent")
            Writer.WriteAttributeString("Value", bRecalculateFromParent.ToString)
            Writer.WriteEndElement()
        End If
    End Sub
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim strError As String = ""

        ' Handles one child element per call. Unknown elements go to the base class, and error
        ' text from child loads is concatenated into the result.
        Select Case SourceNode.Name
            Case "SnRConfigurationType"
                If FoundStandardValue.Length > 0 Then
                    Me.oSnRConfigurationType = CType(Integer.Parse(FoundStandardValue), SnRConfigurationTypes)
                End If

            Case "PanelCount"
                If FoundStandardValue.Length > 0 Then
                    ' Sets the count field directly, without regenerating; the arrays come from
                    ' their own elements.
                    Me.iPanelCount = Integer.Parse(FoundStandardValue)
                End If

            Case "Panels"
                Dim oAL As New List(Of SnRConfigurationPanelParametric)
                Dim oNode As Xml.XmlNode
                For Each oNode In SourceNode.ChildNodes
                    Dim oItem As New SnRConfigurationPanelParametric
                    oItem.ParentParametric = Me
                    strError &= oItem.LoadSerialization(oNode, CheckPKUpdate)
                    oAL.Add(oItem)
                Next
                ' An empty element keeps the current array, which on a fresh object is the
                ' constructor's empty one.
                If oAL.Count > 0 Then
                    oPanels = oAL.ToArray
                End If
            Case "IntermediateItems"
                Dim oAL As New List(Of AStileAndRailPanelParametric)
                Dim oNode As Xml.XmlNode
                ' Relies on SnRConfigurationType having been read first. If the type is still the
                ' default ByRow, column data would load as rails.
                Select Case oSnRConfigurationType
                    Case SnRConfigurationTypes.ByRow
                        For Each oNode In SourceNode.ChildNodes
                            Dim oItem As New SnRIntermediateRailParametric
                            oItem.ParentConfigurationPanel = Me
                            strError &= oItem.LoadSerialization(oNode, CheckPKUpdate)
                            oAL.Add(oItem)
                        Next
                    Case SnRConfigurationTypes.ByColumn
                        For Each oNode In SourceNode.ChildNodes
                            Dim oItem As New SnRIntermediateStileParametric
                            oItem.ParentConfigurationPanel = Me
                            strError &= oItem.LoadSerialization(oNode, CheckPKUpdate)
                            oAL.Add(oItem)
                        Next
                End Select
                If oAL.Count > 0 Then
                    oIntermediateItems = oAL.ToArray
                End If
            Case "AssignedPanelType"
                If FoundStandardValue.Length > 0 Then
                    oAssignedPanelType = CType(Integer.Parse(FoundStandardValue), SnRPanelTypes)
                    ' Runs with the PanelCount read earlier, so when child panels exist the type
                    ' turns Complex and the assigned panel becomes Nothing.
                    RegenerateAssignedPanel()
                End If
            Case "AssignedPanelParametric"
                ' A new object is made only when none exists. Otherwise the panel built by the
                ' constructor or by the AssignedPanelType element is reused and filled from this
                ' element's first child. Under Complex it stays Nothing and the element is
                ' ignored.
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
                    strError &= oAssignedPanelParametric.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
                End If
            Case "RecalculateFromParent"
                If FoundStandardValue.Length > 0 Then
                    bRecalculateFromParent = Boolean.Parse(FoundStandardValue)
                End If

            Case Else
                strError &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return strError
    End Function
#End Region

#Region "Search Functions"
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' Returns the base children, then the child panels, the intermediate items and the
        ' assigned panel. With SearchRecursively, each entry is followed directly by its own
        ' descendants.
        Dim lstADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Not IsNothing(oPanels) Then
            Dim oChild As SnRConfigurationPanelParametric
            For Each oChild In oPanels
                lstADPs.Add(oChild)
                If SearchRecursively Then
                    lstADPs.AddRange(oChild.GetChildADPs(SearchRecursively))
                End If
            Next
        End If
        If Not IsNothing(oIntermediateItems) Then
            Dim oChild As AStileAndRailPanelParametric
            For Each oChild In oIntermediateItems
                lstADPs.Add(oChild)
                If SearchRecursively Then
                    lstADPs.AddRange(oChild.GetChildADPs(SearchRecursively))
                End If
            Next
        End If
        If Not IsNothing(oAssignedPanelParametric) Then
            lstADPs.Add(oAssignedPanelParametric)
            If SearchRecursively Then
                lstADPs.AddRange(oAssignedPanelParametric.GetChildADPs(SearchRecursively))
            End If
        End If
        Return lstADPs.ToArray
    End Function
#End Region

End Class
