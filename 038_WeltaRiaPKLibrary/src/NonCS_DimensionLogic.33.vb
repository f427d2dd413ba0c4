' Builds mulling sites along the sides of a windowset and, after mulls are regenerated for a
' window group, trims, merges, reshapes and re-links the group's mulls. GenerateMullingSitesForWS
' picks a dimension name per side from the windowset's shape, facing and product configuration,
' then asks the MullingSite factories to build a bottom, top, left and right site from those
' lengths. The after-regeneration helpers call it again to learn where the left windowset's bottom
' site and the right windowset's top site end vertically. AfterRegenerateMulls sets the order of
' work: trim vertical mulls, skywall handling, segment setup, merging and intersection handling,
' ID copying, an optional ADP update, shaping, and finally rewrapping windows. Shaping of a single
' mull goes through the overridable ShapeMullBetweenWindowsets overload, which fits an arch or
' roof outline when the two facing windows match.
Option Explicit On

Imports WeltaRia.Interface
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Generate-Mull-Sites Methods "

    ''' <summary>
    ''' Virtual method to create MullSites around the perimeter of a given Windowset.
    ''' </summary>
    Public Overridable Function GenerateMullingSitesForWS(ByVal SourceWindowset As AWindowset, _
        ByVal Params As GenerateMullingSitesParameters) As MullingSiteList

        ' At most four sites are added below, one per side in the order bottom, top, left, right.
        ' A side is left out when its dimension name stays Nothing or when its factory returns
        ' Nothing.
        Dim oMullingSites As New MullingSiteList(4)

        ' Variables for base dimension names
        Dim sOverallFrameDimName As String = Nothing
        ' Each name is a key into SourceWindowset.Dimensions whose value becomes that side's
        ' length; a name left as Nothing means no site is built for that side.
        Dim sLeftSideDimName As String = Nothing
        Dim sTopSideDimName As String = Nothing
        Dim sRightSideDimName As String = Nothing

        sOverallFrameDimName = Nothing
        sLeftSideDimName = Nothing
        sTopSideDimName = Nothing
        sRightSideDimName = Nothing

        ' Anchor points: the left and right sites start at StartY and the bottom site at StartX.
        ' Only dbTopEndX is moved below, for shapes whose top edge is shorter than the width and
        ' does not start at the left edge.
        Dim dbTopEndY As Single = SourceWindowset.StartY
        Dim dbRightEndY As Single = SourceWindowset.StartY
        Dim dbTopEndX As Single = SourceWindowset.StartX
        Dim dbBottomEndX As Single = SourceWindowset.StartX
        ' Shapes not matched by any case, and the arched cases with empty bodies, keep every name
        ' as Nothing, so the returned list is empty for them.
        Select Case SourceWindowset.Shape
            Case WindowTypes.Rectangle
                sTopSideDimName = "Overall Frame Width"
                sOverallFrameDimName = "Overall Frame Width"
                sLeftSideDimName = "Overall Frame Height"
                sRightSideDimName = "Overall Frame Height"
            Case WindowTypes.LTrapezoid
                sTopSideDimName = "Overall Frame Head Length"
                sOverallFrameDimName = "Overall Frame Width"
                If SourceWindowset.Facing = FacingTypes.Left Then
                    sRightSideDimName = "Overall Frame Short Side"
                    sLeftSideDimName = "Overall Frame Height"
                Else
                    ' When Facing is not Left the head sits against the right edge. Example:
                    ' StartX 10, Overall Frame Width 60, Head Length 40 gives a top start of 10 +
                    ' (60 - 40) = 30.
                    dbTopEndX = SourceWindowset.StartX + (SourceWindowset.Dimensions("Overall Frame Width").Value _
                                                            - SourceWindowset.Dimensions("Overall Frame Head Length").Value)
                    sRightSideDimName = "Overall Frame Height"
                    sLeftSideDimName = "Overall Frame Short Side"
                End If
            Case WindowTypes.RTrapezoid
                sTopSideDimName = "Overall Frame Head Length"
                sOverallFrameDimName = "Overall Frame Width"
                If SourceWindowset.Facing = FacingTypes.Left Then
                    ' Left-facing RTrapezoid gets no right site; the other facing gets no left
                    ' site, with the top start shifted the same way as the LTrapezoid case.
                    sRightSideDimName = Nothing
                    sLeftSideDimName = "Overall Frame Height"
                Else
                    dbTopEndX = SourceWindowset.StartX + (SourceWindowset.Dimensions("Overall Frame Width").Value _
                                                            - SourceWindowset.Dimensions("Overall Frame Head Length").Value)
                    sLeftSideDimName = Nothing
                    sRightSideDimName = "Overall Frame Height"
                End If
            ' These shapes get a bottom site plus a single full-height side chosen by facing, and
            ' never a top site.
            Case WindowTypes.Trapezoid, WindowTypes.ITrapezoid, WindowTypes.Parallelogram, WindowTypes.InvParallelogram
                sOverallFrameDimName = "Overall Frame Width"
                sTopSideDimName = Nothing
                If SourceWindowset.Facing = FacingTypes.Left Then
                    sLeftSideDimName = "Overall Frame Height"
                    sRightSideDimName = Nothing
                Else
                    sLeftSideDimName = Nothing
                    sRightSideDimName = "Overall Frame Height"
                End If
            ' Only the bottom edge gets a site for these shapes.
            Case WindowTypes.Octagon, WindowTypes.Hexagon _
                , WindowTypes.InvTrapezoid, WindowTypes.Delta _
                , WindowTypes.Diamond, WindowTypes.Triangle _
                , WindowTypes.InvTriangle
                sOverallFrameDimName = "Overall Frame Width"
                sTopSideDimName = Nothing
                sLeftSideDimName = Nothing
                sRightSideDimName = Nothing
            ' Both vertical sides use the short-side length and there is no top site.
            Case WindowTypes.Pentagon, WindowTypes.InvPentagon _
                , WindowTypes.Gable, WindowTypes.Peak _
                , WindowTypes.Chalet, WindowTypes.Cathedral
                sOverallFrameDimName = "Overall Frame Width"
                sTopSideDimName = Nothing
                sLeftSideDimName = "Overall Frame Short Side"
                sRightSideDimName = "Overall Frame Short Side"
            ' The full-height side follows the facing: Left puts Overall Frame Height on the left
            ' and the short side on the right, any other facing swaps them.
            Case WindowTypes.Slope, WindowTypes.Shed, WindowTypes.DoubleSlope, WindowTypes.Chord
                sOverallFrameDimName = "Overall Frame Width"
                sTopSideDimName = Nothing
                If SourceWindowset.Facing = FacingTypes.Left Then
                    sLeftSideDimName = "Overall Frame Height"
                    sRightSideDimName = "Overall Frame Short Side"
                Else
                    sLeftSideDimName = "Overall Frame Short Side"
                    sRightSideDimName = "Overall Frame Height"
                End If
            ' The head is centred over the width. Example: StartX 0, Width 48, Head Length 24
            ' gives a centre of 24 and a top start of 24 - 12 = 12, spanning 12 to 36.
            Case WindowTypes.I7
                sOverallFrameDimName = "Overall Frame Width"
                sLeftSideDimName = "Overall Frame Short Side"
                sRightSideDimName = "Overall Frame Short Side"
                sTopSideDimName = "Overall Frame Head Length"
                Dim fDeltaX As Single = SourceWindowset.StartX + (SourceWindowset.Width / 2)
                dbTopEndX = fDeltaX - (SourceWindowset.Dimensions("Overall Frame Head Length").Value / 2)

            ' Same centring as I7, but the side names stay Nothing, so only bottom and top sites
            ' are built.
            Case WindowTypes.TwoCenterTrapezoid
                sOverallFrameDimName = "Overall Frame Width"
                sTopSideDimName = "Overall Frame Head Length"
                Dim fDeltaX As Single = SourceWindowset.StartX + (SourceWindowset.Width / 2)
                dbTopEndX = fDeltaX - (SourceWindowset.Dimensions("Overall Frame Head Length").Value / 2)

            Case WindowTypes.Dome
            Case WindowTypes.Segment
            Case WindowTypes.Sector
            Case WindowTypes.HalfCircle
            Case WindowTypes.Eyebrow
            Case WindowTypes.QuarterCircle
            Case WindowTypes.Circle
            Case WindowTypes.Arc
            Case WindowTypes.InvSlope
            Case WindowTypes.InvPoint
            Case WindowTypes.InvArc
            Case WindowTypes.InvQuarterCircle
            Case WindowTypes.InvEyebrow
            Case WindowTypes.SquareBow
            Case WindowTypes.InvSquareBow
        End Select

        ' Runs after the shape selection so a Skylight always ends with at most the bottom site,
        ' whatever its shape.
        Select Case SourceWindowset.ProductConfiguration
            Case ProductConfigurations.Skylight
                sTopSideDimName = Nothing
                sRightSideDimName = Nothing
                sLeftSideDimName = Nothing
        End Select

        ' The bottom site always uses the overall width, since every case that sets a name sets
        ' this one.
        If sOverallFrameDimName IsNot Nothing Then
            Dim fLength As Single = SourceWindowset.Dimensions(sOverallFrameDimName).Value
            Dim oMullSite As MullingSite = MullingSite.ConstructForBottomSide(SourceWindowset, dbBottomEndX, fLength, Params)
            If oMullSite IsNot Nothing Then
                oMullingSites.Add(oMullSite)
            End If
        End If

        ' The top length comes from the head-length name where one was set, starting at the
        ' possibly shifted dbTopEndX.
        If sTopSideDimName IsNot Nothing Then
            Dim fLength As Single = SourceWindowset.Dimensions(sTopSideDimName).Value
            Dim oMullSite As MullingSite = MullingSite.ConstructForTopSide(SourceWindowset, dbTopEndX, fLength, Params)
            If oMullSite IsNot Nothing Then
                oMullingSites.Add(oMullSite)
            End If
        End If

        If sLeftSideDimName IsNot Nothing Then
            Dim fLength As Single = SourceWindowset.Dimensions(sLeftSideDimName).Value
            ' dbTopEndY and dbRightEndY are never changed, so both vertical sites are anchored at
            ' StartY.
            Dim oMullSite As MullingSite = MullingSite.ConstructForLeftSide(SourceWindowset, dbTopEndY, fLength, Params)
            If oMullSite IsNot Nothing Then
                oMullingSites.Add(oMullSite)
            End If
        End If

        If sRightSideDimName IsNot Nothing Then
            Dim fLength As Single = SourceWindowset.Dimensions(sRightSideDimName).Value
            Dim oMullSite As MullingSite = MullingSite.ConstructForRightSide(SourceWindowset, dbRightEndY, fLength, Params)
            If oMullSite IsNot Nothing Then
                oMullingSites.Add(oMullSite)
            End If
        End If

        Return oMullingSites
    End Function

    ''' <summary>
    ''' Returns False for a windowset with no parent group; otherwise the group's
    ''' WSMullsInWindowGroup flag decides.
    ''' </summary>
    Protected Function WindowsetsShareVMulls(ByVal WS As AWindowset) As Boolean
        If WS.ParentWindowGroup Is Nothing Then Return False
        Return WS.ParentWindowGroup.WSMullsInWindowGroup
    End Function

    ''' <summary>
    ''' No null check here, so the caller must pass a group.
    ''' </summary>
    Protected Function WindowsetsShareVMulls(ByVal WG As AWindowGroup) As Boolean
        Return WG.WSMullsInWindowGroup
    End Function

#End Region ' Generate-Mull-Sites Methods

#Region " AfterRegenerateMulls Methods "

    ''' <summary>
    ''' Virtual method responsible for ensuring that Mulls and Windowsets 
    '''   are appropriately updated after a RegenerateMulls operation has completed.
    ''' </summary>
    Public Overridable Sub AfterRegenerateMulls(ByVal Params As AfterRegenerateMullsParameters)

        Dim oWindowGroup As AWindowGroup = Params.WindowGroup
        Dim oMulls As MullList = Nothing
        Dim oWindowsets As WindowSetList = Nothing
        Dim iHorizontalMulls As Integer
        Dim iMullCount As Integer

        ' Nothing happens without a group or without any mulls; the exit comes before trimming.
        If oWindowGroup Is Nothing Then Exit Sub
        oMulls = oWindowGroup.mulls
        iMullCount = oMulls.Count

        If (iMullCount = 0) Then Exit Sub
        oWindowsets = oWindowGroup.WindowSets

        ' Trimming comes first so skywall handling, segment setup and merging all see the
        ' shortened or removed vertical mulls.
        TrimMullsForShapedWindowsets(Params)

        If SkywallUnit.HasSkyWall(oWindowsets) Then
            SkywallUnit.AfterRegenerateMulls(Params)
        End If

        ' Every mull's segments are initialized before any merge, since merging works on those
        ' segments.
        For Each oMull As Mull In oMulls
            InitializeMullSegment(oMull, Params)
        Next
        ' Merging and intersection work run only when the count taken before trimming holds both
        ' horizontal and non-horizontal mulls. Example: 3 mulls with 1 horizontal runs it; 2 mulls
        ' that are both horizontal, or none horizontal, skips it.
        iHorizontalMulls = oMulls.FilterByOrientation(MullOrientations.Horizontal).Count

        If (iHorizontalMulls <> 0) AndAlso (iHorizontalMulls <> iMullCount) Then

            ' Only the first windowset's configuration is checked; a Skywall group skips vertical
            ' merging but still merges horizontal mulls.
            If (oWindowsets.Count > 0) AndAlso (oWindowsets(0).ProductConfiguration <> ProductConfigurations.Skywall) Then
                MergeMullSegments(Params, MullOrientations.Vertical)
            End If
            MergeMullSegments(Params, MullOrientations.Horizontal)

            ' All intersections are gathered after merging, and an action is decided for every one
            ' before any action is applied.
            Dim oIntersections As MullIntersectionList = GetAllIntersections(oWindowGroup)
            DetermineIntersectionActions(oIntersections, Params)
            ApplyMullIntersectionActions(oIntersections, Params)
        End If

        ' IDs are copied forward only after all changes to mull layout are done.
        CopyForwardMullIDs(Params)

        ' ADPs are updated only for groups synced at the Mull level.
        If SharedLibrary.IsWindowGroupADPSynced(oWindowGroup, SharedLibrary.ADPSyncLevels.Mull) Then
            UpdateADPsForRegeneratedMulls(Params)
        End If

        ' Shaping runs after trimming and merging so it fits outlines to the final vertical mulls.
        ShapeMullBetweenWindowsets(Params)

        'Call fillwindowswrap so any windows can be rewrapped now that
        '  they've been regenerated. 
        For Each _iws As AWindowset In oWindowsets
            ' Only shaped windowsets more than one window wide are rewrapped; VB's And evaluates
            ' both conditions.
            If _iws.NumberWide > 1 And _iws.Shape <> WindowTypes.Rectangle Then
                _iws.FillWindowsWrap()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shortens or removes each vertical mull that sits between exactly one windowset on each side
    ''' when at least one of them is shaped, using the smaller of the left bottom-site end and the
    ''' right top-site end as the new top.
    ''' </summary>
    Protected Sub TrimMullsForShapedWindowsets(ByVal Params As AfterRegenerateMullsParameters)

        Dim oVerticalMullSet As MullList = Params.WindowGroup.mulls.FilterByOrientation(MullOrientations.Vertical)
        If oVerticalMullSet.Count = 0 Then
            Exit Sub
        End If

        ' Site settings are loaded once into a fresh parameter object and reused for every mull.
        Dim oParms As New GenerateMullingSitesParameters(Params.WindowGroup)
        GetMullingSiteSettings(oParms)
        For Each oVMull As Mull In oVerticalMullSet

            ' Mulls shared by several windowsets on either side are left untouched.
            If oVMull.LeftWindowSets.Count <> 1 Or oVMull.RightWindowSets.Count <> 1 Then Continue For

            Dim oLeftWS As AWindowset = TryCast(oVMull.LeftWindowSets(0), AWindowset)
            Dim oRightWS As AWindowset = TryCast(oVMull.RightWindowSets(0), AWindowset)

            ' Two rectangles need no trimming.
            If oLeftWS.Shape = WindowTypes.Rectangle And oRightWS.Shape = WindowTypes.Rectangle Then Continue For

            ' StartY is kept as the end when the matching site is not generated, for example for
            ' arched shapes that get no sites.
            Dim fLeftEndY As Single = oLeftWS.StartY
            Dim fRightEndY As Single = oRightWS.StartY
            Dim oMullSites As MullingSiteList = GenerateMullingSitesForWS(oLeftWS, oParms)
            Dim oMullSite As MullingSite

            For Each oMullSite In oMullSites
                ' The left windowset gives the EndY of its bottom site; the right windowset gives
                ' the EndY of its top site.
                If oMullSite.Side = MullingSides.Bottom Then
                    fLeftEndY = oMullSite.DrawingRectangle.EndY
                    Exit For
                End If
            Next

            oMullSites = GenerateMullingSitesForWS(oRightWS, oParms)
            For Each oMullSite In oMullSites
                If oMullSite.Side = MullingSides.Top Then
                    fRightEndY = oMullSite.DrawingRectangle.EndY
                    Exit For
                End If
            Next

            ' Example: a mull from StartY 0 to EndY 80 with ends 70 and 60 gets 60; that is below
            ' 80 and above 0, so its Height becomes 60. A value at or above EndY leaves the mull
            ' as is, and one at or below StartY removes it, both compared within five decimals.
            Dim fMullHeight As Single = Math.Min(fLeftEndY, fRightEndY)
            If GeneralMath.GreaterThanOrEqualWithinFiveDecimals(fMullHeight, oVMull.EndY) Then Continue For

            If GeneralMath.LessThanOrEqualWithinFiveDecimals(fMullHeight, oVMull.StartY) Then
                ' Removal unlinks the mull from the group and from all four back-reference lists
                ' on the adjoining windowsets and windows, so nothing keeps pointing at a mull the
                ' group no longer holds.
                Params.WindowGroup.mulls.Remove(oVMull)
                For Each oWS As AWindowset In oVMull.LeftWindowSets
                    oWS.RightMulls.Remove(oVMull)
                Next
                For Each oWS As AWindowset In oVMull.RightWindowSets
                    oWS.LeftMulls.Remove(oVMull)
                Next
                For Each oW As AWindow In oVMull.LeftWindows
                    oW.RightMulls.Remove(oVMull)
                Next
                For Each oW As AWindow In oVMull.RightWindows
                    oW.LeftMulls.Remove(oVMull)
                Next
            Else
                ' Height is measured from StartY, so the new top lands exactly at fMullHeight.
                oVMull.Height = fMullHeight - oVMull.StartY
            End If
        Next

    End Sub

    ''' <summary>
    ''' Unlike trimming, this accepts any vertical mull with at least one windowset on each side and
    ''' shapes it against the shaped windowsets it touches.
    ''' </summary>
    Protected Sub ShapeMullBetweenWindowsets(ByVal Params As AfterRegenerateMullsParameters)

        Dim oVerticalMullSet As MullList = Params.WindowGroup.mulls.FilterByOrientation(MullOrientations.Vertical)
        If oVerticalMullSet.Count = 0 Then
            Exit Sub
        End If

        Dim oParms As New GenerateMullingSitesParameters(Params.WindowGroup)
        GetMullingSiteSettings(oParms)
        Dim oParmsShape As ShapeMullParameters
        For Each oVMull As Mull In oVerticalMullSet

            If (oVMull.LeftWindowSets.Count < 1) Or (oVMull.RightWindowSets.Count < 1) Then Continue For
            Dim oLeftWS As AWindowset = TryCast(oVMull.LeftWindowSets(0), AWindowset)
            ' Leaves oLeftWS as the last non-rectangular windowset on the left, or the first one
            ' if all are rectangles; the right side is chosen the same way.
            For Each ows As AWindowset In oVMull.LeftWindowSets
                Select Case ows.Shape
                    Case WindowTypes.Rectangle
                    Case Else
                        oLeftWS = ows
                End Select
            Next
            Dim oRightWS As AWindowset = TryCast(oVMull.RightWindowSets(0), AWindowset)
            For Each ows As AWindowset In oVMull.RightWindowSets
                Select Case ows.Shape
                    Case WindowTypes.Rectangle
                    Case Else
                        oRightWS = ows
                End Select
            Next
            ' Both ends default to StartY when the windowset yields no matching site.
            Dim fLeftEndY As Single = oLeftWS.StartY
            Dim fRightEndY As Single = oRightWS.StartY


            Dim oMullSites As MullingSiteList = GenerateMullingSitesForWS(oLeftWS, oParms)
            Dim oMullSite As MullingSite

            For Each oMullSite In oMullSites
                If oMullSite.Side = MullingSides.Bottom Then
                    fLeftEndY = oMullSite.DrawingRectangle.EndY
                    Exit For
                End If
            Next

            oMullSites = GenerateMullingSitesForWS(oRightWS, oParms)
            For Each oMullSite In oMullSites
                If oMullSite.Side = MullingSides.Top Then
                    fRightEndY = oMullSite.DrawingRectangle.EndY
                    Exit For
                End If
            Next

            ' The ends are passed as absolute Y values; the overload turns them into heights above
            ' the mull's StartY where it needs to.
            oParmsShape = New ShapeMullParameters(oVMull, oLeftWS, oRightWS, fLeftEndY, fRightEndY)
            ShapeMullBetweenWindowsets(oParmsShape)

        Next

    End Sub

#End Region ' AfterRegenerateMulls Methods

    ''' <summary>
    ''' Works on the two windows that touch the mull: the last window of the left windowset and the
    ''' first of the right. Nothing changes unless the parameters are valid and both windows share a
    ''' general shape of Arch or Roof.
    ''' </summary>
    Public Overridable Sub ShapeMullBetweenWindowsets(ByVal ShapeMullBetweenWindowsetsParameters As ShapeMullParameters)

        If (ShapeMullBetweenWindowsetsParameters.AreParametersValid) Then
            Dim oLastLeftWindow As AWindow = Nothing
            Dim oFirstRightWindow As AWindow = Nothing

            If (ShapeMullBetweenWindowsetsParameters.oLeftWS.Windows.Count > 0) Then
                oLastLeftWindow = ShapeMullBetweenWindowsetsParameters.oLeftWS.Windows(ShapeMullBetweenWindowsetsParameters.oLeftWS.Windows.Count - 1)
            End If

            If (ShapeMullBetweenWindowsetsParameters.oRightWS.Windows.Count > 0) Then
                oFirstRightWindow = ShapeMullBetweenWindowsetsParameters.oRightWS.Windows(0)
            End If

            If (oLastLeftWindow IsNot Nothing AndAlso oFirstRightWindow IsNot Nothing AndAlso _
                    SharedLibrary.GetGeneralShape(oLastLeftWindow.Shape) = SharedLibrary.GetGeneralShape(oFirstRightWindow.Shape)) Then
                Select Case SharedLibrary.GetGeneralShape(oLastLeftWindow.Shape)
                    'begin reduction for circle mulls and arch windows
                    Case GeneralShapeTypes.Arch
                        Dim bRadiiEqual As Boolean = False
                        Dim fLeftWS_FrameRadius As Single = 0
                        Dim fLeftWS_FrameCenterX As Single = 0
                        Dim fLeftWS_FrameCenterY As Single = 0

                        Dim fRightWS_FrameRadius As Single = 0
                        Dim fRightWS_FrameCenterX As Single = 0
                        Dim fRightWS_FrameCenterY As Single = 0
                        Dim fLeftWS_EndX As Single = 0.0
                        Dim fRightWS_StartX As Single = 0.0


                        fLeftWS_FrameRadius = 0
                        fLeftWS_FrameCenterX = 0
                        fLeftWS_FrameCenterY = 0

                        fRightWS_FrameRadius = 0
                        fRightWS_FrameCenterX = 0
                        fRightWS_FrameCenterY = 0

                        fLeftWS_EndX = 0.0
                        fRightWS_StartX = 0.0

                        ' The ends become heights above the mull's StartY. The parameter object is
                        ' changed even when no shape is applied later.
                        ShapeMullBetweenWindowsetsParameters.fLeftEndY -= ShapeMullBetweenWindowsetsParameters.oVMull.StartY
                        ShapeMullBetweenWindowsetsParameters.fRightEndY -= ShapeMullBetweenWindowsetsParameters.oVMull.StartY

                        fLeftWS_EndX = oLastLeftWindow.EndX
                        fLeftWS_FrameRadius = oLastLeftWindow.Dimensions.GetDimensionValue("Frame Radius")

                        ' The frame centre depends on facing: Left measures Frame X-Axis back from
                        ' StartX, Right forward from EndX, Straight forward from StartX; Y is
                        ' always StartY minus Frame Y-Axis.
                        Select Case oLastLeftWindow.Facing
                            Case FacingTypes.Left
                                fLeftWS_FrameCenterX = oLastLeftWindow.StartX - oLastLeftWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fLeftWS_FrameCenterY = oLastLeftWindow.StartY - oLastLeftWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                            Case FacingTypes.Right
                                fLeftWS_FrameCenterX = oLastLeftWindow.EndX + oLastLeftWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fLeftWS_FrameCenterY = oLastLeftWindow.StartY - oLastLeftWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                            Case FacingTypes.Straight
                                fLeftWS_FrameCenterX = oLastLeftWindow.StartX + oLastLeftWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fLeftWS_FrameCenterY = oLastLeftWindow.StartY - oLastLeftWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                        End Select

                        fRightWS_StartX = oFirstRightWindow.StartX
                        fRightWS_FrameRadius = oFirstRightWindow.Dimensions.GetDimensionValue("Frame Radius")
                        Select Case oFirstRightWindow.Facing
                            Case FacingTypes.Left
                                fRightWS_FrameCenterX = oFirstRightWindow.StartX - oFirstRightWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fRightWS_FrameCenterY = oFirstRightWindow.StartY - oFirstRightWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                            Case FacingTypes.Right
                                fRightWS_FrameCenterX = oFirstRightWindow.EndX + oFirstRightWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fRightWS_FrameCenterY = oFirstRightWindow.StartY - oFirstRightWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                            Case FacingTypes.Straight
                                fRightWS_FrameCenterX = oFirstRightWindow.StartX + oFirstRightWindow.Dimensions.GetDimensionValue("Frame X-Axis")
                                fRightWS_FrameCenterY = oFirstRightWindow.StartY - oFirstRightWindow.Dimensions.GetDimensionValue("Frame Y-Axis")
                        End Select
                        'check for equal radii on left and right windows
                        bRadiiEqual = False

                        ' The two arches count as one circle only when both centre coordinates and
                        ' the radius agree within RadiusTolerance.
                        If Math.Abs(fLeftWS_FrameCenterX - fRightWS_FrameCenterX) < ShapeMullBetweenWindowsetsParameters.RadiusTolerance AndAlso
                            Math.Abs(fLeftWS_FrameCenterY - fRightWS_FrameCenterY) < ShapeMullBetweenWindowsetsParameters.RadiusTolerance AndAlso
                           Math.Abs(fLeftWS_FrameRadius - fRightWS_FrameRadius) < ShapeMullBetweenWindowsetsParameters.RadiusTolerance Then
                            bRadiiEqual = True
                        End If

                        If bRadiiEqual = True Then
                            'the mull is not trimmed but adjusted to the windowsets
                            ShapeMullBetweenWindowsetsParameters.oVMull.Height = Math.Max(ShapeMullBetweenWindowsetsParameters.fLeftEndY, ShapeMullBetweenWindowsetsParameters.fRightEndY)

                            ' The arc uses the left window's circle, which matches the right one
                            ' within tolerance.
                            Dim AReduction As New Mull.Radius()
                            AReduction.XCenter = fLeftWS_FrameCenterX
                            AReduction.YCenter = fLeftWS_FrameCenterY
                            AReduction.MullRadius = fLeftWS_FrameRadius

                            Dim fStartAngle As Double = 0
                            Dim fEndAngle As Double = 0

                            ' When the right windowset starts right of the centre, the angles come
                            ' from acos((x - centre) / radius) for the mull's right and left
                            ' edges; otherwise the mirrored form PI - acos is used. Example:
                            ' centre X 0, radius 50, mull StartX 20 and Width 5 give 1.047 and
                            ' 1.159 radians. Math.Acos returns NaN when an edge lies farther from
                            ' the centre than the radius.
                            If (fRightWS_StartX > fLeftWS_FrameCenterX) Then
                                fStartAngle = Math.Acos((ShapeMullBetweenWindowsetsParameters.oVMull.StartX + ShapeMullBetweenWindowsetsParameters.oVMull.Width - AReduction.XCenter) / AReduction.MullRadius)
                                fEndAngle = Math.Acos((ShapeMullBetweenWindowsetsParameters.oVMull.StartX - AReduction.XCenter) / AReduction.MullRadius)
                            Else
                                fStartAngle = Math.PI - Math.Acos((AReduction.XCenter - ShapeMullBetweenWindowsetsParameters.oVMull.StartX - ShapeMullBetweenWindowsetsParameters.oVMull.Width) / AReduction.MullRadius)
                                fEndAngle = Math.PI - Math.Acos((AReduction.XCenter - ShapeMullBetweenWindowsetsParameters.oVMull.StartX) / AReduction.MullRadius)
                            End If

                            AReduction.StartAngle = CType(fStartAngle, Single)
                            ' EndAngle holds the sweep, not the end angle; in the example above it
                            ' is about 0.112 radians.
                            AReduction.EndAngle = CType(fEndAngle - fStartAngle, Single)
                            ShapeMullBetweenWindowsetsParameters.oVMull.SetShape(AReduction)
                        End If 'check for radii
                        'end trimming case Arch
                    Case GeneralShapeTypes.Roof
                        Dim fEndX As Single = 0.0
                        Dim fStartX As Single = 0
                        Dim fAngle As Single = 0
                        Dim bPitchEqual As Boolean = False
                        Dim oSegmentLine As LineSegment = Nothing
                        Dim iFrameFacing As FacingTypes = FacingTypes.Straight
                        Dim fLeftPitchAngle As Single
                        Dim fRightPitchAngle As Single

                        fEndX = 0.0
                        fStartX = 0
                        fAngle = 0
                        fRightPitchAngle = 0
                        fLeftPitchAngle = 0

                        iFrameFacing = FacingTypes.Straight
                        fEndX = oLastLeftWindow.EndX
                        fStartX = oFirstRightWindow.StartX
                        ' The segment runs from the left window's right edge at the left end Y to
                        ' the right window's left edge at the right end Y; these are still
                        ' absolute Y values here. A positive angle sets Right facing, a negative
                        ' one Left, and zero stays Straight.
                        oSegmentLine = New LineSegment(fEndX, ShapeMullBetweenWindowsetsParameters.fLeftEndY, fStartX, ShapeMullBetweenWindowsetsParameters.fRightEndY)
                        fAngle = oSegmentLine.CalculateAngle()

                        If fAngle > 0 Then
                            iFrameFacing = FacingTypes.Right
                        ElseIf fAngle < 0 Then
                            iFrameFacing = FacingTypes.Left
                        End If

                        'check the angles
                        fLeftPitchAngle = oFirstRightWindow.Dimensions("Frame Pitch Angle").Value
                        fRightPitchAngle = oLastLeftWindow.Dimensions("Frame Pitch Angle").Value
                        bPitchEqual = False
                        '  check the angle. The angles should be equal to each other or opposite to each other 
                        'and equal to the absolute value of segment angle
                        If Math.Abs(Math.Abs(fAngle) - fRightPitchAngle) < ShapeMullBetweenWindowsetsParameters.AngleTolerance AndAlso
                            Math.Abs(Math.Abs(fAngle) - fLeftPitchAngle) < ShapeMullBetweenWindowsetsParameters.AngleTolerance Then

                            bPitchEqual = True
                        End If
                        If oFirstRightWindow.Facing = FacingTypes.Left AndAlso
                            oLastLeftWindow.Facing = FacingTypes.Right AndAlso
                            Math.Abs(Math.Abs(fRightPitchAngle) - Math.Abs(fLeftPitchAngle)) < ShapeMullBetweenWindowsetsParameters.AngleTolerance Then
                            bPitchEqual = True
                        End If
                        If bPitchEqual = True Then 'check for equal Roofs
                            Select Case iFrameFacing 'switch orientation of frame
                                Case FacingTypes.Right, FacingTypes.Left
                                    Dim fTallSide As Single = 0
                                    Dim fShortSide As Single = 0

                                    ' The sloped case converts the ends to heights above StartY
                                    ' here. The Straight case below subtracts StartY itself.
                                    ShapeMullBetweenWindowsetsParameters.fLeftEndY -= ShapeMullBetweenWindowsetsParameters.oVMull.StartY
                                    ShapeMullBetweenWindowsetsParameters.fRightEndY -= ShapeMullBetweenWindowsetsParameters.oVMull.StartY


                                    ' For a sloped join the taller end becomes the slope's tall
                                    ' side, whichever side it is on.
                                    fTallSide = Math.Max(ShapeMullBetweenWindowsetsParameters.fLeftEndY, ShapeMullBetweenWindowsetsParameters.fRightEndY)
                                    fShortSide = Math.Min(ShapeMullBetweenWindowsetsParameters.fLeftEndY, ShapeMullBetweenWindowsetsParameters.fRightEndY)
                                    Dim ARoofReduction As New Mull.Slope()
                                    ARoofReduction.Facing = iFrameFacing
                                    ARoofReduction.TallSide = fTallSide
                                    ARoofReduction.ShortSide = fShortSide
                                    ShapeMullBetweenWindowsetsParameters.oVMull.SetShape(ARoofReduction)
                                Case FacingTypes.Straight
                                    Dim oPeakPitchPoint As Mull.PointTop = Nothing
                                    Dim fPitchAngleWS As Single = 0
                                    Dim fWSHalfWidth As Single = 0
                                    Dim fTempPeakHeight As Single = 0
                                    fPitchAngleWS = fLeftPitchAngle
                                    fWSHalfWidth = ShapeMullBetweenWindowsetsParameters.oVMull.Width / 2
                                    ' The peak rise is tan(pitch) times half the mull width, with
                                    ' Math.Tan taking radians. Example: pitch 0.5 and width 4 give
                                    ' tan(0.5) * 2, about 1.093.
                                    fTempPeakHeight = CSng(Math.Tan(fPitchAngleWS) * fWSHalfWidth)
                                    oPeakPitchPoint = New Mull.PointTop()
                                    oPeakPitchPoint.LeftHeight = ShapeMullBetweenWindowsetsParameters.fLeftEndY - ShapeMullBetweenWindowsetsParameters.oVMull.StartY
                                    oPeakPitchPoint.RightHeight = ShapeMullBetweenWindowsetsParameters.fRightEndY - ShapeMullBetweenWindowsetsParameters.oVMull.StartY
                                    oPeakPitchPoint.PeakHeight = fTempPeakHeight
                                    oPeakPitchPoint.Width = ShapeMullBetweenWindowsetsParameters.oVMull.Value

                                    ShapeMullBetweenWindowsetsParameters.oVMull.SetShape(oPeakPitchPoint)
                            End Select 'left or right roofs same
                        End If 'roof
                        'end trimming case Roof
                End Select 'windowShape
            End If
        End If

    End Sub

End Class
