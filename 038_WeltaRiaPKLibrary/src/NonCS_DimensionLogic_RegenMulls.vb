Option Strict Off
Option Explicit On 

Imports WeltaRia
Imports ZALDETIA.DataServices
Imports SharedLibrary
Imports ZALDETIA.CommonLibrary
Imports SharedLibrary.QnAHelpers
Imports DorroTo


Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Regen Mull Helper Functions "

    ''' <summary>
    ''' Builds the crossings between windows in the group by looking from each window toward its
    ''' bottom-right, bottom-left, top-left and top-right corners. A candidate is kept only when
    ''' enough mull slots fill and the mulls on both sides are neighbours. The same crossing can be
    ''' found from more than one window.
    ''' </summary>
    Protected Function GetAllIntersections(ByVal WG As AWindowGroup) As MullIntersectionList
        Dim Windows As WindowList
        Dim NewMullIntersection As MullIntersection
        Dim AllIntersections As New MullIntersectionList

        'Create a windowlist from all windows in the group
        Windows = WG.GetAllWindows()

        'First create all of the windows intersections from windows
        For Each W As AWindow In Windows
            Dim WindowsMulledToRight As WindowList
            Dim WindowsMulledToLeft As WindowList
            Dim WindowsMulledToBottom As WindowList
            Dim WindowsMulledToTop As WindowList
            Dim MulledToBottomOfRight As WindowList
            Dim MulledToBottomOfLeft As WindowList
            Dim MulledToRightOfTop As WindowList
            Dim MulledToLeftOfTop As WindowList

            WindowsMulledToRight = W.GetWindowsMulledToRight
            WindowsMulledToLeft = W.GetWindowsMulledToLeft
            WindowsMulledToBottom = W.GetWindowsMulledToBottom
            ' The If tests below treat a non-zero Count as True.
            WindowsMulledToTop = W.GetWindowsMulledToTop

            'Find all of the windows at the bottom of the current window
            If WindowsMulledToBottom.Count AndAlso WindowsMulledToRight.Count Then

                'Find all intersections to the bottom right
                For Each RightWindow As AWindow In WindowsMulledToRight
                    MulledToBottomOfRight = RightWindow.GetWindowsMulledToBottom
                    For Each BottomWindow As AWindow In MulledToBottomOfRight
                        If WindowsMulledToBottom.Contains(BottomWindow) Then
                            NewMullIntersection = New MullIntersection
                            NewMullIntersection.UpperLeftWindow = W
                            NewMullIntersection.UpperRightWindow = RightWindow
                            NewMullIntersection.LowerLeftWindow = BottomWindow
                            ' One BottomWindow sits under both W and RightWindow, so it fills both
                            ' lower slots and there is no lower vertical mull at this crossing.
                            NewMullIntersection.LowerRightWindow = BottomWindow
                            NewMullIntersection.FillMullsFromWindows()
                            'Make sure that we actually have an intersection and not just a run away mull
                            If NewMullIntersection.MullPropertyCount > 2 Then
                                'Now make sure that we have not run away underneath another window in the set
                                'perform this check only one level deep, hence the use of overlap and not contains
                                'and make sure that it also goes from right to left
                                If AreHMullsNeighbors(NewMullIntersection.LeftHMull, NewMullIntersection.RightHMull, WG) Then
                                    AllIntersections.Add(NewMullIntersection)
                                    ' Exit For leaves the BottomWindow loop, so once a three-slot
                                    ' crossing is accepted, the four-window search below is
                                    ' skipped for this BottomWindow and any later ones under the
                                    ' same RightWindow.
                                    Exit For
                                End If
                            End If
                        End If

                        'This check has been changed to dig deeper and consider entire window sets like halfs and tee-halfs
                        'so that intelligent action for mulling can be performed.
                        Dim MulledToBottomOfBottom As WindowList
                        ' The windows left of BottomWindow that are also mulled under W supply the
                        ' lower-left window, giving a full four-window crossing.
                        MulledToBottomOfBottom = BottomWindow.GetWindowsMulledToLeft
                        For Each WUnderBottom As AWindow In WindowsMulledToBottom
                            If MulledToBottomOfBottom.Contains(WUnderBottom) Then
                                NewMullIntersection = New MullIntersection
                                NewMullIntersection.UpperLeftWindow = W
                                NewMullIntersection.UpperRightWindow = RightWindow
                                NewMullIntersection.LowerLeftWindow = WUnderBottom
                                NewMullIntersection.LowerRightWindow = BottomWindow
                                NewMullIntersection.FillMullsFromWindows()
                                'Make sure that we actually have an intersection and not just a run away mull
                                If NewMullIntersection.MullPropertyCount = 4 Then
                                    'Now make sure that we have not run away underneath another window in the set
                                    'perform this check only one level deep, hence the use of overlap and not contains
                                    'and make sure that it also goes from right to left
                                    If AreHMullsNeighbors(NewMullIntersection.LeftHMull, NewMullIntersection.RightHMull, WG) = False Then Continue For
                                    If AreVMullsNeighbors(NewMullIntersection.LowerVMull, NewMullIntersection.UpperVMull, WG) = False Then Continue For
                                    'Need to protect against the case where either a window is inside a window set, or 
                                    'a mull is underneath a mull that overlaps it entirely in one direction but is not neighbors with it
                                    'added GeneralMath.EqualWithinFiveDecimals statment so that center mullions only do 1 loop
                                    If NewMullIntersection.VMullContinues = False AndAlso _
                                       (NewMullIntersection.LowerVMull.OverlapsX(NewMullIntersection.UpperVMull.StartX, NewMullIntersection.UpperVMull.EndX) = False _
                                       AndAlso GeneralMath.EqualWithinFiveDecimals(NewMullIntersection.LowerVMull.StartX, NewMullIntersection.UpperVMull.StartX) = False) Then Continue For
                                    If NewMullIntersection.HMullContinues = False AndAlso _
                                       NewMullIntersection.LeftHMull.OverlapsY(NewMullIntersection.RightHMull.StartY, NewMullIntersection.RightHMull.EndY) = False _
                                       AndAlso GeneralMath.EqualWithinFiveDecimals(NewMullIntersection.LeftHMull.StartY, NewMullIntersection.RightHMull.StartY) = False Then Continue For

                                    AllIntersections.Add(NewMullIntersection)
                                End If
                            End If
                        Next
                    Next
                Next


                'Find all intersections to the bottom left
                For Each LeftWindow As AWindow In WindowsMulledToBottom
                    MulledToBottomOfLeft = LeftWindow.GetWindowsMulledToRight
                    For Each BottomWindow As AWindow In MulledToBottomOfLeft
                        If WindowsMulledToRight.Contains(BottomWindow) Then
                            'Make sure that we actually have an intersection and not just a run away mull
                            NewMullIntersection = New MullIntersection
                            NewMullIntersection.UpperLeftWindow = W
                            NewMullIntersection.UpperRightWindow = BottomWindow
                            NewMullIntersection.LowerLeftWindow = LeftWindow
                            NewMullIntersection.LowerRightWindow = BottomWindow
                            NewMullIntersection.FillMullsFromWindows()
                            If NewMullIntersection.MullPropertyCount > 2 Then
                                'Now make sure that we have not run away underneath another window in the set
                                'perform this check only one level deep, hence the use of overlap and not contains
                                'and make sure that it also goes from bottom to top
                                If AreVMullsNeighbors(NewMullIntersection.LowerVMull, NewMullIntersection.UpperVMull, WG) Then
                                    AllIntersections.Add(NewMullIntersection)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Next
            End If


            'Find all of the windows at the top of the current window
            If WindowsMulledToTop.Count AndAlso WindowsMulledToLeft.Count Then
                'Find all intersections to the Top left
                For Each LeftWindow As AWindow In WindowsMulledToTop
                    MulledToLeftOfTop = LeftWindow.GetWindowsMulledToLeft
                    For Each TopWindow As AWindow In MulledToLeftOfTop
                        If WindowsMulledToLeft.Contains(TopWindow) Then
                            'Make sure that we actually have an intersection and not just a run away mull
                            NewMullIntersection = New MullIntersection
                            NewMullIntersection.UpperLeftWindow = TopWindow
                            NewMullIntersection.UpperRightWindow = LeftWindow
                            NewMullIntersection.LowerLeftWindow = TopWindow
                            NewMullIntersection.LowerRightWindow = W
                            NewMullIntersection.FillMullsFromWindows()
                            If NewMullIntersection.MullPropertyCount > 2 Then
                                'Now make sure that we have not run away underneath another window in the set
                                'perform this check only one level deep, hence the use of overlap and not contains
                                'and make sure that it also goes from bottom to top
                                If AreVMullsNeighbors(NewMullIntersection.LowerVMull, NewMullIntersection.UpperVMull, WG) Then
                                    AllIntersections.Add(NewMullIntersection)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            'Find all intersections to the Top right
            If WindowsMulledToTop.Count AndAlso WindowsMulledToRight.Count Then
                For Each RightWindow As AWindow In WindowsMulledToRight
                    MulledToRightOfTop = RightWindow.GetWindowsMulledToTop
                    For Each TopWindow As AWindow In MulledToRightOfTop
                        If WindowsMulledToTop.Contains(TopWindow) Then
                            'Make sure that we actually have an intersection and not just a run away mull
                            NewMullIntersection = New MullIntersection
                            NewMullIntersection.UpperLeftWindow = TopWindow
                            NewMullIntersection.UpperRightWindow = TopWindow
                            NewMullIntersection.LowerLeftWindow = W
                            NewMullIntersection.LowerRightWindow = RightWindow
                            NewMullIntersection.FillMullsFromWindows()
                            If NewMullIntersection.MullPropertyCount > 2 Then
                                'Now make sure that we have not run away underneath another window in the set
                                'perform this check only one level deep, hence the use of overlap and not contains
                                'and make sure that it also goes from right to left
                                If AreHMullsNeighbors(NewMullIntersection.LeftHMull, NewMullIntersection.RightHMull, WG) Then
                                    AllIntersections.Add(NewMullIntersection)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next


        GetAllIntersections = AllIntersections
    End Function

    Protected Overridable Sub ApplyMullIntersectionActions(ByVal Intersections As MullIntersectionList, ByVal Params As AfterRegenerateMullsParameters)
        Dim I As Integer

        Dim OldMulls As MullList
        Dim VertMulls As MullList
        Dim HorizMulls As MullList
        Dim OuterBounds As RenderControl.ZALDETIARectangleF
        Dim CurrentIntersection As MullIntersection
        Dim FinalMull As Mull
        Dim InnerBounds As RenderControl.ZALDETIARectangleF

        'Determine given the intersection data objects what 
        'actions need to happen
        For I = 0 To Intersections.Count - 1
            CurrentIntersection = Intersections.Item(I)
            ' This relies on MullTypeForFill and Action having already been set by
            ' DetermineIntersectionAction for this intersection.
            OldMulls = CurrentIntersection.GetMullsOfType(CurrentIntersection.MullTypeForFill)
            VertMulls = OldMulls.FilterByOrientation(MullOrientations.Vertical)
            HorizMulls = OldMulls.FilterByOrientation(MullOrientations.Horizontal)

            ' And binds tighter than Or, so this reads (no vertical And no horizontal mulls of the
            ' fill type) Or fewer than three mull slots filled. With Option Strict Off, comparing
            ' Count to False compares it with 0. This guard is also what keeps the Item(0) calls
            ' below from running on an empty list.
            If VertMulls.Count = False And HorizMulls.Count = False Or CurrentIntersection.MullPropertyCount < 3 Then
                CurrentIntersection.Action = MullIntersectionActions.DoNothing
            End If
            FinalMull = Nothing

            Select Case CurrentIntersection.Action
                Case MullIntersectionActions.UseFromOldMulls_SmallestDimension
                    Dim TestMull As Mull
                    Dim CheckMull As Mull
                    Dim MullDim As Single
                    Dim MullMinDim As Single
                    Dim J As Integer

                    TestMull = OldMulls.Item(0)
                    If TestMull.MullOrientation = MullOrientations.Vertical Then
                        ' A mull's length is measured along its run: Height for vertical mulls,
                        ' Width for horizontal ones. On ties the earlier mull in the list is kept.
                        MullMinDim = TestMull.Height
                    Else
                        MullMinDim = TestMull.Width
                    End If

                    For J = 1 To OldMulls.Count - 1
                        CheckMull = OldMulls.Item(J)
                        If CheckMull.MullOrientation = MullOrientations.Vertical Then
                            MullDim = CheckMull.Height
                        Else
                            MullDim = CheckMull.Width
                        End If

                        If MullDim < MullMinDim Then
                            MullMinDim = MullDim
                            TestMull = CheckMull
                        End If
                    Next
                    FinalMull = TestMull

                Case MullIntersectionActions.UseFromOldMulls_BiggestDimension
                    Dim TestMull As Mull
                    Dim CheckMull As Mull
                    Dim MullDim As Single
                    Dim MullBiggestDim As Single
                    Dim J As Integer

                    TestMull = OldMulls.Item(0)
                    If TestMull.MullOrientation = MullOrientations.Vertical Then
                        MullBiggestDim = TestMull.Height
                    Else
                        MullBiggestDim = TestMull.Width
                    End If

                    For J = 1 To OldMulls.Count - 1
                        CheckMull = OldMulls.Item(J)
                        If CheckMull.MullOrientation = MullOrientations.Vertical Then
                            MullDim = CheckMull.Height
                        Else
                            MullDim = CheckMull.Width
                        End If

                        If MullDim > MullBiggestDim Then
                            MullBiggestDim = MullDim
                            TestMull = CheckMull
                        End If
                    Next
                    FinalMull = TestMull

                Case MullIntersectionActions.UseFromOldMulls_Horizontal
                    If HorizMulls.Count > 0 Then
                        FinalMull = HorizMulls.Item(0)
                    Else
                        FinalMull = VertMulls.Item(0)
                    End If

                Case MullIntersectionActions.UseFromOldMulls_Vertical
                    If VertMulls.Count > 0 Then
                        FinalMull = VertMulls.Item(0)
                    Else
                        FinalMull = HorizMulls.Item(0)
                    End If

                Case MullIntersectionActions.UseFromOldMulls_OrientationTowardsContin
                    ' Not applies to the whole comparison, so this means HorizMulls.Count <> 0.
                    ' And evaluates both sides without short-circuiting.
                    If Not HorizMulls.Count = False And CurrentIntersection.HMullContinues Then
                        FinalMull = HorizMulls.Item(0)
                    ElseIf Not VertMulls.Count = False And CurrentIntersection.VMullContinues Then
                        FinalMull = VertMulls.Item(0)
                    ElseIf HorizMulls.Count <> 0 Then
                        FinalMull = HorizMulls.Item(0)
                    Else
                        FinalMull = VertMulls.Item(0)
                    End If

            End Select


            'If the mull was null then we do not want to do any trimming
            If FinalMull Is Nothing Then
                ' DoNothing leaves FinalMull as Nothing, so neither splitting nor filling happens
                ' for this intersection.
                Continue For
            End If

            OuterBounds = CurrentIntersection.GetOuterRectangle
            InnerBounds = CurrentIntersection.GetInnerRectangle

            'Trim the mulls of the intersection and other non-processed intersections
            If FinalMull.MullOrientation = MullOrientations.Horizontal And CurrentIntersection.VMullContinues Then
                Dim NHMHelperLeft As New MullHelper(CurrentIntersection.LowerVMull, Params.WindowGroup)

                ' The lower vertical mull is split across the outer rectangle's Y range so the
                ' horizontal mull can run through. The returned piece becomes this intersection's
                ' UpperVMull.
                CurrentIntersection.UpperVMull = NHMHelperLeft.SplitVMull(OuterBounds.StartY, OuterBounds.EndY)


                'Make sure that no other intersection mulls try to process this same mull
                Dim J As Integer
                Dim SubSection As MullIntersection
                For J = I + 1 To Intersections.Count - 1
                    SubSection = Intersections.Item(J)

                    If SubSection.LowerVMull Is CurrentIntersection.LowerVMull Then
                        ' A later intersection still pointing at the split mull is moved to the
                        ' new piece only if its inner rectangle starts beyond this outer
                        ' rectangle. Otherwise it keeps the original piece.
                        If SubSection.GetInnerRectangle.StartY > OuterBounds.StartY Then
                            SubSection.LowerVMull = CurrentIntersection.UpperVMull
                        End If
                    End If

                    If SubSection.UpperVMull Is CurrentIntersection.LowerVMull Then
                        If SubSection.GetInnerRectangle.EndY > OuterBounds.EndY Then
                            SubSection.UpperVMull = CurrentIntersection.UpperVMull
                        End If
                    End If
                Next
            ElseIf FinalMull.MullOrientation = MullOrientations.Vertical And CurrentIntersection.HMullContinues Then
                Dim NVMHelperLower As New MullHelper(CurrentIntersection.LeftHMull, Params.WindowGroup)

                ' Mirror of the vertical case: the left horizontal mull is split over the outer
                ' rectangle's X range and the new piece becomes RightHMull.
                CurrentIntersection.RightHMull = NVMHelperLower.SplitHMull(OuterBounds.StartX, OuterBounds.EndX)


                'Make sure that no other intersection mulls try to process this same mull
                Dim J As Integer
                Dim SubSection As MullIntersection
                For J = I + 1 To Intersections.Count - 1
                    SubSection = Intersections.Item(J)

                    If SubSection.LeftHMull Is CurrentIntersection.LeftHMull Then
                        If SubSection.GetInnerRectangle.StartX > OuterBounds.StartX Then
                            SubSection.LeftHMull = CurrentIntersection.RightHMull
                        End If
                    End If

                    If SubSection.RightHMull Is CurrentIntersection.LeftHMull Then
                        If SubSection.GetInnerRectangle.EndX > OuterBounds.EndX Then
                            SubSection.RightHMull = CurrentIntersection.RightHMull
                        End If
                    End If
                Next

            End If

            'Make sure that we really intend to fill
            If InnerBounds <> OuterBounds Then
                Continue For
            End If

            'We need to fill; set the mull if it isn't found
            If FinalMull.MullOrientation = MullOrientations.Horizontal And CurrentIntersection.HMullContinues = False Then
                'Before we just choose any horizontal mull, make sure that it is of the correct height
                'if not then search for one of the same height (this case only applies to center mullions)
                If InnerBounds.Width <> 0 Then
                    'Check the height
                    If Not GeneralMath.EqualWithinFiveDecimals(InnerBounds.Height, FinalMull.Height) Then
                        'Find one with the same height since we are not going to delete any others
                        'and they are all the same type of center mullion we just need one for the most part
                        FinalMull = Nothing
                        ' No Exit For, so the last horizontal mull with a matching height wins. If
                        ' none matches, FinalMull stays Nothing and nothing is extended.
                        For Each HMull As Mull In HorizMulls
                            If GeneralMath.EqualWithinFiveDecimals(InnerBounds.Height, HMull.Height) Then
                                FinalMull = HMull
                            End If
                        Next

                    End If

                    If Not FinalMull Is Nothing Then
                        With FinalMull
                            .Width += InnerBounds.Width
                            ' When the right mull is extended, moving StartX left by the same
                            ' amount keeps its right end fixed. For example, StartX 40 and Width
                            ' 20 with a gap of 5 become StartX 35 and Width 25, still ending at
                            ' 60.
                            If FinalMull Is CurrentIntersection.RightHMull Then
                                .StartX -= InnerBounds.Width
                            End If
                        End With
                    End If
                End If

            ElseIf FinalMull.MullOrientation = MullOrientations.Vertical And CurrentIntersection.VMullContinues = False AndAlso InnerBounds.Height <> 0 Then
                'Check the Width
                If Not GeneralMath.EqualWithinFiveDecimals(InnerBounds.Width, FinalMull.Width) Then
                    'Find one with the same Width since we are not going to delete any others
                    'and they are all the same type of center mullion we just need one for the most part
                    FinalMull = Nothing
                    For Each VMull As Mull In VertMulls
                        If GeneralMath.EqualWithinFiveDecimals(InnerBounds.Width, VMull.Width) Then
                            FinalMull = VMull
                        End If
                    Next

                End If

                If Not FinalMull Is Nothing Then
                    With FinalMull
                        .Height += InnerBounds.Height
                        ' Same rule on Y: the upper mull grows back over the gap, so its EndY is
                        ' unchanged.
                        If FinalMull Is CurrentIntersection.UpperVMull Then
                            .StartY -= InnerBounds.Height
                        End If
                    End With
                End If


            End If
        Next
    End Sub


    Protected Overridable Sub DetermineIntersectionActions(ByVal Intersections As MullIntersectionList, ByVal Params As AfterRegenerateMullsParameters)
        For Each I As MullIntersection In Intersections
            DetermineIntersectionAction(I, Params)
        Next
    End Sub

    Protected Overridable Sub DetermineIntersectionAction(ByVal Intersection As MullIntersection, ByVal Params As AfterRegenerateMullsParameters)
        Dim OldMulls As MullList
        Dim VertMulls As MullList
        Dim HorizMulls As MullList


        'Determine which type of old mull should be used
        Intersection.MullTypeForFill = GetIntersectionMullType(Intersection)

        ' Must come after MullTypeForFill is set, because only mulls of that type are counted.
        OldMulls = Intersection.GetMullsOfType(Intersection.MullTypeForFill)
        VertMulls = OldMulls.FilterByOrientation(MullOrientations.Vertical)
        HorizMulls = OldMulls.FilterByOrientation(MullOrientations.Horizontal)


        'Determine what actions need to happen
        If HorizMulls.Count = False Then
            If VertMulls.Count = False Then
                Intersection.Action = MullIntersectionActions.DoNothing
            Else
                Intersection.Action = MullIntersectionActions.UseFromOldMulls_Vertical
            End If
        ElseIf VertMulls.Count = False Then
            Intersection.Action = MullIntersectionActions.UseFromOldMulls_Horizontal
        Else

            If Intersection.HMullContinues Then
                If Intersection.VMullContinues Then
                    Intersection.Action = MullIntersectionActions.UseFromOldMulls_SmallestDimension
                    ' An exception to the smallest-mull rule: when the lower-right window's ADP is
                    ' an EdsDoorAdp and the intersection is inside a window set, the horizontal
                    ' mull runs through.
                    If Not Intersection.LowerRightWindow Is Nothing AndAlso Not Intersection.LowerRightWindow.ADP Is Nothing Then
                        Dim dr As EdsDoorAdp = TryCast(Intersection.LowerRightWindow.ADP, EdsDoorAdp)
                        If Not dr Is Nothing AndAlso Intersection.IsInsideWindowSet Then
                            'Horizontal mull should be used
                            Intersection.Action = MullIntersectionActions.UseFromOldMulls_Horizontal
                        End If
                    End If
                Else
                    Intersection.Action = MullIntersectionActions.UseFromOldMulls_OrientationTowardsContin
                End If
            Else
                If Intersection.VMullContinues Then
                    Intersection.Action = MullIntersectionActions.UseFromOldMulls_OrientationTowardsContin
                Else
                    Intersection.Action = MullIntersectionActions.UseFromOldMulls_Horizontal
                End If
            End If
        End If
    End Sub

    Protected Function GetIntersectionMullType(ByVal Intersection As MullIntersection) As MullTypes
        Dim OldMullType As MullTypes


        'Determine which type of old mull should be used
        OldMullType = MullTypes.CenterMullion
        If Intersection.GetMullsOfType(OldMullType).Count = False Then
            OldMullType = MullTypes.VerticalJoin
            If Intersection.GetMullsOfType(OldMullType).Count = False Then
                OldMullType = MullTypes.MasterMullion
                If Intersection.GetMullsOfType(OldMullType).Count = False Then
                    OldMullType = MullTypes.HeadJamb
                    If Intersection.GetMullsOfType(OldMullType).Count = False Then
                        'Try the most appropriate mulls
                        If Intersection.LeftHMull IsNot Nothing Then
                            OldMullType = Intersection.LeftHMull.MullType
                        ElseIf Intersection.RightHMull IsNot Nothing Then
                            OldMullType = Intersection.RightHMull.MullType
                        ElseIf Intersection.LowerVMull IsNot Nothing Then
                            OldMullType = Intersection.LowerVMull.MullType
                        ElseIf Intersection.UpperVMull IsNot Nothing Then
                            OldMullType = Intersection.UpperVMull.MullType
                        End If
                    End If
                End If
            End If
        End If

        Return OldMullType
    End Function

#End Region


    ''' <summary>
    ''' Given a source mull, class will find its siblings past the line of its inward edge. 
    ''' </summary>
    ''' <param name="SourceMull">Mull used to find other mull siblings</param>
    ''' <remarks>Contained in this class are several support methods used in doors, since the same process is actually happening with windows 
    ''' in a set, the same logic was used in this function
    ''' Returns a mulllist without the object that is being inputed used only to find its siblings
    ''' </remarks>
    Public Function GetMullSiblings(ByVal SourceMull As Mull, ByVal SourceWindowGroup As AWindowGroup) As MullList
        Dim ReturnMulls As MullList
        Dim CompareToMulls As MullList
        ReturnMulls = New MullList
        CompareToMulls = New MullList

        'Add all mulls to the list, besides the sourcemull itself
        For Each ccheckmull As Mull In SourceWindowGroup.mulls
            ' The source mull and duplicates are skipped, since a mull can appear both in the
            ' group and in a window set.
            If (ccheckmull Is SourceMull Or CompareToMulls.Contains(ccheckmull)) = False Then
                CompareToMulls.Add(ccheckmull)
            End If
        Next

        'Add all windowsets mulls to the list as well
        For Each cwset As AWindowset In SourceWindowGroup.WindowSets
            For Each ccheckmull As Mull In cwset.mulls
                If (ccheckmull Is SourceMull Or CompareToMulls.Contains(ccheckmull)) = False Then
                    CompareToMulls.Add(ccheckmull)
                End If
            Next
        Next

        'For the comparemulls list we want only the siblings 
        Select Case SourceMull.MullOrientation
            Case MullOrientations.Vertical
                For Each ccheckmull As Mull In CompareToMulls
                    ' The mull whose EndY lies before the other's StartY is passed first to
                    ' AreVMullsNeighbors. The same ordering is used for X with horizontal mulls
                    ' below.
                    If SourceMull.EndY < ccheckmull.StartY Then
                        'Means that their being pushed by the source 
                        If AreVMullsNeighbors(SourceMull, ccheckmull, SourceWindowGroup) = True Then
                            ReturnMulls.Add(ccheckmull)
                        End If
                    Else
                        'Means that this checkmull is pushing the source mull, but the source
                        'mull could also be inbetween siblings so it should be pushed
                        If AreVMullsNeighbors(ccheckmull, SourceMull, SourceWindowGroup) = True Then
                            ReturnMulls.Add(ccheckmull)
                        End If
                    End If
                Next
            Case MullOrientations.Horizontal
                For Each ccheckmull As Mull In CompareToMulls
                    If SourceMull.EndX < ccheckmull.StartX Then
                        'Means that this mull is being pushed by the checkmull
                        If AreHMullsNeighbors(SourceMull, ccheckmull, SourceWindowGroup) = True Then
                            ReturnMulls.Add(ccheckmull)
                        End If
                    Else
                        If AreHMullsNeighbors(ccheckmull, SourceMull, SourceWindowGroup) = True Then
                            ReturnMulls.Add(ccheckmull)
                        End If
                    End If
                Next
        End Select

        Return ReturnMulls
    End Function


    ''' <summary>
    ''' Recalculate TCD dimensions.
    ''' </summary>
    ''' <remarks>Re-calculate the TCD height/width by applying the known
    ''' dimensions.</remarks>
    Private Function RunStandardTCD(ByVal SourceTemplateGenerator As IDimensioningTemplateGenerator, ByVal ChangedMeasurementType As MeasurementTypes, ByVal NewValue As Double, ByVal SourceTemplate As IDimensioningTemplate, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim FoundOtherShape As Boolean = False
        ' Returns True only when the template updates, recalculates with the new value, and the
        ' first matching standard shape is still the generator's shape. A different matched shape
        ' returns False without adding an error. No match at all adds an error.
        If (SourceTemplateGenerator.UpdateDimensioningTemplate(SourceTemplate) = True) AndAlso SourceTemplate.Recalculate(ChangedMeasurementType, NewValue, SourceRecalculateErrors) Then
            Dim Matches As ExtendedShapes()
            Dim TestFactory As New ShapeDefinitionFactory
            Dim Comparer As New ShapeDefinitionComparer
            Matches = Comparer.GetMatchingShapes(TestFactory.GenerateDefinitionFromTCD(SourceTemplate), TestFactory.GenerateStandardShapeDefinitions)
            If Matches.Length > 0 Then
                ' Matches(0) is taken as the best match. Any other matches are ignored.
                If SourceTemplateGenerator.Shape = Matches(0) Then
                    FoundOtherShape = True
                End If
            Else
                Dim UnknownError As New DimensioningTemplateRecalculateError
                ' The same message is added on the fallback path below, so callers see one wording
                ' either way.
                UnknownError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                SourceRecalculateErrors.Add(UnknownError)
                FoundOtherShape = False
            End If
        End If
        Return FoundOtherShape
    End Function

    Public Function GetTCDModifiedWindowGroupDimensions(ByVal SourceWindowGroup As AWindowGroup, _
    ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal SourceModifiedDimensions As DimensionList, _
    ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim Result As Boolean = False

        'Does this happen to be a TipToTip dimension?  If so, we have a whole different set of rules to deal with.
        If QnAHelpers.IsTipToTipDimension(NewDimension) = True Then
            Result = GetTCDModifiedWindowGroupTipToTipDimensions(SourceWindowGroup, NewDimension, OldDimension, SourceModifiedDimensions, SourceRecalculateErrors)
            Return Result
        End If

        'Are we coming from a TCD path, is our new dimension part of the current TCD template?
        If IsTCDShape(SourceWindowGroup) AndAlso IsTCDDimension(NewDimension) Then
            'This is the new TCD path (issue 8447)
            'If the window group already has a valid dimension length then
            If OldDimension.Value > 0 Then
                'First save the changed value, then set the new dimension back to 
                'what it was.  This is necessary so we could try to get the sized to fit.
                Dim NewChangedValue As Single = NewDimension.Value
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.PlugIn)

                'instantiate an empty DimensioningTemplateGenerator class with the details
                'of the window group that needs to be re-sized.
                Dim LocalTemplateGenerator As New DimensioningTemplateGenerator
                LocalTemplateGenerator.AssignedWindowGroup = SourceWindowGroup
                LocalTemplateGenerator.Shape = GetTCDWindowGroupShape(SourceWindowGroup)
                Dim LocalDimension As Dimension
                For Each LocalDimension In SourceWindowGroup.Dimensions
                    LocalTemplateGenerator.AssignedDimensions.Add(LocalDimension)
                Next
                'instantiate an empty DimensioningTemplate class which will be 
                'used as the resultsing TCD after recalculate.
                Dim LocalTCD As New DimensioningTemplate
                ' The recalculated template is written into LocalTCD, and the derived dimensions
                ' are read from it.
                If RunStandardTCD(LocalTemplateGenerator, NewDimension.MeasurementKind, NewChangedValue, LocalTCD, SourceRecalculateErrors) Then
                    If (GetTCDModifiedDimensions(LocalTCD, SourceWindowGroup.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors) = True) Then
                        'If we came down this path then we must have successfully resized the window group
                        Result = True
                    End If
                Else
                    'Set it back to the way it was
                    NewDimension.SetValueAndAnsweredBy(NewChangedValue, AnsweredBy.PlugIn)
                    'We might have actually changed the shape so try to believe the shape was actually changed
                    'and get the new dimensions out accordingly
                    If LocalTemplateGenerator.UpdateDimensioningTemplate(LocalTCD) = True Then
                        Dim TestFactory As New ShapeDefinitionFactory
                        Dim Comparer As New ShapeDefinitionComparer
                        Dim Matches As ExtendedShapes() = Comparer.GetMatchingShapes(TestFactory.GenerateDefinitionFromTCD(LocalTCD), TestFactory.GenerateStandardShapeDefinitions)
                        If Matches.Length > 0 Then
                            If LocalTemplateGenerator.Shape = Matches(0) Then
                                Result = True
                            End If
                        Else
                            Dim UnknownError As New DimensioningTemplateRecalculateError
                            UnknownError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                            SourceRecalculateErrors.Add(UnknownError)
                        End If
                        If Result = True Then
                            ' The changed dimension is recorded before the derived ones, so it
                            ' comes first in SourceModifiedDimensions.
                            SourceModifiedDimensions.Add(NewDimension)
                            Result = GetTCDModifiedDimensions(LocalTCD, SourceWindowGroup.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
                        End If
                    End If
                    If Result = False Then 'probably won't ever happen in TCD Path, but leaving this code here anyway just in case
                        'If for some reason the results from the TCD re size returned false, then
                        'we need to reset the dimension back to before we even attempted to re-size.
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.PlugIn)
                    End If
                End If
            Else
                'If we got here then the old dimension was 0 so just pass
                'the new dimension forward
                SourceModifiedDimensions.Add(NewDimension)
                Result = True
            End If
        Else
            ' Dimensions outside the TCD path are passed through unchanged and always succeed.
            SourceModifiedDimensions.Add(NewDimension)
            Result = True
        End If

        Return Result

    End Function

End Class
