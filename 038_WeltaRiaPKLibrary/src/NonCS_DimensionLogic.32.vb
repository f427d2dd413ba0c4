' Moves data between window objects and their ADP objects across a window group's tree of
' windowsets, windows, subunits and mulls. SyncAllADPs walks the tree through
' SyncAllADPsForWindowset and the recursive SyncWindowADPs. It calls SyncFromAssigned on each
' synced ADP and collects those where the call returns True. UpdateADPsForRegeneratedMulls
' rebuilds each mull's ADP, splitting it into segments along the windowsets it runs past. It then
' recomputes filled shapes for mulls that belong to no windowset and ends with
' SyncADPConfiguration. The HandleChildADPs overloads recurse from group to windowset to window to
' subunit; the other members copy dimensions and shapes between a window and its ADP or are
' overridable hooks.
Imports ZALDETIA.Graphics
Imports ZALDETIA.Graphics.Drawing2D
Imports WeltaRia
Imports ZALDETIA.DataAccess
Imports ZALDETIA.DataAccessInterface
Imports DHAC = ZALDETIA.DataAccessInterface.DBCommon.Helpers.AttributeCollection
Imports ZALDETIA.CommonLibrary
Imports MRE = ZALDETIA.DataAccessInterface.MethodResponseEventArgs
Imports WeltaRia.CatalogSearchFilters
Imports ZALDETIA.WindowClassLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "ADP Syncing"

#Region "Window Loading Functions"

    ''' <summary>
    ''' Syncs all ADPs within the windowgroup.
    ''' </summary>
    ''' <returns></returns>
    Private Function SyncAllADPs(ByVal SourceWindowGroup As AWindowGroup) As List(Of AAdvacnedDrawingParametric)
        ' The result lists windowset ADPs first, then group mulls, then the group ADP, then group
        ' subunits; callers get them in that order.
        Dim SelectedADPs As New List(Of AAdvacnedDrawingParametric)
        Dim TempADP As AAdvacnedDrawingParametric
        For Each Windowset As AWindowset In SourceWindowGroup.WindowSets
            ' WSMullsInWindowGroup is passed as skipMulls, so when it is True a windowset's own
            ' mulls are not synced here and only the group's mull list below is walked.
            SelectedADPs.AddRange(SyncAllADPsForWindowset(Windowset, SourceWindowGroup.WSMullsInWindowGroup))
        Next

        ' SyncFromAssigned both performs the sync and decides inclusion: a synced mull's ADP is
        ' returned only when that call gives True.
        For Each tempMull As Mull In SourceWindowGroup.mulls
            If SharedLibrary.IsMullADPSynced(tempMull) Then
                TempADP = TryCast(tempMull.ADP, AAdvacnedDrawingParametric)
                If (TempADP.SyncFromAssigned()) Then SelectedADPs.Add(TempADP)
            End If
        Next

        If SharedLibrary.IsWindowGroupADPSynced(SourceWindowGroup) Then
            TempADP = TryCast(SourceWindowGroup.ADP, AAdvacnedDrawingParametric)

            If (TempADP.SyncFromAssigned()) Then SelectedADPs.Add(TempADP)
        End If
        ' SyncSubunits is True, so subunits nested inside subunits are reached through the
        ' recursion in SyncWindowADPs.
        SelectedADPs.AddRange(SyncWindowADPs(SourceWindowGroup.SubUnits, True))

        Return SelectedADPs
    End Function

    ''' <summary>
    ''' Syncs the windowset ADP first, then its windows and its subunits (each with nested
    ''' subunits), and its mulls last unless skipMulls is True.
    ''' </summary>
    Public Function SyncAllADPsForWindowset(ByVal windowset As AWindowset, ByVal skipMulls As Boolean) As List(Of AAdvacnedDrawingParametric)
        Dim SelectedADPs As New List(Of AAdvacnedDrawingParametric)
        Dim TempADP As AAdvacnedDrawingParametric

        If SharedLibrary.IsWindowsetADPSynced(windowset) Then
            TempADP = TryCast(windowset.ADP, AAdvacnedDrawingParametric)
            If (TempADP.SyncFromAssigned()) Then SelectedADPs.Add(TempADP)
        End If
        SelectedADPs.AddRange(SyncWindowADPs(windowset.Windows, True))
        SelectedADPs.AddRange(SyncWindowADPs(windowset.SubUnits, True))
        ' With skipMulls False, the windowset's mulls go through the same IsMullADPSynced and
        ' SyncFromAssigned test as the group mulls.
        If skipMulls = False Then
            For Each tempMull As Mull In windowset.mulls
                If SharedLibrary.IsMullADPSynced(tempMull) Then
                    TempADP = TryCast(tempMull.ADP, AAdvacnedDrawingParametric)
                    If (TempADP.SyncFromAssigned()) Then SelectedADPs.Add(TempADP)
                End If
            Next
        End If

        Return SelectedADPs
    End Function

    ''' <summary>
    ''' Syncs ADPs for each window and subunit. Nothing else.
    ''' </summary>
    ''' <param name="Windows"></param>
    ''' <returns></returns>
    Private Function SyncWindowADPs(ByVal Windows As WindowList, ByVal SyncSubunits As Boolean) As List(Of AAdvacnedDrawingParametric)
        Dim SelectedADPs As New List(Of AAdvacnedDrawingParametric)
        Dim TempADP As AAdvacnedDrawingParametric
        For Each tempWindow As AWindow In Windows
            ' Subunits are recursed before the window itself, so a window's nested subunit ADPs
            ' appear in the list ahead of its own ADP.
            If SyncSubunits Then SelectedADPs.AddRange(SyncWindowADPs(tempWindow.SubUnits, True))

            If SharedLibrary.IsWindowADPSynced(tempWindow) Then
                ' SyncFromAssigned runs before the glass type test because of AndAlso, so glass
                ' ADPs are still synced; they are only kept out of the returned list.
                TempADP = TryCast(tempWindow.ADP, AAdvacnedDrawingParametric)
                ' Dont want glass synced here
                If (TempADP.SyncFromAssigned() AndAlso Not TypeOf TempADP Is AGlassParametric) Then
                    SelectedADPs.Add(TempADP)
                End If
            End If
        Next
        Return SelectedADPs
    End Function

#End Region

    ''' <summary>
    ''' Updates ADPs for mulls that have been regenerated.
    ''' </summary>
    ''' <param name="Params"></param>
    Protected Sub UpdateADPsForRegeneratedMulls(ByVal Params As AfterRegenerateMullsParameters)
        ' If the group is not ADP synced, nothing in this method runs, including the
        ' SyncADPConfiguration call at the end.
        If Not SharedLibrary.IsWindowGroupADPSynced(Params.WindowGroup) Then Exit Sub


        For Each m As Mull In Params.WindowGroup.mulls

            Dim mHelper As New MullHelper(m, Params.WindowGroup)

            ' The windowsets this mull runs along; their start and end coordinates decide where
            ' the mull is split.
            Dim containingWS = mHelper.GetContainingWSets

            ' A mull that touches no windowset gets a single unsegmented ADP and no segment list.
            If containingWS.Count = 0 Then
                LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "SetupMullADP",
                            New Object() {m, Params.WindowGroup})
                Continue For
            End If
            ' The capacity 2n+1 is the largest number of segments possible: one per windowset, n-1
            ' gaps between them, plus one leading gap and one trailing gap.
            Dim mullingSegments As New List(Of AMullSegmentADP)(containingWS.Count * 2 + 1)

            ' Horizontal mulls are split along Y and every other orientation along X. The
            ' windowsets are sorted ascending by their start so segments come out in order along
            ' the mull.
            If m.MullOrientation = MullOrientations.Horizontal Then
                containingWS.Sort(New IMulledStartYComparer())

                Dim bounding = containingWS(0)
                ' A leading gap segment is added only when the first windowset starts past the
                ' mull's start by more than the five-decimal tolerance. Gap segments get Nothing
                ' as their bounding ADP.
                If Not GeneralMath.LessThanOrEqualWithinFiveDecimals(bounding.StartY, m.StartY) Then
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, m.StartY, bounding.StartY, Nothing))
                End If
                mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, bounding.StartY, bounding.EndY, TryCast(bounding.ADP, AAdvacnedDrawingParametric)))
                Dim prevBoundingEndY As Single = bounding.EndY


                ' A gap segment between consecutive windowsets is always added, even when they
                ' touch and the gap has zero length.
                For i = 1 To containingWS.Count - 1
                    bounding = containingWS(i)
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, prevBoundingEndY, bounding.StartY, Nothing))
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, bounding.StartY, bounding.EndY, TryCast(bounding.ADP, AAdvacnedDrawingParametric)))
                    prevBoundingEndY = bounding.EndY
                Next
                ' Example: a mull from StartY 0 to EndY 100 with windowsets spanning 10–40 and
                ' 50–100 gives segments 0–10, 10–40, 40–50 and 50–100. No trailing gap is added
                ' because 100 reaches EndY.
                If Not GeneralMath.GreaterThanOrEqualWithinFiveDecimals(prevBoundingEndY, m.EndY) Then
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, prevBoundingEndY, m.EndY, Nothing))
                End If
            Else
                containingWS.Sort(New IMulledStartXComparer())

                Dim bounding = containingWS(0)
                If Not GeneralMath.LessThanOrEqualWithinFiveDecimals(bounding.StartX, m.StartX) Then
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, m.StartX, bounding.StartX, Nothing))
                End If
                mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, bounding.StartX, bounding.EndX, TryCast(bounding.ADP, AAdvacnedDrawingParametric)))
                Dim prevBoundingEndX As Single = bounding.EndX


                ' Same stepping as the horizontal branch, carrying the previous windowset's EndX
                ' forward as the start of each gap.
                For i = 1 To containingWS.Count - 1
                    bounding = containingWS(i)
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, prevBoundingEndX, bounding.StartX, Nothing))
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, bounding.StartX, bounding.EndX, TryCast(bounding.ADP, AAdvacnedDrawingParametric)))
                    prevBoundingEndX = bounding.EndX
                Next
                If Not GeneralMath.GreaterThanOrEqualWithinFiveDecimals(prevBoundingEndX, m.EndX) Then
                    mullingSegments.Add(CreateMullSegmentADP(m, Params.WindowGroup, prevBoundingEndX, m.EndX, Nothing))
                End If
            End If
            ' There is exactly one segment only when a single windowset covers the whole mull
            ' within tolerance; such a mull is set up like an unsegmented one.
            If mullingSegments.Count = 1 Then
                ' Only one mull segment.
                LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "SetupMullADP",
                            New Object() {m, Params.WindowGroup})
            Else
                LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "SetupSegmentedMullADP",
                            New Object() {m, Params.WindowGroup, mullingSegments})
            End If
        Next

        ' The fill step below runs only outside the sunroom configurator, and only for a group ADP
        ' that manages sizing and is not Deco shaped.
        If Not LibraryObject.InSunRoomConfigurator Then

            Dim TempWindowDescriptorADP As AADPGroupManager = Params.WindowGroup.ADP

            If TempWindowDescriptorADP.ManageSizing AndAlso TempWindowDescriptorADP.Shape <> ExtendedShapes.Deco Then
                ' Calculate the ADPs on mulls in this configuration.  We want to only run each Mull inner ADP update once and not have one with multple groups on
                ' two sides of the mull running each mull event.
                Dim WindowSetComponents As New List(Of IComponent)

                For Each tempwindowset As AWindowset In Params.WindowGroup.WindowSets
                    ' Only synced windowsets contribute components to the fill boundaries.
                    If (SharedLibrary.IsWindowsetADPSynced(tempwindowset)) Then
                        Dim WindowSetADP As AAdvacnedDrawingParametric = tempwindowset.ADP
                        WindowSetComponents.AddRange(WindowSetADP.Components)
                    End If
                Next

                Dim BoundingMulls As New MullList
                Dim DrawUpThroughMulls As New MullList

                ' A mull listed in any windowset's mulls sets isbounding True and goes to
                ' DrawUpThroughMulls. A mull found only in the group's list goes to BoundingMulls.
                For Each tempMull As Mull In Params.WindowGroup.mulls
                    Dim isbounding = False

                    For Each tempwindowset As AWindowset In Params.WindowGroup.WindowSets
                        If tempwindowset.mulls.Contains(tempMull) Then
                            isbounding = True
                            Exit For
                        End If
                    Next

                    If isbounding Then
                        DrawUpThroughMulls.Add(tempMull)
                    Else
                        BoundingMulls.Add(tempMull)
                    End If
                Next

                ' Now calculate the adp components for the bounding mulls
                For Each tmull As Mull In BoundingMulls
                    ' The fill area for a bounding mull is built from the group's reversed
                    ' components, every synced windowset's components, the draw-up-through mulls'
                    ' components, and the other bounding mulls' components.
                    Dim ComponentsForThisMull As New List(Of IComponent)
                    ComponentsForThisMull.AddRange(TempWindowDescriptorADP.GetReversedComponents)
                    ComponentsForThisMull.AddRange(WindowSetComponents)

                    ' Every draw-up-through mull's ADP components are added whatever its sync
                    ' state. These mull ADPs are read after the setup calls above have run for
                    ' every mull.
                    For Each tmulladdcheck As Mull In DrawUpThroughMulls
                        Dim mulladp As AAdvacnedDrawingParametric = tmulladdcheck.ADP
                        ComponentsForThisMull.AddRange(mulladp.Components)
                    Next

                    For Each up As Mull In BoundingMulls
                        ' The reference comparison leaves out the mull being rebuilt; every other
                        ' bounding mull's components are included.
                        If up IsNot tmull Then
                            Dim upADP As AAdvacnedDrawingParametric = up.ADP

                            ComponentsForThisMull.AddRange(upADP.Components)
                        End If
                    Next

                    If SharedLibrary.IsMullADPSynced(tmull) Then
                        Dim ADPtomod As AAdvacnedDrawingParametric = tmull.ADP
                        ' The seed point is the center of mass of the mull ADP's vertices.
                        ' GetFilledObject fills from that point against all gathered components,
                        ' the result is copied into the existing ADP, and SyncToAssigned pushes it
                        ' to the mull.
                        Dim MullPoint As PointD = SharedLibrary.MathHelpers.CalculateCenterOfMass(ADPtomod.GetAllVerticies(True, 10))
                        ADPtomod.SimpleCopyFromExisting(ADPtomod.GetFilledObject(ComponentsForThisMull.ToArray, MullPoint))
                        ADPtomod.SyncToAssigned()
                    End If
                Next
            End If
        End If

        ' Runs after every mull has been processed, whether or not the fill step was skipped.
        SyncADPConfiguration(Params.WindowGroup)
    End Sub

    ''' <summary>
    ''' Creation is delegated to the library class function "SetupMullSegmentADP". TryCast yields
    ''' Nothing if the result is not an AMullSegmentADP, and boundingADP is Nothing for gap
    ''' segments.
    ''' </summary>
    Private Function CreateMullSegmentADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup, ByVal startPoint As Single, ByVal endPoint As Single, ByVal boundingADP As AAdvacnedDrawingParametric) As AMullSegmentADP
        Return TryCast(LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "SetupMullSegmentADP",
                    New Object() {mull, windowgroup, startPoint, endPoint, boundingADP}), AMullSegmentADP)
    End Function


    ''' <summary>
    ''' Handles syncing child ADPs after the parent ADP update.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    Private Sub HandleChildADPs(ByVal SourceWindowGroup As AWindowGroup)
        ' Only the TwoWay sync level triggers HandleChildADPs on the ADP itself. Subunits and
        ' windowsets are still visited whatever the group's level.
        If SharedLibrary.IsWindowGroupADPSynced(SourceWindowGroup, SharedLibrary.ADPSyncLevels.TwoWay) Then
            Dim SourceADP As AAdvacnedDrawingParametric = SourceWindowGroup.ADP
            SourceADP.HandleChildADPs()
        End If

        ' The parent is handled before its children: group subunits first, then each windowset
        ' through its overload.
        For Each tempWindow As AWindow In SourceWindowGroup.SubUnits
            HandleChildADPs(tempWindow)
        Next

        For Each tempWindowSet As AWindowset In SourceWindowGroup.WindowSets
            HandleChildADPs(tempWindowSet)
        Next
    End Sub

    ''' <summary>
    ''' Windowset overload: handles its own ADP at TwoWay level, then recurses into its subunits and
    ''' then its windows through the window overload.
    ''' </summary>
    Private Sub HandleChildADPs(ByVal SourceWindowset As AWindowset)
        If SharedLibrary.IsWindowsetADPSynced(SourceWindowset, SharedLibrary.ADPSyncLevels.TwoWay) Then
            Dim SourceADP As AAdvacnedDrawingParametric = SourceWindowset.ADP
            SourceADP.HandleChildADPs()
        End If

        For Each tempWindow As AWindow In SourceWindowset.SubUnits
            HandleChildADPs(tempWindow)
        Next
        For Each tempWindow As AWindow In SourceWindowset.Windows
            HandleChildADPs(tempWindow)
        Next
    End Sub

    ''' <summary>
    ''' Window overload: recursion through SubUnits reaches nested subunits to any depth.
    ''' </summary>
    Private Sub HandleChildADPs(ByVal SourceWindow As AWindow)
        If SharedLibrary.IsWindowADPSynced(SourceWindow, SharedLibrary.ADPSyncLevels.TwoWay) Then
            Dim SourceADP As AAdvacnedDrawingParametric = SourceWindow.ADP
            SourceADP.HandleChildADPs()
        End If

        For Each tempWindow As AWindow In SourceWindow.SubUnits
            HandleChildADPs(tempWindow)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when the window has no ADP or its ADP is not an AAdvacnedDrawingParametric.
    ''' </summary>
    Public Function GetADP(ByVal window As AWindow) As AAdvacnedDrawingParametric
        Return TryCast(window.ADP, AAdvacnedDrawingParametric)
    End Function

    Public Function GetShapeFromADPOrWindow(ByVal window As AWindow) As ExtendedShapes
        Dim TempADP As AAdvacnedDrawingParametric
        Dim TempShape As ExtendedShapes = ExtendedShapes.None

        TempADP = TryCast(window.ADP, AAdvacnedDrawingParametric)

        ' With an ADP, its OriginalShapeOrShape wins. If that is None, only transom, FAN and
        ' sidelight subunits ask the library; any other subunit type returns None. Without an ADP,
        ' the window's own Shape is returned.
        If TempADP IsNot Nothing Then
            TempShape = TempADP.OriginalShapeOrShape
            If TempShape = ExtendedShapes.None Then ' Legacy handling where the shape was not stored on older ADPs
                If window.SubUnitType = SubUnitTypes.transom Or window.SubUnitType = SubUnitTypes.FAN Or window.SubUnitType = SubUnitTypes.Sidelight Then
                    TempShape = LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GetADPShapeFromWindow", New Object() {window})
                End If
            End If
        Else
            TempShape = window.Shape
        End If
        Return TempShape
    End Function

    ''' <summary>
    ''' Forwards to the library function "GenerateFromWindow" in class "WindowQuestionFiltering" and
    ''' returns nothing.
    ''' </summary>
    Public Sub GenerateFromWindow(ByVal window As AWindow)
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GenerateFromWindow", New Object() {window})
    End Sub

    Public Sub SyncWindowToADP(ByVal SourceWindow As AWindow)
        ' Bring the adp up to the state of the window, window is never changed by this function.
        If SourceWindow.ADP IsNot Nothing Then
            ' GenerateFromWindow copies the window state first, so Recalculate derives values from
            ' that fresh state.
            DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric).GenerateFromWindow(SourceWindow)
            DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric).Recalculate()
        End If

        ' Subunits are recursed even when the parent window has no ADP, so a subunit's ADP is
        ' still updated.
        For Each SubWindow As AWindow In SourceWindow.SubUnits
            SyncWindowToADP(SubWindow)
        Next
    End Sub

    Public Overridable Function SyncWindowToADP_Dimension(ByVal SourceWindow As AWindow, ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ChangedDimension As Dimension) As Boolean
        ' Bring the adp up to the state of the window, window is never changed by this function.
        SyncWindowToADP_Dimension = True

        ' Each of the six known kinds is copied onto the matching ADP property and the function
        ' returns True. The window argument is not read, only the changed dimension.
        Select Case ChangedDimension.MeasurementKind
            Case MeasurementTypes.Width
                SourceADP.Width = ChangedDimension.Value
            Case MeasurementTypes.Height
                SourceADP.Height = ChangedDimension.Value
            Case MeasurementTypes.ShortSide
                SourceADP.ShortSide = ChangedDimension.Value
            Case MeasurementTypes.HeadLength
                SourceADP.HeadLength = ChangedDimension.Value
            Case MeasurementTypes.Radius
                SourceADP.Radius = ChangedDimension.Value
            Case MeasurementTypes.Face
                SourceADP.FaceDimension = ChangedDimension.Value
            Case Else ' We don't know about this measurement kind.  Return false so that the base case can handle it.
                Return False
        End Select
    End Function


    ''' <summary>
    ''' Capture MIO info for Attic Fan Screen. function made virtual to capture MIO question for Attic Fan subunit adp and window
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="SourceADP"></param>
    ''' <param name="ChangedQuestion"></param>
    ''' <returns></returns>
    Public Overridable Function SyncWindowToADP_Question(ByVal SourceWindow As AWindow, ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ChangedQuestion As Question) As Boolean
        ' Do Nothing for now
        Return True
    End Function

    '' added functionality: set the ADP question record to sync with the window object
    Public Overridable Function SyncADPToWindow_Dimensions(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal SourceWindow As AWindow) As Boolean
        ' Mirrors SyncWindowToADP_Dimension over the same six kinds, but copies from ADP to
        ' window; it always returns True.
        SyncADPToWindow_Dimensions = True
        Dim filter As New List(Of MeasurementTypes)()
        With filter
            .Add(MeasurementTypes.Width)
            .Add(MeasurementTypes.Height)
            .Add(MeasurementTypes.ShortSide)
            .Add(MeasurementTypes.HeadLength)
            .Add(MeasurementTypes.Radius)
            .Add(MeasurementTypes.Face)
        End With

        For Each measurement In filter
            ' Kinds the window has no dimension for are skipped, so no dimension is ever created
            ' here.
            Dim dimension = SourceWindow.Dimensions.FindByType(measurement)
            If dimension IsNot Nothing Then
                Select Case dimension.MeasurementKind
                    Case MeasurementTypes.Width
                        ' Each ADP value is converted with CSng and stored with
                        ' AnsweredBy.DefaultValue as its source.
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.Width), AnsweredBy.DefaultValue)
                    Case MeasurementTypes.Height
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.Height), AnsweredBy.DefaultValue)
                    Case MeasurementTypes.ShortSide
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.ShortSide), AnsweredBy.DefaultValue)
                    Case MeasurementTypes.HeadLength
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.HeadLength), AnsweredBy.DefaultValue)
                    Case MeasurementTypes.Radius
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.Radius), AnsweredBy.DefaultValue)
                    Case MeasurementTypes.Face
                        dimension.SetValueAndAnsweredBy(CSng(SourceADP.FaceDimension), AnsweredBy.DefaultValue)
                End Select
            End If
        Next

    End Function

    '' added functionality: We are pushing info to the window so we need to sync that on the Question Record
    Public Overridable Function SyncADPToWindow_Questions(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal SourceWindow As AWindow) As Boolean
        ' Do Nothing for now
        Return True
    End Function

    ''' <summary>
    ''' Overridable hook with an empty body; a subclass can use it to adjust Params.
    ''' </summary>
    Public Overridable Sub GetMullingSiteSettings(ByVal Params As GenerateMullingSitesParameters)

        ' Does Nothing

    End Sub

    Public Function GenerateMullingSites(ByVal Params As GenerateMullingSitesParameters) As MullingSiteList
        ' Four sites per windowset is only the starting capacity. The result concatenates
        ' GenerateMullingSitesForWS output for each windowset in the group's order.
        Dim RetMullingSiteList As New MullingSiteList(Params.WindowGroup.WindowSets.Count * 4)

        For Each wsttemp As AWindowset In Params.WindowGroup.WindowSets
            RetMullingSiteList.AddRange(GenerateMullingSitesForWS(wsttemp, Params))
        Next

        Return RetMullingSiteList
    End Function
#End Region

End Class
