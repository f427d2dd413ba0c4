' Rebuilds mull segment state after mulls are regenerated. New segments get IDs, settings and
' answers carried over from an old mull, and segments of one orientation that line up are joined
' back together. MullHelper.ChooseMullToCopyFrom links each current segment to an old mull in
' Params.OldMulls, and that link drives both the ID copying and the settings copying. Merging runs
' in two phases: every pair of same-orientation mulls is tested by ShouldMergeVMulls or
' ShouldMergeHMulls, which end in the neighbor checks, and the approved pairs are then joined
' through MergeSegmentPair while tracking which mulls are already absorbed. Everything reads from
' AfterRegenerateMullsParameters, whose WindowGroup holds the current mulls and windowsets.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Constants
Imports paradigm = WeltaRia

Partial Public Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Prepares one regenerated segment in a fixed order: filtering is rerun, the saved value is
    ''' restored, settings are copied from the source mull, corner-unit mulls are reinitialized, and
    ''' the comparison tolerance is loosened.
    ''' </summary>
    Protected Overridable Sub InitializeMullSegment(ByVal Segment As Mull, ByVal Params As AfterRegenerateMullsParameters)
        'Find the mull that this segment came from (if any)
        Dim MullHelper As New MullHelper(Segment, Params.WindowGroup)
        ' CopyForwardMullIDs makes the same choice, so a segment's ID and its copied settings come
        ' from the same old mull. CopyForwardMullIDs tests this result for Nothing, so it can be
        ' absent.
        Dim OldMull As paradigm.Mull = MullHelper.ChooseMullToCopyFrom(Params.OldMulls)

        'Save settings
        Dim SegmentValue As Single = Segment.Value
        ' Captured before the filtering call so that whatever that call does to the value and its
        ' answer source is undone straight after it.
        Dim SegmentAnsweredBy As AnsweredBy = Segment.AnsweredBy

        'Reset the filtering settings on the Mull
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "MullFiltering", New Object() {Params.WindowGroup, MullHelper.GetWindowsetForSettings, Segment})

        'Restore settings
        Segment.Value = SegmentValue
        Segment.MullValueAnsweredBy = SegmentAnsweredBy

        'Copy settings and answers from the old Mull segment to the new
        MullHelper.FillInSegment(OldMull)

        ' This pass covers every corner-unit windowset in the group, not only the one holding
        ' Segment, so it repeats for each segment initialized. It runs after FillInSegment.
        For Each WS As AWindowset In Params.WindowGroup.WindowSets
            If WS.ProductConfiguration = ProductConfigurations.CornerUnit Then
                For Each Flank As Mull In WS.mulls
                    SharedLibrary.InitializeCornerUnitMulls(Flank, Params.WindowGroup, WS)
                Next Flank
            End If
        Next WS

        'Increase the CompareValueTolerance
        Segment.CompareValueTolerance = 0.0001

        ' The segment's questions get the same 0.0001 tolerance as the segment itself.
        Dim xMullQuestion As ExtensibleMullQuestion
        For Each xMullQuestion In Segment.Questions
            xMullQuestion.CompareValueTolerance = 0.0001
        Next xMullQuestion

    End Sub
#Region " Calculations "

    ''' <summary>
    ''' Gives each current mull the ID of the old mull it came from, but only when no current mull
    ''' already holds that ID. The first mull in list order to claim an old ID wins.
    ''' </summary>
    Protected Sub CopyForwardMullIDs(ByVal Params As AfterRegenerateMullsParameters)
        Dim ExpectedCapacity As Integer = Params.OldMulls.Count + Params.WindowGroup.mulls.Count
        Dim MullsWithIDs As New List(Of Guid)(ExpectedCapacity)

        'Fill in all of the current IDs
        For Each Mull As paradigm.Mull In Params.WindowGroup.mulls
            ' Seeding the list with every current ID keeps an old ID from being copied onto a mull
            ' while another current mull still carries it.
            MullsWithIDs.Add(Mull.MullID)
        Next Mull

        For Each Mull As paradigm.Mull In Params.WindowGroup.mulls
            Dim MullHelper As New MullHelper(Mull, Params.WindowGroup)
            Dim OldMull As paradigm.Mull = MullHelper.ChooseMullToCopyFrom(Params.OldMulls)

            ' If M1 and M2 both trace back to old mull O, then M1, being earlier in the list,
            ' takes O's ID. M2 keeps its own ID, because O's ID is now in MullsWithIDs. A replaced
            ' ID stays in the list, so it is not handed out again either.
            If OldMull IsNot Nothing AndAlso MullsWithIDs.Contains(OldMull.MullID) = False Then
                Mull.MullID = OldMull.MullID
                MullsWithIDs.Add(OldMull.MullID)
            End If
        Next Mull
    End Sub

    ''' <summary>
    ''' Joins collinear segments of one orientation. Pairs are approved first and merged afterwards,
    ''' so the merge tests always see the segments as they were before any merging.
    ''' </summary>
    Protected Sub MergeMullSegments(ByVal Params As AfterRegenerateMullsParameters, ByVal Orientation As MullOrientations)
        Dim Mulls As MullList = Params.WindowGroup.mulls.FilterByOrientation(Orientation)

        ' Returns with fewer than two mulls, and also when every mull in the group has this
        ' orientation. So merging only happens when both orientations are present.
        If Mulls.Count < 2 Then Exit Sub
        If Mulls.Count = Params.WindowGroup.mulls.Count Then Exit Sub

        ' Mulls.Count - 1 is only the starting capacity; the lists grow if more pairs are
        ' approved.
        Dim MullsToKeep As New MullList(Mulls.Count - 1)
        Dim MullsToDiscard As New MullList(Mulls.Count - 1)

        ' Each unordered pair is visited once, so n mulls give n(n-1)/2 tests; four mulls give
        ' six.
        For MullIndex As Integer = 0 To Mulls.Count - 2
            For SecondMullIndex As Integer = MullIndex + 1 To Mulls.Count - 1
                Dim FirstMull As paradigm.Mull = Mulls(MullIndex)
                Dim SecondMull As paradigm.Mull = Mulls(SecondMullIndex)

                'Choose which mull should be the top/left one
                Dim ShouldMerge As Boolean
                ' The mull with the smaller StartY (vertical) or StartX (horizontal) is passed
                ' first to the test and becomes the one kept, whatever its position in the list.
                If Orientation = MullOrientations.Vertical Then
                    If FirstMull.StartY > SecondMull.StartY Then
                        FirstMull = Mulls(SecondMullIndex)
                        SecondMull = Mulls(MullIndex)
                    End If
                    ShouldMerge = ShouldMergeVMulls(FirstMull, SecondMull, Params)
                Else
                    If FirstMull.StartX > SecondMull.StartX Then
                        FirstMull = Mulls(SecondMullIndex)
                        SecondMull = Mulls(MullIndex)
                    End If
                    ShouldMerge = ShouldMergeHMulls(FirstMull, SecondMull, Params)
                End If

                'If the mulls can be merged
                If ShouldMerge Then
                    ' The two lists stay index-aligned: entry i of each forms one approved pair. A
                    ' mull may appear in several pairs.
                    MullsToKeep.Add(FirstMull)
                    MullsToDiscard.Add(SecondMull)
                End If
            Next SecondMullIndex
        Next MullIndex

        ' Maps each absorbed mull to the mull it was merged into.
        Dim MergedMulls As New Dictionary(Of paradigm.Mull, paradigm.Mull)(MullsToKeep.Count)

        'Merge the mulls
        For MullIndex As Integer = 0 To MullsToKeep.Count - 1
            Dim MullToKeep As paradigm.Mull = MullsToKeep(MullIndex)
            Dim MullToDiscard As paradigm.Mull = MullsToDiscard(MullIndex)

            'Make sure we're not going to try to merge something into or from a mull that has already been merged away
            Do While MergedMulls.ContainsKey(MullToKeep)
                MullToKeep = MergedMulls.Item(MullToKeep)
            Loop
            Do While MergedMulls.ContainsKey(MullToDiscard)
                MullToDiscard = MergedMulls.Item(MullToDiscard)
            Loop

            'Make sure that the "DiscardMull" is going to get merged into the "KeepMull"
            If ReferenceEquals(MullToKeep, MullToDiscard) = False Then
                MergeSegmentPair(MullToKeep, MullToDiscard, Params.WindowGroup)
                MergedMulls.Add(MullToDiscard, MullToKeep)
            End If
        Next MullIndex
    End Sub

    Protected Overridable Function ShouldMergeVMulls(ByVal LowerMull As paradigm.Mull, ByVal UpperMull As paradigm.Mull, ByVal Params As AfterRegenerateMullsParameters) As Boolean
        'For international metric (metric simple) accounts we use the tolerance of 1/100 of an inch, which should be sufficient without causing issues.
        Dim IsMetricSimple As Boolean = (DataAccess.BackendMeasurementType = 0)
        ' The default tolerance is a thousand times tighter than the relaxed one, and it is used
        ' for every other BackendMeasurementType.
        Dim RelaxMullMerge As Single = 0.00001F
        If IsMetricSimple = True Then
            RelaxMullMerge = 0.01F
        End If

        ' Vertical segments must sit at the same StartX and have the same Value to count as one
        ' continuous mull.
        If GeneralMath.EqualWithinTolerance(LowerMull.StartX, UpperMull.StartX, RelaxMullMerge) = False Then Return False
        If GeneralMath.EqualWithinTolerance(LowerMull.Value, UpperMull.Value, RelaxMullMerge) = False Then Return False

        ' Type, selected option and current answer must all match, so differently configured
        ' segments are never joined.
        If LowerMull.MullType <> UpperMull.MullType Then Return False
        If LowerMull.SameSelectedOption(UpperMull) = False Then Return False

        If LowerMull.SameCurrentAnswer(UpperMull) = False Then Return False

        'For dead/blank regions, we don't want to merge mulls between non-verticality-joined regions
        Dim WindowSets As WindowSetList = Params.WindowGroup.GetWindowsetsContainingMull(LowerMull)
        ' Only windowsets containing LowerMull are checked. Any non-trapezoidal one blocks the
        ' merge, and the check passes when none contain it.
        For Each Window As AWindowset In WindowSets
            If Window.Shape <> WindowTypes.Trapezoidal Then
                Return False
            End If
        Next Window

        Return AreVMullsNeighbors(LowerMull, UpperMull, Params.WindowGroup)
    End Function

    ''' <summary>
    ''' Same tests as ShouldMergeVMulls, with StartY as the alignment coordinate, but without the
    ''' windowset shape check.
    ''' </summary>
    Protected Overridable Function ShouldMergeHMulls(ByVal LeftMull As paradigm.Mull, ByVal RightMull As paradigm.Mull, ByVal Params As AfterRegenerateMullsParameters) As Boolean
        Dim IsMetricSimple As Boolean = (DataAccess.BackendMeasurementType = 0)
        Dim RelaxMullMerge As Single = 0.00001F
        If IsMetricSimple = True Then
            RelaxMullMerge = 0.01F
        End If

        If GeneralMath.EqualWithinTolerance(LeftMull.StartY, RightMull.StartY, RelaxMullMerge) = False Then Return False
        If GeneralMath.EqualWithinTolerance(LeftMull.Value, RightMull.Value, RelaxMullMerge) = False Then Return False

        If LeftMull.MullType <> RightMull.MullType Then Return False
        If LeftMull.SameSelectedOption(RightMull) = False Then Return False

        If LeftMull.SameCurrentAnswer(RightMull) = False Then Return False

        Return AreHMullsNeighbors(LeftMull, RightMull, Params.WindowGroup)
    End Function

    Protected Overridable Function AreVMullsNeighbors(ByVal LowerMull As paradigm.Mull, ByVal UpperMull As paradigm.Mull, ByVal WG As paradigm.AWindowGroup) As Boolean
        'Make sure the mulls are at least partially edge to edge
        If LowerMull.SharesLeftWindow(UpperMull) = False AndAlso LowerMull.AreLeftWindowsHorizontallyMulled(UpperMull) = False Then Return False
        ' Each side needs either a shared window or windows joined by a horizontal mull. Failing
        ' on either side rejects the pair.
        If LowerMull.SharesRightWindow(UpperMull) = False AndAlso LowerMull.AreRightWindowsHorizontallyMulled(UpperMull) = False Then Return False

        'We don't want to merge a mull if there is another mull between the lower and upper mull
        For Each LeftWindow As IMulled In LowerMull.LeftWindows
            ' A third mull on any of these windows blocks the merge when it starts after LowerMull
            ' starts and ends before UpperMull ends. For example, with Lower at Y 0..30 and Upper
            ' at 40..70, another mull at 32..38 blocks them. The windows of both mulls on both
            ' sides are scanned.
            For Each OtherMull As paradigm.Mull In LeftWindow.RightMulls
                If ReferenceEquals(OtherMull, LowerMull) = False And ReferenceEquals(OtherMull, UpperMull) = False Then
                    If LowerMull.StartY < OtherMull.StartY And OtherMull.EndY < UpperMull.EndY Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next LeftWindow
        For Each LeftWindow As IMulled In UpperMull.LeftWindows
            For Each OtherMull As paradigm.Mull In LeftWindow.RightMulls
                If ReferenceEquals(OtherMull, LowerMull) = False And ReferenceEquals(OtherMull, UpperMull) = False Then
                    If LowerMull.StartY < OtherMull.StartY And OtherMull.EndY < UpperMull.EndY Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next LeftWindow

        For Each RightWindow As IMulled In LowerMull.RightWindows
            For Each OtherMull As paradigm.Mull In RightWindow.LeftMulls
                If ReferenceEquals(OtherMull, LowerMull) = False And ReferenceEquals(OtherMull, UpperMull) = False Then
                    If LowerMull.StartY < OtherMull.StartY And OtherMull.EndY < UpperMull.EndY Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next RightWindow
        For Each RightWindow As IMulled In UpperMull.RightWindows
            For Each OtherMull As paradigm.Mull In RightWindow.LeftMulls
                If ReferenceEquals(OtherMull, LowerMull) = False And ReferenceEquals(OtherMull, UpperMull) = False Then
                    If LowerMull.StartY < OtherMull.StartY And OtherMull.EndY < UpperMull.EndY Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next RightWindow

        'Make sure there is no other windowset in-between the lower and upper mull
        Dim MinY As Single = LowerMull.EndY + 0.00001F
        ' The gap is shrunk by 0.00001 on each edge so windowsets only touching its border don't
        ' count. Mulls meeting end to end, such as Lower ending at 30 and Upper starting at 30,
        ' give MaxY below MinY and skip the scan.
        Dim MaxY As Single = UpperMull.StartY - 0.00001F
        Dim LeftX As Single = Math.Min(LowerMull.StartX, UpperMull.StartX) + 0.00001F
        Dim RightX As Single = Math.Max(LowerMull.EndX, UpperMull.EndX) - 0.00001F
        If RightX > LeftX AndAlso MaxY > MinY Then
            For Each Window As AWindowset In WG.WindowSets
                If Window.OverlapsY(MinY, MaxY) AndAlso Window.OverlapsX(LeftX, RightX) Then
                    ' A windowset inside the gap is allowed only if it borders either mull, or if
                    ' MullsWithinWindowSet finds that every window next to either mull belongs to
                    ' it.
                    If LowerMull.LeftWindowSets.Contains(Window) = False And LowerMull.RightWindowSets.Contains(Window) = False Then
                        If UpperMull.LeftWindowSets.Contains(Window) = False And UpperMull.RightWindowSets.Contains(Window) = False Then
                            If MullsWithinWindowSet(Window, LowerMull, UpperMull) = False Then Return False
                        End If
                    End If
                End If
            Next Window
        End If

        Return True
    End Function

    ''' <summary>
    ''' Horizontal counterpart of AreVMullsNeighbors, with top/bottom windows in place of left/right
    ''' and X in place of Y.
    ''' </summary>
    Protected Overridable Function AreHMullsNeighbors(ByVal LeftMull As paradigm.Mull, ByVal RightMull As paradigm.Mull, ByVal WG As paradigm.AWindowGroup) As Boolean
        'Make sure the mulls are at least partially edge to edge
        If LeftMull.SharesTopWindow(RightMull) = False AndAlso LeftMull.AreTopWindowsVerticallyMulled(RightMull) = False Then Return False
        If LeftMull.SharesBottomWindow(RightMull) = False AndAlso LeftMull.AreBottomWindowsVerticallyMulled(RightMull) = False Then Return False

        'We don't want to merge a mull if there is another mull between the left and right mull
        For Each BottomWindow As IMulled In LeftMull.BottomWindows
            ' A third mull on these windows blocks the merge when it starts after LeftMull starts
            ' and ends before RightMull ends in X.
            For Each OtherMull As paradigm.Mull In BottomWindow.TopMulls
                If ReferenceEquals(OtherMull, LeftMull) = False And ReferenceEquals(OtherMull, RightMull) = False Then
                    If LeftMull.StartX < OtherMull.StartX And OtherMull.EndX < RightMull.EndX Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next BottomWindow
        For Each BottomWindow As IMulled In RightMull.BottomWindows
            For Each OtherMull As paradigm.Mull In BottomWindow.TopMulls
                If ReferenceEquals(OtherMull, LeftMull) = False And ReferenceEquals(OtherMull, RightMull) = False Then
                    If LeftMull.StartX < OtherMull.StartX And OtherMull.EndX < RightMull.EndX Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next BottomWindow

        For Each TopWindow As IMulled In LeftMull.TopWindows
            For Each OtherMull As paradigm.Mull In TopWindow.BottomMulls
                If ReferenceEquals(OtherMull, LeftMull) = False And ReferenceEquals(OtherMull, RightMull) = False Then
                    If LeftMull.StartX < OtherMull.StartX And OtherMull.EndX < RightMull.EndX Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next TopWindow
        For Each TopWindow As IMulled In RightMull.TopWindows
            For Each OtherMull As paradigm.Mull In TopWindow.BottomMulls
                If ReferenceEquals(OtherMull, LeftMull) = False And ReferenceEquals(OtherMull, RightMull) = False Then
                    If LeftMull.StartX < OtherMull.StartX And OtherMull.EndX < RightMull.EndX Then
                        Return False
                    End If
                End If
            Next OtherMull
        Next TopWindow

        'Make sure there is no other windowset in-between the left and right mull
        Dim MaxX As Single = LeftMull.EndX + 0.00001F
        ' MaxX holds the gap's left edge and MinX its right edge, each moved 0.00001 inward, so
        ' the scan runs only when MinX exceeds MaxX.
        Dim MinX As Single = RightMull.StartX - 0.00001F
        Dim TopY As Single = Math.Min(LeftMull.StartY, RightMull.StartY) + 0.00001F
        Dim BottomY As Single = Math.Max(LeftMull.EndY, RightMull.EndY) - 0.00001F
        If MinX > MaxX AndAlso BottomY > TopY Then
            For Each Window As AWindowset In WG.WindowSets
                If Window.OverlapsX(MaxX, MinX) AndAlso Window.OverlapsY(TopY, BottomY) Then
                    If LeftMull.BottomWindowSets.Contains(Window) = False AndAlso LeftMull.TopWindowSets.Contains(Window) = False Then
                        If RightMull.BottomWindowSets.Contains(Window) = False AndAlso RightMull.TopWindowSets.Contains(Window) = False Then
                            If MullsWithinWindowSet(Window, LeftMull, RightMull) = False Then Return False
                        End If
                    End If
                End If
            Next Window
        End If

        Return True
    End Function

    ''' <summary>
    ''' Gathers every window touching either mull on any side, without duplicates. Returns True only
    ''' if all of them belong to sourceWindowset, and an empty set gives True.
    ''' </summary>
    Private Function MullsWithinWindowSet(ByVal sourceWindowset As AWindowset, ByVal firstMull As paradigm.Mull, ByVal secondMull As paradigm.Mull) As Boolean
        Dim combinedConnectingWindows As MulledList = New MulledList()
        combinedConnectingWindows.AddRangeUnique(firstMull.TopWindows)
        combinedConnectingWindows.AddRangeUnique(firstMull.BottomWindows)
        combinedConnectingWindows.AddRangeUnique(secondMull.TopWindows)
        combinedConnectingWindows.AddRangeUnique(secondMull.BottomWindows)
        combinedConnectingWindows.AddRangeUnique(firstMull.LeftWindows)
        combinedConnectingWindows.AddRangeUnique(firstMull.RightWindows)
        combinedConnectingWindows.AddRangeUnique(secondMull.LeftWindows)
        combinedConnectingWindows.AddRangeUnique(secondMull.RightWindows)
        For Each connectedWindow As AWindow In combinedConnectingWindows
            If sourceWindowset.Windows.Contains(connectedWindow) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The joining itself is done by a MullHelper built around the surviving mull.
    ''' MergeMullSegments records the discarded mull as absorbed only after this returns.
    ''' </summary>
    Protected Overridable Sub MergeSegmentPair(ByVal MullToKeep As paradigm.Mull, ByVal MullToDiscard As paradigm.Mull, ByVal WG As paradigm.AWindowGroup)
        Dim MullHelper As New MullHelper(MullToKeep, WG)
        MullHelper.MergeSegmentPair(MullToDiscard)
    End Sub

#End Region

End Class
