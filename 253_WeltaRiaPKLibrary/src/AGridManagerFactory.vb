''' <summary>
''' Builds a grid layout from the ADPs in ADPs that lie inside BoundingADP, and fills a supplied
''' grid manager with either one row per cell or one column per cell. SetupGridManager first
''' validates the inputs. LoadSimplifiedComponents then gathers every line and radius component of
''' the ADPs and narrows them, through a fixed chain of private filters, to dividers that run from
''' border to border, oriented and slightly lengthened. The dividers decide the orientation and cut
''' BoundingADP into regions. ADPs are grouped by the region that holds their centroid, and a region
''' with several ADPs is handed to a new factory whose grid manager becomes one cell here, so the
''' layout is built recursively. Finally the cells are sorted by start coordinate, and the row,
''' column and overall sizing methods are derived from each ADP's width and height measurement info,
''' with lock flags copied from ADPLockedStates.
''' </summary>
Public MustInherit Class AGridManagerFactory
    Implements IGridManagerFactory

    ''' <summary>
    ''' Orientation of the dividers. Horizontal stacks the cells into rows, Vertical places them
    ''' side by side in columns, and Other (a diagonal line, an arc, or a mix of orientations) makes
    ''' SetupGridManager return False.
    ''' </summary>
    Private Enum ComponentOrientationTypes
        Horizontal
        Vertical
        Other
    End Enum

    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    'Public Properties
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    Private oBoundingADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' Region that every ADP must lie inside. It is also the source the grid manager is initialised
    ''' from and the area the dividers cut into regions. IsFactoryValid and several filters return
    ''' False while it is Nothing.
    ''' </summary>
    Public Property BoundingADP() As AAdvacnedDrawingParametric Implements IGridManagerFactory.BoundingADP
        Get
            Return oBoundingADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If Not oBoundingADP Is value Then
                oBoundingADP = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Live list returned by ADPs. Callers fill it directly, as the recursive step does with
    ''' ADPs.AddRange, and IsFactoryValid requires it to hold at least one ADP.
    ''' </summary>
    Private oADPs As New List(Of AAdvacnedDrawingParametric)
    Public ReadOnly Property ADPs() As System.Collections.Generic.List(Of AAdvacnedDrawingParametric) Implements IGridManagerFactory.ADPs
        Get
            Return oADPs
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True. It is passed unchanged to each SetCellADP call and to each child factory,
    ''' so one setting applies through the whole recursion.
    ''' </summary>
    Private bResetParentADP As Boolean = True
    Public Property ResetParentADP() As Boolean Implements IGridManagerFactory.ResetParentADP
        Get
            Return bResetParentADP
        End Get
        Set(ByVal value As Boolean)
            If Not bResetParentADP = value Then
                bResetParentADP = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lock flag per ADP. A row or column Locked flag is written only for ADPs that have an entry;
    ''' the others keep whatever the grid manager holds. Child factories receive an entry-by-entry
    ''' copy rather than this dictionary.
    ''' </summary>
    Private oADPLockedStates As New Dictionary(Of AAdvacnedDrawingParametric, Boolean)
    Public ReadOnly Property ADPLockedStates() As System.Collections.Generic.IDictionary(Of AAdvacnedDrawingParametric, Boolean) Implements IGridManagerFactory.ADPLockedStates
        Get
            Return oADPLockedStates
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when a grid was built into SourceGridManager. Writes to SourceGridManager
    ''' happen only in the Horizontal and Vertical branches, and both of those end by setting True,
    ''' so on a False result the manager has not been touched. False comes from an invalid factory,
    ''' a failed simplification step, no cells, or an Other orientation.
    ''' </summary>
    Public Function SetupGridManager(ByVal SourceGridManager As AADPGridManager) As Boolean Implements IGridManagerFactory.SetupGridManager
        Dim bReturnValue As Boolean = False

        ' Passing this also guarantees BoundingADP is not Nothing for the region-building code
        ' below, which uses it without checking.
        If IsFactoryValid() Then
            Dim aryComponents As New List(Of IComponent)

            ' On success aryComponents holds only border-to-border dividers, already oriented and
            ' lengthened. An empty list still counts as success.
            If LoadSimplifiedComponents(aryComponents) Then
                ' Stays Other unless a branch below sets it. Several ADPs with no dividers
                ' therefore end with no cells and a False result.
                Dim eOrientationType As ComponentOrientationTypes = ComponentOrientationTypes.Other
                Dim aryFinalADPs As New List(Of AAdvacnedDrawingParametric)

                ' IsFactoryValid guarantees at least one ADP, so the Else branch handles exactly
                ' one.
                If ADPs.Count > 1 Then
                    '   Ok, this is a bit complicated but I'm going to try to explain it.....
                    '   We know that we are going to have to create a sub-grid reguardless of the orientation.  This is
                    '   really pointless if the bounding adp only contains one ADP.  Thus, for lists that only contain
                    '   one bounding adp, we will assume that we need to use single row / multiple column gridmanager.
                    '   If aryComponents contains at least one component, then we can examine that component for
                    '   horizontality/verticality.
                    '       If we have one component greater than 0 then explore the source components for the
                    '       orientation type (horizontal/vertical/other)
                    If aryComponents.Count > 0 Then
                        '   At this point We do not know if the contents are a single row or a single column
                        '   Loop through all associated ADPs and create hypothetical bordering components just outside
                        '   either side of each of the aryComponents components
                        '   Using these components to specify a boundary, Determine which original ADPs fall within this
                        '   boundary.
                        '   If any ADPs are found within a hypothetical boundary then they are grouped together
                        '   and a new gridmanager factory is created.  The new factory should be set to use this
                        '   hypothetical border as the factory bounding adp.  OK.  Now the factory is instructed to load
                        '   the gridmanager... Notice the recursion.
                        '   The gridmanager repeats the process above on the smaller scale until at some point it is
                        '   actually building a single row or column.

                        Dim aryADPGroupings As New List(Of AAdvacnedDrawingParametric)

                        '   Check for Horizontal Components
                        For Index As Integer = 0 To aryComponents.Count - 1
                            ' Defaults to Other, which also covers any component type besides Line
                            ' and Radius.
                            Dim eComponentOrientation As ComponentOrientationTypes = ComponentOrientationTypes.Other

                            Select Case aryComponents(Index).ComponentType
                                Case ComponentTypes.Line
                                    Dim vecComponent As VectorComponent = DirectCast(aryComponents(Index), LineComponent).GetVector

                                    ' The tolerance is 0.001 on the vector's components. A line
                                    ' from (0, 5) to (10, 5.0004) has a Y component of 0.0004 and
                                    ' counts as Horizontal. X is tested only when Y is not near
                                    ' zero.
                                    If Math.Abs(vecComponent.YComponent) < 0.001 Then
                                        eComponentOrientation = ComponentOrientationTypes.Horizontal
                                    ElseIf Math.Abs(vecComponent.XComponent) < 0.001 Then
                                        eComponentOrientation = ComponentOrientationTypes.Vertical
                                    Else
                                        eComponentOrientation = ComponentOrientationTypes.Other
                                    End If
                                Case ComponentTypes.Radius
                                    eComponentOrientation = ComponentOrientationTypes.Other
                            End Select

                            ' Only the first two dividers are compared. Index 0 sets the
                            ' orientation, index 1 either confirms it or turns it into Other, and
                            ' then the loop exits, so dividers from index 2 on are not examined
                            ' here.
                            If Index = 0 Then
                                eOrientationType = eComponentOrientation
                            Else
                                If eOrientationType <> eComponentOrientation Then
                                    eOrientationType = ComponentOrientationTypes.Other
                                End If
                                Exit For
                            End If
                        Next

                        ' For each divider, builds the two regions on either side of it. Each
                        ' region is bounded by the border, the other dividers and the divider
                        ' itself.
                        For Index As Integer = 0 To aryComponents.Count - 1
                            Dim cptComponent As IComponent = aryComponents(Index)
                            ' The reversed divider is an edge of the first region; the divider as
                            ' it stands is an edge of the second.
                            Dim cptBoundaryReverseComponent As IComponent = Nothing
                            Dim aryExcludeComponents As New List(Of IComponent)
                            Dim aryReverseExludeComponents As New List(Of IComponent)

                            Select Case cptComponent.ComponentType
                                Case ComponentTypes.Line
                                    cptBoundaryReverseComponent = DirectCast(cptComponent, LineComponent).GenerateReverseLine
                                Case ComponentTypes.Radius
                                    cptBoundaryReverseComponent = DirectCast(cptComponent, RadiusComponent).GenerateReverseLine
                            End Select

                            ' Every other divider goes as is into the first region's edges and
                            ' reversed into the second's. This mirrors how the current divider is
                            ' used reversed in the first region and as is in the second.
                            For JIndex As Integer = 0 To aryComponents.Count - 1
                                If Not Index = JIndex Then
                                    aryExcludeComponents.Add(aryComponents(JIndex))

                                    Select Case aryComponents(JIndex).ComponentType
                                        Case ComponentTypes.Line
                                            aryReverseExludeComponents.Add(DirectCast(aryComponents(JIndex), LineComponent).GenerateReverseLine)
                                        Case ComponentTypes.Radius
                                            aryReverseExludeComponents.Add(DirectCast(aryComponents(JIndex), RadiusComponent).GenerateReverseLine)
                                    End Select
                                End If
                            Next

                            ' Seed points are placed 0.1 from the divider's midpoint, one into
                            ' each side. The seed tells GetFilledObject which enclosed area to
                            ' return.
                            Dim vecFirstDirection As New VectorComponent
                            Dim vecSecondDirection As New VectorComponent

                            vecFirstDirection.Magnitude = 0.1
                            vecSecondDirection.Magnitude = 0.1

                            Select Case cptComponent.ComponentType
                                Case ComponentTypes.Line
                                    Dim vecTemp As VectorComponent = DirectCast(cptComponent, LineComponent).GetVector

                                    ' For a line, the seeds sit perpendicular to it, a quarter
                                    ' turn either way from its direction. For example, a line with
                                    ' direction 0 gets seeds at directions -π/2 and +π/2 from its
                                    ' midpoint.
                                    vecFirstDirection.Direction = vecTemp.Direction - (Math.PI / 2.0)
                                    vecSecondDirection.Direction = vecTemp.Direction + (Math.PI / 2.0)
                                Case ComponentTypes.Radius
                                    Dim vecTemp As New VectorComponent

                                    ' For an arc, the seeds lie on the radius through the arc's
                                    ' midpoint. One continues away from the center; the other, at
                                    ' direction plus π, points back toward it.
                                    vecTemp.GenerateFromStartPointEndPoint(DirectCast(cptComponent, RadiusComponent).CenterPoint, cptComponent.MidPoint)

                                    vecFirstDirection.Direction = vecTemp.Direction
                                    vecSecondDirection.Direction = vecTemp.Direction + (Math.PI / 1.0)
                            End Select

                            ' Both edge lists start with BoundingADP's components taken reversed.
                            ' They differ only in how the dividers are oriented.
                            Dim aryBoundaryComponents As New List(Of IComponent)
                            Dim aryReverseBoundaryComponents As New List(Of IComponent)

                            aryBoundaryComponents.AddRange(BoundingADP.GetReversedComponents)
                            aryBoundaryComponents.AddRange(aryExcludeComponents)
                            aryBoundaryComponents.Add(cptBoundaryReverseComponent)
                            aryReverseBoundaryComponents.AddRange(BoundingADP.GetReversedComponents)
                            aryReverseBoundaryComponents.AddRange(aryReverseExludeComponents)
                            aryReverseBoundaryComponents.Add(cptComponent)

                            Dim adpNewADP As AAdvacnedDrawingParametric = BoundingADP.GetFilledObject(aryBoundaryComponents.ToArray, vecFirstDirection.GetDestinationPoint(cptComponent.MidPoint))

                            ' GetFilledObject can return Nothing, in which case that side
                            ' contributes no region.
                            If Not adpNewADP Is Nothing Then
                                aryADPGroupings.Add(adpNewADP)
                            End If

                            adpNewADP = BoundingADP.GetFilledObject(aryReverseBoundaryComponents.ToArray, vecSecondDirection.GetDestinationPoint(cptComponent.MidPoint))

                            If Not adpNewADP Is Nothing Then
                                aryADPGroupings.Add(adpNewADP)
                            End If
                        Next

                        ' A region bounded by several dividers is found once from each of them.
                        ' Copies with the same start point are therefore dropped before ADPs are
                        ' grouped.
                        If RemoveDuplicateGroups(aryADPGroupings) Then
                            For Each cptGroup As AAdvacnedDrawingParametric In aryADPGroupings
                                Dim aryGroupADPs As New List(Of AAdvacnedDrawingParametric)

                                ' An ADP is placed by a single point: the center of mass of its
                                ' vertices from GetAllVerticies. It joins each region that
                                ' contains that point, whatever the rest of its outline does.
                                For Each adpToCheck As AAdvacnedDrawingParametric In ADPs
                                    '   Get the adp coordinates and centroid
                                    Dim pntMidPoint As PointD = SharedLibrary.MathHelpers.CalculateCenterOfMass(adpToCheck.GetAllVerticies(True, 10))

                                    If cptGroup.IsPointInside(pntMidPoint) Then
                                        aryGroupADPs.Add(adpToCheck)
                                    End If
                                Next

                                '   After evaluating all ADPs, get a count of how many are in this group
                                If aryGroupADPs.Count > 1 Then
                                    ' A region with several ADPs becomes one cell. A new factory
                                    ' bounded by the region recurses on just those ADPs, and its
                                    ' grid manager is added at this level as a single ADP. If the
                                    ' child's setup fails, that region's ADPs are left out of this
                                    ' grid.
                                    Dim gmGroupGridManager As New GenericADPGridManager
                                    Dim fcGroupFactory As New GridManagerFactory

                                    fcGroupFactory.BoundingADP = cptGroup
                                    fcGroupFactory.ADPs.AddRange(aryGroupADPs)
                                    ' The child inherits ResetParentADP and a copy of every lock
                                    ' entry, including entries for ADPs outside the group.
                                    fcGroupFactory.ResetParentADP = ResetParentADP

                                    For Each adpLocked As AAdvacnedDrawingParametric In ADPLockedStates.Keys
                                        fcGroupFactory.ADPLockedStates.Add(adpLocked, ADPLockedStates(adpLocked))
                                    Next

                                    If fcGroupFactory.SetupGridManager(gmGroupGridManager) Then
                                        aryFinalADPs.Add(gmGroupGridManager)
                                    End If
                                ElseIf aryGroupADPs.Count > 0 Then
                                    ' A region with one ADP uses that ADP directly; a region with
                                    ' none adds nothing.
                                    aryFinalADPs.Add(aryGroupADPs(0))
                                End If
                            Next
                        End If
                    End If
                Else
                    ' With a single ADP, the divider analysis is skipped and the ADP becomes a
                    ' one-row, one-column grid through the Horizontal path.
                    eOrientationType = ComponentOrientationTypes.Horizontal

                    '   Add the only ADP we have to the final list!
                    aryFinalADPs.Add(ADPs(0))
                End If

                If aryFinalADPs.Count > 0 Then
                    Select Case eOrientationType
                        Case ComponentOrientationTypes.Horizontal
                            ' Horizontal dividers stack the cells. They are ordered by ascending
                            ' StartY and given one row each in a single column.
                            If SortADPsByStartY(aryFinalADPs) Then
                                ' The grid manager is initialised from the bounding ADP before the
                                ' row and column counts and definitions are set.
                                SourceGridManager.SimpleCopyFromExisting(BoundingADP)
                                SourceGridManager.RowCount = aryFinalADPs.Count
                                SourceGridManager.ColumnCount = 1

                                ' bolFoundAbsolute starts True and is cleared by any row whose
                                ' height is not Fixed, so it ends True only if every height is
                                ' Fixed. The other three flags start False and are set by any
                                ' single match.
                                Dim bolFoundAbsolute As Boolean = True
                                Dim bolFoundProportional As Boolean = False
                                Dim bolFoundFixed As Boolean = False
                                Dim bolProportionalWidth As Boolean = False

                                For Index As Integer = 0 To aryFinalADPs.Count - 1
                                    Dim pphADPToCheck As AAdvacnedDrawingParametric = aryFinalADPs(Index)
                                    Dim imiWidthInfo As IMeasurementInfo = pphADPToCheck.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                                    Dim imiHeightInfo As IMeasurementInfo = pphADPToCheck.GetMeasurementInfo(ExtendedMeasurementTypes.Height)

                                    ' Each row's sizing follows its ADP's height method. Fixed
                                    ' becomes Absolute, Proportional becomes FixedPercentage, and
                                    ' anything else becomes Percentage. The value is the ADP's
                                    ' Height in each case.
                                    Select Case imiHeightInfo.SizingMethod
                                        Case MeasurementSizingMethods.Fixed
                                            SourceGridManager.RowDefinitions(Index).SizingMethod = ADPGridManagerRowSizingMethods.Absolute
                                            SourceGridManager.RowDefinitions(Index).Value = pphADPToCheck.Height
                                        Case MeasurementSizingMethods.Proportional
                                            SourceGridManager.RowDefinitions(Index).SizingMethod = ADPGridManagerRowSizingMethods.FixedPercentage
                                            SourceGridManager.RowDefinitions(Index).Value = pphADPToCheck.Height
                                            bolFoundAbsolute = False
                                            bolFoundProportional = True
                                        Case Else
                                            SourceGridManager.RowDefinitions(Index).SizingMethod = ADPGridManagerRowSizingMethods.Percentage
                                            SourceGridManager.RowDefinitions(Index).Value = pphADPToCheck.Height
                                            bolFoundAbsolute = False
                                    End Select

                                    ' Width methods feed only the single column's method. Fixed
                                    ' wins over Proportional when both occur.
                                    Select Case imiWidthInfo.SizingMethod
                                        Case MeasurementSizingMethods.Fixed
                                            bolFoundFixed = True
                                        Case MeasurementSizingMethods.Proportional
                                            bolProportionalWidth = True
                                    End Select

                                    If ADPLockedStates.ContainsKey(pphADPToCheck) Then
                                        SourceGridManager.RowDefinitions(Index).Locked = ADPLockedStates(pphADPToCheck)
                                    End If
                                Next

                                Dim eWidthSizingMethod As MeasurementSizingMethods
                                ' The column takes Fixed if any ADP width is Fixed, else
                                ' Proportional if any is, else Standard. For example, widths
                                ' Standard, Proportional and Fixed give Fixed and a GrowSize
                                ' column.
                                If bolFoundFixed Then
                                    eWidthSizingMethod = MeasurementSizingMethods.Fixed
                                ElseIf bolProportionalWidth Then
                                    eWidthSizingMethod = MeasurementSizingMethods.Proportional
                                Else
                                    eWidthSizingMethod = MeasurementSizingMethods.Standard
                                End If

                                SourceGridManager.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, eWidthSizingMethod, MeasurementSizingMethodReasons.None)
                                ' MeasSM2ColSM maps the measurement method to the column's own
                                ' sizing method. The column's value is the first sorted ADP's
                                ' width.
                                SourceGridManager.ColumnDefinitions(0).SizingMethod = AADPGridManager.MeasSM2ColSM(eWidthSizingMethod)
                                SourceGridManager.ColumnDefinitions(0).Value = aryFinalADPs(0).Width

                                If eWidthSizingMethod = MeasurementSizingMethods.Fixed Then
                                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
                                Else
                                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                                End If

                                Dim eHeightSizingMethod As MeasurementSizingMethods
                                ' Unlike width, the overall height is Fixed only when every row is
                                ' Fixed. Heights Fixed, Fixed and Proportional give Proportional
                                ' and KeepSize rows; heights that are all Fixed give Fixed and
                                ' GrowSize.
                                If bolFoundAbsolute Then
                                    eHeightSizingMethod = MeasurementSizingMethods.Fixed
                                ElseIf bolFoundProportional Then
                                    eHeightSizingMethod = MeasurementSizingMethods.Proportional
                                Else
                                    eHeightSizingMethod = MeasurementSizingMethods.Standard
                                End If

                                SourceGridManager.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, eHeightSizingMethod, MeasurementSizingMethodReasons.None)

                                If eHeightSizingMethod = MeasurementSizingMethods.Fixed Then
                                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                                Else
                                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                                End If

                                ' Cells are placed in sorted order, one per row. The lock is
                                ' written again after SetCellADP, so each row ends with its
                                ' ADPLockedStates value.
                                For Index As Integer = 0 To aryFinalADPs.Count - 1
                                    SourceGridManager.SetCellADP(Index, 0, aryFinalADPs(Index), ResetParentADP)

                                    If ADPLockedStates.ContainsKey(aryFinalADPs(Index)) Then
                                        SourceGridManager.RowDefinitions(Index).Locked = ADPLockedStates(aryFinalADPs(Index))
                                    End If
                                Next

                                bReturnValue = True
                            End If
                        Case ComponentOrientationTypes.Vertical
                            ' Vertical dividers put the cells side by side, ordered by ascending
                            ' StartX, one column each in a single row. The rest mirrors the
                            ' Horizontal case with width and height swapped.
                            If SortADPsByStartX(aryFinalADPs) Then
                                SourceGridManager.SimpleCopyFromExisting(BoundingADP)
                                SourceGridManager.RowCount = 1
                                SourceGridManager.ColumnCount = aryFinalADPs.Count

                                ' As in the Horizontal case, bolFoundAbsolute survives only if
                                ' every column width is Fixed.
                                Dim bolFoundAbsolute As Boolean = True
                                Dim bolFoundProportional As Boolean = False
                                Dim bolFoundFixed As Boolean = False
                                Dim bolProportionalHeight As Boolean = False

                                For Index As Integer = 0 To aryFinalADPs.Count - 1
                                    Dim pphADPToCheck As AAdvacnedDrawingParametric = aryFinalADPs(Index)
                                    Dim imiWidthInfo As IMeasurementInfo = pphADPToCheck.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                                    Dim imiHeightInfo As IMeasurementInfo = pphADPToCheck.GetMeasurementInfo(ExtendedMeasurementTypes.Height)

                                    Select Case imiWidthInfo.SizingMethod
                                        Case MeasurementSizingMethods.Fixed
                                            SourceGridManager.ColumnDefinitions(Index).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute
                                            SourceGridManager.ColumnDefinitions(Index).Value = pphADPToCheck.Width
                                        Case MeasurementSizingMethods.Proportional
                                            SourceGridManager.ColumnDefinitions(Index).SizingMethod = ADPGridManagerColumnSizingMethods.FixedPercentage
                                            SourceGridManager.ColumnDefinitions(Index).Value = pphADPToCheck.Width
                                            bolFoundAbsolute = False
                                            bolFoundProportional = True
                                        Case Else
                                            SourceGridManager.ColumnDefinitions(Index).SizingMethod = ADPGridManagerColumnSizingMethods.Percentage
                                            SourceGridManager.ColumnDefinitions(Index).Value = pphADPToCheck.Width
                                            bolFoundAbsolute = False
                                    End Select

                                    Select Case imiHeightInfo.SizingMethod
                                        Case MeasurementSizingMethods.Fixed
                                            bolFoundFixed = True
                                        Case MeasurementSizingMethods.Proportional
                                            bolProportionalHeight = True
                                    End Select

                                    If ADPLockedStates.ContainsKey(pphADPToCheck) Then
                                        SourceGridManager.ColumnDefinitions(Index).Locked = ADPLockedStates(pphADPToCheck)
                                    End If
                                Next

                                Dim eHeightSizingMethod As MeasurementSizingMethods
                                ' Row height is Fixed if any ADP height is Fixed, else
                                ' Proportional if any is, else Standard. MeasSM2RowSM maps this to
                                ' the row's method, and the value comes from the first sorted
                                ' ADP's Height.
                                If bolFoundFixed Then
                                    eHeightSizingMethod = MeasurementSizingMethods.Fixed
                                ElseIf bolProportionalHeight Then
                                    eHeightSizingMethod = MeasurementSizingMethods.Proportional
                                Else
                                    eHeightSizingMethod = MeasurementSizingMethods.Standard
                                End If

                                SourceGridManager.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, eHeightSizingMethod, MeasurementSizingMethodReasons.None)
                                SourceGridManager.RowDefinitions(0).SizingMethod = AADPGridManager.MeasSM2RowSM(eHeightSizingMethod)
                                SourceGridManager.RowDefinitions(0).Value = aryFinalADPs(0).Height

                                If eHeightSizingMethod = MeasurementSizingMethods.Fixed Then
                                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.GrowSize
                                Else
                                    SourceGridManager.RowSizingMethod = ADPGridSizingMethods.KeepSize
                                End If

                                Dim eWidthSizingMethod As MeasurementSizingMethods
                                ' The overall width is Fixed, with GrowSize columns, only when all
                                ' columns are Fixed. For example, widths Fixed and Standard give
                                ' Standard and KeepSize.
                                If bolFoundAbsolute Then
                                    eWidthSizingMethod = MeasurementSizingMethods.Fixed
                                ElseIf bolFoundProportional Then
                                    eWidthSizingMethod = MeasurementSizingMethods.Proportional
                                Else
                                    eWidthSizingMethod = MeasurementSizingMethods.Standard
                                End If

                                SourceGridManager.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, eWidthSizingMethod, MeasurementSizingMethodReasons.None)

                                If eWidthSizingMethod = MeasurementSizingMethods.Fixed Then
                                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
                                Else
                                    SourceGridManager.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                                End If

                                ' Cells go into row 0 in sorted order. Lock flags are written
                                ' again after placement, as in the Horizontal case.
                                For Index As Integer = 0 To aryFinalADPs.Count - 1
                                    SourceGridManager.SetCellADP(0, Index, aryFinalADPs(Index), ResetParentADP)

                                    If ADPLockedStates.ContainsKey(aryFinalADPs(Index)) Then
                                        SourceGridManager.ColumnDefinitions(Index).Locked = ADPLockedStates(aryFinalADPs(Index))
                                    End If
                                Next

                                bReturnValue = True
                            End If
                        Case ComponentOrientationTypes.Other
                            '   We cannot handle diagonal factories at this point and time
                            bReturnValue = False
                    End Select
                Else
                    '   Had to have a count of at least one ADP for the manager to have been created
                    bReturnValue = False
                End If
            End If
        End If

        Return bReturnValue
    End Function

    ''' <summary>
    ''' Requires at least one ADP and a bounding ADP. The start and end point of every component of
    ''' every ADP must also test inside BoundingADP; only those two points per component are tested.
    ''' </summary>
    Private Function IsFactoryValid() As Boolean
        If Not ADPs.Count > 0 Then Return False
        If BoundingADP Is Nothing Then Return False

        '   Verify that all ADPs are inside the bounding ADP
        For Each adpADP As AAdvacnedDrawingParametric In ADPs
            For Each cptComponent As IComponent In adpADP.Components
                ' Or evaluates both tests, and a single endpoint outside the bounding ADP fails
                ' the whole factory.
                If Not BoundingADP.IsPointInside(cptComponent.StartPoint) Or Not BoundingADP.IsPointInside(cptComponent.EndPoint) Then Return False
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Fills SourceComponents in place. Only Line and Radius components are kept, each added as a
    ''' newly constructed component rather than the original object. A False from any step stops the
    ''' chain.
    ''' </summary>
    Private Function LoadSimplifiedComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        Dim aryTempComponents As New List(Of IComponent)

        If LoadAllComponents(aryTempComponents) Then
            Dim cptCurrentComponent As IComponent

            For Each cptCurrentComponent In aryTempComponents
                Select Case cptCurrentComponent.ComponentType
                    Case ComponentTypes.Line
                        SourceComponents.Add(New LineComponent(DirectCast(cptCurrentComponent, LineComponent)))
                    Case ComponentTypes.Radius
                        SourceComponents.Add(New RadiusComponent(DirectCast(cptCurrentComponent, RadiusComponent)))
                End Select
            Next

            ' The order matters. The border, filter and sort steps test endpoints against the
            ' border, while lengthening moves endpoints just past it, so
            ' LengthenBisectingComponents has to stay last.
            If Not RemoveBorderComponents(SourceComponents) Then Return False
            If Not RemoveOverlappingComponents(SourceComponents) Then Return False
            If Not JoinSimilarComponents(SourceComponents) Then Return False
            If Not FilterBisectingComponents(SourceComponents) Then Return False
            If Not SortBisectingComponents(SourceComponents) Then Return False
            If Not LengthenBisectingComponents(SourceComponents) Then Return False
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Flattens the components of all ADPs in list order, including edges that ADPs share. It
    ''' cannot fail.
    ''' </summary>
    Private Function LoadAllComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        For Each adpCurrentADP As AAdvacnedDrawingParametric In ADPs
            For Each cptComponent As IComponent In adpCurrentADP.Components
                SourceComponents.Add(cptComponent)
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Drops any component whose start, end and midpoint all lie on one border component, which
    ''' removes pieces of the outer border itself. Returns False only when there is no bounding ADP.
    ''' </summary>
    Private Function RemoveBorderComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        If Not BoundingADP Is Nothing Then
            Dim aryRemoveComponents As New List(Of IComponent)

            '   Go through each component and remove all borderline components
            For Each cptComponent As IComponent In SourceComponents
                For Each cptBorderComponent As IComponent In BoundingADP.Components
                    ' All three points must lie on the same border component. A piece that turns a
                    ' corner of the border touches two components and is kept.
                    If cptBorderComponent.IsPointOnLine(cptComponent.StartPoint) AndAlso _
                       cptBorderComponent.IsPointOnLine(cptComponent.EndPoint) AndAlso _
                       cptBorderComponent.IsPointOnLine(cptComponent.MidPoint) Then
                        aryRemoveComponents.Add(cptComponent)
                        Exit For
                    End If
                Next
            Next

            '   Remove all components flagged for removal
            For Each cptComponent As IComponent In aryRemoveComponents
                SourceComponents.Remove(cptComponent)
            Next

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' A component is dropped when another component, one not yet flagged at its turn, contains its
    ''' start, end and midpoint. A short segment lying inside a longer one is removed whichever
    ''' comes first, because the longer contains it but not the reverse. Of two identical
    ''' components, the earlier one survives.
    ''' </summary>
    Private Function RemoveOverlappingComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        Dim aryRemoveComponents As New List(Of IComponent)

        '   Get all components after the current, if any completely overlapp flag the later component or the current
        '   component for removal.
        For Each cptCurrentComponent As IComponent In SourceComponents
            If Not aryRemoveComponents.Contains(cptCurrentComponent) Then
                For Each cptComparingComponent As IComponent In SourceComponents
                    If Not cptComparingComponent Is cptCurrentComponent Then
                        If cptCurrentComponent.IsPointOnLine(cptComparingComponent.StartPoint) AndAlso _
                           cptCurrentComponent.IsPointOnLine(cptComparingComponent.EndPoint) AndAlso _
                           cptCurrentComponent.IsPointOnLine(cptComparingComponent.MidPoint) Then
                            aryRemoveComponents.Add(cptComparingComponent)
                        End If
                    End If
                Next
            End If
        Next

        '   Remove all components flagged for removal
        For Each cptRemoveComponent As IComponent In aryRemoveComponents
            SourceComponents.Remove(cptRemoveComponent)
        Next

        Return True
    End Function

    ''' <summary>
    ''' The list object is cleared and refilled, so the caller keeps the same list, now holding the
    ''' simplified components.
    ''' </summary>
    Private Function JoinSimilarComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        '   The goal of this method is to take a list of components, run them through the general shape
        'parametric object to simplify them and return them to the original list.
        Dim gsPerimeter As New GeneralShapeParametric


        gsPerimeter.Components.AddRange(SourceComponents)
        gsPerimeter.SimplifyComponents()

        '   Now we need to add the simplified components back into the source component list.....

        SourceComponents.Clear()

        For Each cptSimple As IComponent In gsPerimeter.Components
            SourceComponents.Add(cptSimple)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Keeps components that touch the border at least twice. The score counts each border
    ''' component containing the start and each containing the end. A line from the left edge to the
    ''' right edge scores 2 and stays; one ending in the interior scores 1 and goes. A point on a
    ''' corner lies on two border components and counts twice.
    ''' </summary>
    Private Function FilterBisectingComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        If Not BoundingADP Is Nothing Then
            Dim aryFilteredComponents As New List(Of IComponent)

            For Each cptCurrentComponent As IComponent In SourceComponents
                Dim intBoundaryMatches As Integer = 0

                For Each cptComparingComponent As IComponent In BoundingADP.Components
                    '   We want to evaluate only the boundary and not interior components
                    If cptComparingComponent.IsPointOnLine(cptCurrentComponent.StartPoint) Then
                        intBoundaryMatches += 1
                    End If
                    If cptComparingComponent.IsPointOnLine(cptCurrentComponent.EndPoint) Then
                        intBoundaryMatches += 1
                    End If
                Next

                If intBoundaryMatches > 1 Then
                    aryFilteredComponents.Add(cptCurrentComponent)
                End If
            Next

            '   Empty the current list and then add all of the filtered components back into the
            '   list
            SourceComponents.Clear()

            For Each cptComponent As IComponent In aryFilteredComponents
                SourceComponents.Add(cptComponent)
            Next

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Orients each divider against the first border component, in BoundingADP.Components order,
    ''' that either end lies on. If only the end lies on it, the divider is reversed so it starts
    ''' there; if only the start does, the divider is left unchanged.
    ''' </summary>
    Private Function SortBisectingComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        If Not BoundingADP Is Nothing Then
            For Index As Integer = 0 To SourceComponents.Count - 1
                Dim cptBisectingComponenet As IComponent = SourceComponents(Index)

                For Each cptBoundaryComponent As IComponent In BoundingADP.Components
                    If cptBoundaryComponent.IsPointOnLine(cptBisectingComponenet.StartPoint) Then
                        If cptBoundaryComponent.IsPointOnLine(cptBisectingComponenet.EndPoint) Then
                            ' When both ends lie on the same border component, positions are
                            ' measured along it from its start: straight-line distance for a line,
                            ' sweep distance for an arc. Here dblEnd holds the divider start's
                            ' distance and dblStart the divider end's.
                            Dim dblEnd As Double = 0.0
                            Dim dblStart As Double = 0.0

                            Select Case cptBoundaryComponent.ComponentType
                                Case ComponentTypes.Line
                                    dblEnd = cptBoundaryComponent.StartPoint.DistanceTo(cptBisectingComponenet.StartPoint)
                                    dblStart = cptBoundaryComponent.StartPoint.DistanceTo(cptBisectingComponenet.EndPoint)
                                Case ComponentTypes.Radius
                                    dblEnd = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(DirectCast(cptBoundaryComponent, RadiusComponent), cptBisectingComponenet.StartPoint)
                                    dblStart = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(DirectCast(cptBoundaryComponent, RadiusComponent), cptBisectingComponenet.EndPoint)
                            End Select

                            ' The divider is reversed when its start lies further along than its
                            ' end. For a border from (0,0) to (10,0), a divider from (8,0) to
                            ' (2,0) scores 8 against 2 and is reversed to begin at (2,0).
                            If dblEnd > dblStart Then
                                Select Case cptBisectingComponenet.ComponentType
                                    Case ComponentTypes.Line
                                        SourceComponents(Index) = DirectCast(cptBisectingComponenet, LineComponent).GenerateReverseLine
                                    Case ComponentTypes.Radius
                                        SourceComponents(Index) = DirectCast(cptBisectingComponenet, RadiusComponent).GenerateReverseLine
                                End Select
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Else
                        If cptBoundaryComponent.IsPointOnLine(cptBisectingComponenet.EndPoint) Then
                            Select Case cptBisectingComponenet.ComponentType
                                Case ComponentTypes.Line
                                    SourceComponents(Index) = DirectCast(cptBisectingComponenet, LineComponent).GenerateReverseLine
                                Case ComponentTypes.Radius
                                    SourceComponents(Index) = DirectCast(cptBisectingComponenet, RadiusComponent).GenerateReverseLine
                            End Select

                            Exit For
                        End If
                    End If
                Next
            Next

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Extends each divider slightly past its ends, changing the components in place. Endpoints
    ''' that sat on the border end up just beyond it, which is why this runs after every border
    ''' test.
    ''' </summary>
    Private Function LengthenBisectingComponents(ByVal SourceComponents As IList(Of IComponent)) As Boolean
        For Each cptBisectingComponent As IComponent In SourceComponents
            Select Case cptBisectingComponent.ComponentType
                Case ComponentTypes.Line
                    Dim vecLine As VectorComponent = DirectCast(cptBisectingComponent, LineComponent).GetVector

                    ' With a magnitude of 0.1, a line from (0,0) to (10,0) becomes (-0.1,0) to
                    ' (10.1,0). The end moves forward first, then the direction is turned by π to
                    ' move the start back.
                    vecLine.Magnitude = 0.1

                    cptBisectingComponent.EndPoint = vecLine.GetDestinationPoint(cptBisectingComponent.EndPoint)
                    vecLine.Direction -= Math.PI
                    cptBisectingComponent.StartPoint = vecLine.GetDestinationPoint(cptBisectingComponent.StartPoint)
                Case ComponentTypes.Radius
                    ' For a positive sweep, the start angle decreases and the end angle increases
                    ' by 0.0001 each; for a negative sweep the signs flip, so the arc's span
                    ' widens either way.
                    If DirectCast(cptBisectingComponent, RadiusComponent).SweepAngle > 0 Then
                        DirectCast(cptBisectingComponent, RadiusComponent).StartAngle -= 0.0001
                        DirectCast(cptBisectingComponent, RadiusComponent).EndAngle += 0.0001
                    Else
                        DirectCast(cptBisectingComponent, RadiusComponent).StartAngle += 0.0001
                        DirectCast(cptBisectingComponent, RadiusComponent).EndAngle -= 0.0001
                    End If
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Two regions count as the same when StartX and StartY both differ by less than 0.001. The
    ''' first in list order is kept and later matches are removed from the caller's list.
    ''' </summary>
    Private Function RemoveDuplicateGroups(ByVal SourceGroups As IList(Of AAdvacnedDrawingParametric)) As Boolean
        Dim aryRemoveObjects As New List(Of AAdvacnedDrawingParametric)

        '   Get all components after the current, if any completely overlapp flag the later component or the current
        '   component for removal.
        For Each cptCurrentADP As AAdvacnedDrawingParametric In SourceGroups
            If Not aryRemoveObjects.Contains(cptCurrentADP) Then
                For Each cptComparingADP As AAdvacnedDrawingParametric In SourceGroups
                    If Not cptComparingADP Is cptCurrentADP Then
                        If Math.Abs(cptCurrentADP.StartX - cptComparingADP.StartX) < 0.001 AndAlso _
                           Math.Abs(cptCurrentADP.StartY - cptComparingADP.StartY) < 0.001 Then
                            aryRemoveObjects.Add(cptComparingADP)
                        End If
                    End If
                Next
            End If
        Next

        '   Remove all components flagged for removal
        For Each adpRemove As AAdvacnedDrawingParametric In aryRemoveObjects
            SourceGroups.Remove(adpRemove)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Sorts the StartX values, then matches each sorted value back to the first ADP whose StartX
    ''' is exactly equal. For example, StartX values 5, 2 and 8 give the order 2, 5, 8. The caller's
    ''' list is cleared and refilled, and the method returns True.
    ''' </summary>
    Private Function SortADPsByStartX(ByVal SourceADPs As IList(Of AAdvacnedDrawingParametric)) As Boolean
        Dim aryTempADPs As New List(Of AAdvacnedDrawingParametric)
        Dim aryTempStartX As New List(Of Double)

        '   Get all original start X values
        For Each adpADP As AAdvacnedDrawingParametric In SourceADPs
            aryTempStartX.Add(adpADP.StartX)
        Next

        aryTempStartX.Sort()

        '   Now rebuild the list based on the sorted starting coordinate values
        For Each dblStartX As Double In aryTempStartX

            For Each adpADP As AAdvacnedDrawingParametric In SourceADPs
                If adpADP.StartX = dblStartX Then
                    aryTempADPs.Add(adpADP)
                    Exit For
                End If
            Next
        Next

        '   Then put the sorting list back into the original container
        SourceADPs.Clear()
        For Each adpADP As AAdvacnedDrawingParametric In aryTempADPs
            SourceADPs.Add(adpADP)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Same procedure on StartY. It is used for the Horizontal case, where the cells form rows.
    ''' </summary>
    Private Function SortADPsByStartY(ByVal SourceADPs As IList(Of AAdvacnedDrawingParametric)) As Boolean
        Dim aryTempADPs As New List(Of AAdvacnedDrawingParametric)
        Dim aryTempStartY As New List(Of Double)

        '   Get all original start Y values
        For Each adpADP As AAdvacnedDrawingParametric In SourceADPs
            aryTempStartY.Add(adpADP.StartY)
        Next

        aryTempStartY.Sort()

        '   Now rebuild the list based on the sorted starting coordinate values
        For Each dblStartY As Double In aryTempStartY

            For Each adpADP As AAdvacnedDrawingParametric In SourceADPs
                If adpADP.StartY = dblStartY Then
                    aryTempADPs.Add(adpADP)
                    Exit For
                End If
            Next
        Next

        '   Then put the sorting list back into the original container
        SourceADPs.Clear()
        For Each adpADP As AAdvacnedDrawingParametric In aryTempADPs
            SourceADPs.Add(adpADP)
        Next

        Return True
    End Function

End Class
