Option Explicit On

Imports System.Globalization
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.WindowDeterminators
Imports ZALDETIA.ProgrammingStandards
Imports ZALDETIA.ProgrammingStandards.Constants
Imports Microsoft.VisualBasic.CompilerServices

''' <summary>
''' DimensionLogic containing general methods.
''' </summary>
Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Applies the nomenclature's target width, height, tolerance and tip-to-tip type to the first
    ''' window set. It returns early for configuration X, or when a supplied type can't be matched.
    ''' Each input that is applied is removed from args.FailedDimensions so it isn't applied a
    ''' second time.
    ''' </summary>
    Private Sub ApplyNomenclatureDimensionsBasic(ByVal args As ApplyNomenclatureDimensionsParameters)

        'AP-40193
        'This is what would have happened in 6.2.0.2 if we set ApplyDefaults to True. (Should not happen).
        Dim ws As AWindowset = args.WindowGroup.WindowSets(0)
        ' Configuration X skips everything, including the replay of failed dimensions at the end.
        If ws.ProductConfiguration = ProductConfigurations.X Then Return
        Dim fullSuccess As Boolean = True

        Dim setFailedDefault As List(Of Tuple(Of FullAttributeRecord, Integer)) = Nothing
        'These are "target" widths and heights
        Dim desiredWidthDim As Dimension = Nothing
        Dim desiredHeightDim As Dimension = Nothing
        Dim typeDim As Dimension = Nothing
        ' -1 means "not supplied", and every later check tests < 0. A supplied size of zero
        ' therefore counts as supplied.
        Dim desiredWidth As Single = -1.0F
        Dim desiredHeight As Single = -1.0F
        ' With no Tolerance dimension this stays 0, so both the call-size search and the tolerance
        ' check below get no slack.
        Dim tol As Single = 0.0F
        Dim da As Dimension
        'The CallWidthType flsn should be going away. The question was NME related and does not 
        'always exist in the CII model. Will explain this in more detail in AP-26916
        Dim al As Dimension = ws.Dimensions("TipToTip Measurement Type")
        ' If a backend name appears more than once, the last one wins. "Desired" and "Overall
        ' Frame" names feed the same target.
        For Each da In CType(args.NomenclatureDimensions, ZALDETIAArrayList3)
            Select Case da.BackendName
                Case "Desired Width", "Overall Frame Width"
                    desiredWidthDim = da
                    desiredWidth = da.Value
                Case "Desired Height", "Overall Frame Height"
                    desiredHeightDim = da
                    desiredHeight = da.Value
                Case "Tolerance"

                    tol = da.Value
                    'Once the Tolerance has been determined we won't need it anymore
                    'Remove it so it doesn't get added into the failed list again.
                    CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(da)
                Case "TipToTip Measurement Type"
                    typeDim = da
            End Select

        Next

        ' A supplied type is matched by backend name against the window set's own answers. When
        ' the window set has a visible type question but no visible matching answer, the method
        ' returns before any size is applied.
        If typeDim IsNot Nothing Then
            Dim ttip As Answer
            'Handles the case when the type is applied as the answer and not the backend name
            If (al IsNot Nothing) AndAlso (al.Visible) Then
                ttip = al.Answers(typeDim.CurrentAnswerBackendName)
                If (Not (ttip Is Nothing) AndAlso ttip.Visible) Then
                    'Set the call size Type, or the CallWidth Type depending on if CallWidthType is
                    'property of the NME.
                    If (ttip IsNot al.CurrentAnswer) Then
                        ' The change is tracked only when it differs from the current answer, so
                        ' no redundant change is recorded.
                        ws.TrackDimensionChange(al, ttip, AnsweredBy.User)
                    End If
                    'Remove it from the failed list so it isn't re added again.
                    CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(typeDim)
                Else
                    'Application failed, no type for the given value.
                    Return
                End If
            ElseIf (typeDim.CurrentAnswerBackendName = "Frame Size") Then
                'Application succeeded, and we no longer need it in the failed list
                CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(typeDim)
            Else
                ' Reached when the window set has no visible type question and the requested type
                ' isn't Frame Size. Nothing is sized and nothing is removed from the failed list.
                Return
            End If
        ElseIf (args.ApplyDefaults AndAlso ((al IsNot Nothing) AndAlso (al.Visible))) Then
            ' With no type supplied and defaults on, the type falls back to Frame Size, but only
            ' if that answer exists and is visible.
            If al.CurrentAnswerBackendName <> "Frame Size" Then
                Dim answerExists As Answer = al.Answers("Frame Size")
                If (answerExists IsNot Nothing AndAlso answerExists.Visible()) Then
                    ws.TrackDimensionChange(al, al.Answers("Frame Size"), AnsweredBy.User)
                End If
            End If
        End If

        ' The type is read after any change above, so the overall width and height dimensions
        ' chosen here match the new type.
        Dim ttt As TipToTipTypes = GetTipToTipType(al)
        Dim overallWidthDim As Dimension = GetOverallWidthDimension(ws, ttt)
        Dim overallHeightDim As Dimension = GetOverallHeightDimension(ws, ttt)

        If args.ApplyDefaults Then
            ' Defaults run only when width or height is missing. Each branch tests its own value,
            ' so a supplied value is never overwritten.
            If (desiredWidth < 0.0F) OrElse (desiredHeight < 0) Then
                'no defaults
                setFailedDefault = LoadNomenclatureDimensionDefaultsTable(ws)
                If (setFailedDefault IsNot Nothing) AndAlso (setFailedDefault.Count > 0) Then
                    ' Records are taken in ascending Item2 order. Once a width or height is
                    ' parsed, later records for it are skipped. A value that fails to parse leaves
                    ' 0, which is not < 0, so later records and the 40/60 fallback are skipped
                    ' too.
                    For Each fad As Tuple(Of FullAttributeRecord, Integer) In setFailedDefault.OrderBy(Function(c) c.Item2)

                        If (desiredWidth < 0.0F) AndAlso ((Not (overallWidthDim Is Nothing)) AndAlso (fad.Item1.Attr2 = overallWidthDim.BackendName)) Then
                            Single.TryParse(fad.Item1.AttrValue, NumberStyles.Float, CultureInfo.InvariantCulture, desiredWidth)
                        ElseIf (desiredHeight < 0.0F) AndAlso ((Not (overallHeightDim Is Nothing)) AndAlso (fad.Item1.Attr2 = overallHeightDim.BackendName)) Then
                            Single.TryParse(fad.Item1.AttrValue, NumberStyles.Float, CultureInfo.InvariantCulture, desiredHeight)
                        End If
                    Next
                End If
                ' This fallback is used only when the defaults table gave nothing for the overall
                ' dimension.
                If (desiredWidth < 0.0F) Then desiredWidth = 40.0F
                If (desiredHeight < 0.0F) Then desiredHeight = 60.0F
            End If
        End If

        Dim applyDesiredToTip As Boolean = True
        Dim ttd As Single
        Dim ttd2 As Single

        Dim wid1 As Dimension = Nothing
        Dim hei1 As Dimension = Nothing

        'ttyp is not always applied and is not the correct way to find out if we are in a CII mode.
        ttd = desiredWidth
        ttd2 = desiredHeight

        GetOverallCallSizes(ws, wid1, hei1, applyDesiredToTip)
        ' The set counts as CII only when the overall call width exists and is visible. The height
        ' dimension isn't checked.
        Dim isCII As Boolean = Not ((wid1 Is Nothing OrElse (Not wid1.Visible)))
        'If the type isn't defined; don't allow for call size output
        If isCII Then
            If (Not (ttt = TipToTipTypes.X) And applyDesiredToTip) Then
                'The desiredWidthDimension is an FSN, the desiredHeight is too and we are applying
                'to the tip to tip width and there is no tip to tip, offset it. We want to round up
                'when defaulting, so if the FSN is between two sash sizes, code will default UP.
                Dim wo As OffsetSettings = GetTipToTipOffsets(ws, ttt)
                ' Example: a desired width of 36 with a width offset of 0.5 searches call sizes at
                ' 35.5.
                ttd = ttd - CType(wo.WidthOffset, Single)
                ttd2 = ttd2 - CType(wo.HeightOffset, Single)
            ElseIf ttt = TipToTipTypes.X And Not applyDesiredToTip Then
                ttd = -88888.0F
                ttd2 = -88888.0F
            End If
        End If
        'This causes bug 10118
        If (desiredWidth >= 0.0F) Then
            ' ret means a size was set. applyDesired, taken from the call-size step, decides
            ' whether the raw overall size may be used as a fallback. Non-CII sets always fall
            ' back.
            Dim ret, applyDesired As Boolean
            ret = False
            applyDesired = True
            If isCII Then
                Dim vly As Boolean = False
                'Size the window set.
                ret = SetWindowsetCallSizeDimension(ws, wid1, ttd, tol, vly)
                applyDesired = vly
            End If
            ' When the call-size step fails and also disallows the fallback, ret stays False and
            ' the width is counted as failed.
            If (Not ret) And applyDesired Then
                Dim ss As Single = desiredWidth
                ' With defaults on, the target is snapped to the increment. A nonzero tolerance
                ' check discards the snapped value and keeps the raw target.
                If (args.ApplyDefaults) Then
                    'Plenty of clients want to return the file even if the attribute doesn't exist
                    'That's fine, I'm just enforcing that we apply to the generic default size
                    ss = SetWindowsetSizeToIncrement(ws, desiredWidth)
                    'Validate the that the sash size fited within the tolerance
                    If (SharedLibrary.DesiredSizeToleranceValidation(desiredWidth, ss, tol) <> 0) Then ss = desiredWidth
                End If
                ' The value is written to the overall dimension for the current tip-to-tip type.
                ws.TrackDimensionChange(overallWidthDim, ss, AnsweredBy.User)
                ret = True
            End If

            ' Only success removes the target from the failed list. A failed target stays there so
            ' it can be applied again.
            If Not ret Then
                'Failed to set size.
                fullSuccess = False
            Else
                'need to remove desired size from failed list as we succeeded in setting it.
                If (Not (desiredWidthDim Is Nothing)) Then CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(desiredWidthDim)
            End If
        End If
        ' Height follows the same steps as width, using hei1 and ttd2, and shares the same
        ' tolerance.
        If (desiredHeight >= 0.0F) Then
            Dim ret, applyDesired As Boolean
            ret = False
            applyDesired = True
            If isCII Then
                Dim vly As Boolean = False
                ret = SetWindowsetCallSizeDimension(ws, hei1, ttd2, tol, vly)
                applyDesired = vly
            End If
            If (Not ret) And applyDesired Then
                Dim ss As Single = desiredHeight
                If (args.ApplyDefaults) Then
                    ss = SetWindowsetSizeToIncrement(ws, desiredHeight)
                    'Validate the that the sash size fited within the tolerance
                    If (SharedLibrary.DesiredSizeToleranceValidation(desiredHeight, ss, tol) <> 0) Then ss = desiredHeight
                End If
                ws.TrackDimensionChange(overallHeightDim, ss, AnsweredBy.User)
                ret = True
            End If
            If Not ret Then
                'Failed to set size.
                fullSuccess = False
            Else
                'need to remove desired size from failed list as we succeeded in setting it.
                If (Not (desiredHeightDim Is Nothing)) Then CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(desiredHeightDim)
            End If
        End If

        'check for failures
        If fullSuccess Then
            'apply defaults if we successfully applied the dimension so as not to defer answer unnecessarily
            If (args.ApplyDefaults) Then SetOtherDimensionDefaults(setFailedDefault, args)

            'this triggers cornerbar adjustment and valid grids
            If (ws.Width > 0.0F) AndAlso (ws.Height > 0.0F) Then
                ' Drawing needs both sizes positive. A zero-sized set is left undrawn even on
                ' success.
                args.WindowGroup.DrawMe()
                'make sure the start x,y's have been re-calculated'
                If Not args.WindowGroup.DrawMeUpdatesStartYs Then args.WindowGroup.CalculateStartYs()
            End If
        End If


        'if the dimensions failed to apply, we still could just simply need to re-apply the window positions,
        'so we need to make sure that the width and height are not nothing and have been "re-set"
        If (Not (args.WindowGroup Is Nothing)) AndAlso (args.WindowGroup.WindowSets.Count > 0) AndAlso
                                                       (args.Role = NomenclatureRoles.Primary Or args.Role = NomenclatureRoles.ExclusivePrimary) Then
            'needed for VPB

            Dim wset As AWindowset = args.WindowGroup.WindowSets(0)
            Dim failedList As New List(Of Dimension)

            ' This replays every other failed dimension onto the first window set by backend name.
            ' It runs even when sizing failed, but only for the Primary and ExclusivePrimary
            ' roles.
            For Each d As Dimension In CType(args.FailedDimensions, ZALDETIAArrayList3)

                ' The sizing inputs are handled above and must not be applied again as raw values.
                If (d.BackendName = "Desired Width") Then Continue For
                If (d.BackendName = "Overall Frame Width") Then Continue For
                If (d.BackendName = "Desired Height") Then Continue For
                If (d.BackendName = "Overall Frame Height") Then Continue For
                If (d.BackendName = "Tolerance") Then Continue For
                If (d.BackendName = "TipToTip Measurement Type") Then Continue For

                Dim failedDim As Dimension = wset.Dimensions(d.BackendName)
                ' Locked and hidden dimensions, and dimensions whose question type differs, are
                ' left as they are.
                If (failedDim IsNot Nothing AndAlso Not failedDim.Locked) Then
                    If failedDim.Visible AndAlso (failedDim.QuestionType = d.QuestionType) Then
                        Select Case failedDim.QuestionType
                            Case QuestionTypes.FreeNumeric
                                wset.TrackDimensionChange(failedDim, d.Value, AnsweredBy.User)
                                failedList.Add(d)
                                Continue For
                            Case QuestionTypes.Standard, QuestionTypes.DDL
                                'need to get the correct answer
                                If (d.CurrentAnswer IsNot Nothing) Then
                                    ' The answer is matched by backend name. A missing or hidden
                                    ' answer leaves the dimension unchanged.
                                    Dim desiredAns As Answer = failedDim.Answers(d.CurrentAnswer.BackendName)
                                    If (desiredAns IsNot Nothing) AndAlso (desiredAns.Visible) Then
                                        wset.TrackDimensionChange(failedDim, desiredAns, AnsweredBy.User)
                                        failedList.Add(d)
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next

            'check for failures
            Dim failedCount As Boolean = False
            For Each dim1 As Dimension In failedList.ToArray()
                If CType(args.FailedDimensions, ZALDETIAArrayList3).Contains(dim1) Then
                    'try to fix this dimension!
                    failedList.Remove(dim1)
                    failedCount = True
                End If
            Next

            If (failedCount) AndAlso ((ws.Width > 0.0F) AndAlso (ws.Height > 0.0F)) Then
                'this triggers cornerbar adjustment and valid grids
                args.WindowGroup.DrawMe()
                'make sure the start x,y's have been re-calculated'
                If Not args.WindowGroup.DrawMeUpdatesStartYs Then args.WindowGroup.CalculateStartYs()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sizes door and sidelite products. The product tolerance replaces
    ''' wfSettings.DesiredSizeTolerance while defaulting. The adjacent value is put back on both
    ''' branches below, and no path returns in between.
    ''' </summary>
    Private Sub ApplyNomenclatureDimensionsDoorVendor(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim ws As AWindowset = args.WindowGroup.WindowSets(0)

        'AP-37896 
        'Logistically, for different stacking types of doors and sidelites, call height is not consistent
        'So applying default call sizes in this instance (even with perfect matching callsize) can result 
        'in mismatching call heights for the two frames.  Thus defaulting call size is dependent on the
        'stacking type of the product.  If it's an M stacking, the default call size logic is the same.  
        'However, if it is an I staking, we don't allow default call size logic. (I-stacking typically has
        '0 reveal width)

        'ApplyDefaults - false:
        '- Set the callsizes by matching widths OR
        '   - taking route 1 from ApplyCornerSizes


        Dim ProductStructure As DoorProductStructure = DetermineDoorProductStructure(ws)
        Dim prodTolerance As Single = 0.0F
        Dim applyTolerance As Boolean = False
        DetermineProductSearchCallSizeTolerance(args, prodTolerance, applyTolerance, wfSettings)
        ' Saved here so the swap below can be undone.
        Dim adjacentTolerance As Single = wfSettings.DesiredSizeTolerance
        'Desired size tolerance is tolerance with regards to target sized, but the default tolerance when defaulting to closest sash size.
        If (args.ApplyDefaults) Then wfSettings.DesiredSizeTolerance = prodTolerance
        'Set the desired size, set tolerance if we are defaulting.
        If ApplyNomenclatureDesiredSize(args) = False Then
            'Resetting the tolerance to the adjacent value
            If args.ApplyDefaults Then wfSettings.DesiredSizeTolerance = adjacentTolerance
        Else
            'Runs for changing the NME when size is already set.
            'Always try to apply desired size
            Dim desiredWidth As Dimension = args.NomenclatureDimensions("Desired Width")
            ' These are read from the nomenclature, not from the window set, so only the
            ' nomenclature's own entries are removed from the failed list.
            Dim desiredHeight As Dimension = args.NomenclatureDimensions("Desired Height")
            Dim desiredTol As Dimension = args.NomenclatureDimensions("Tolerance")
            'First opening always contains overall call sizes
            Dim frame1 As AWindow = Nothing
            Dim sideLite1 As AWindow = Nothing
            Dim sideLite2 As AWindow = Nothing

            'AP-40291
            'We have single slider windows that will use the call size logic
            'AP-40231
            Dim isWall As Boolean = False
            ' frame1 is the door opening. It is index 0 except in SideliteDoor, where it is index 1,
            ' and SideliteDoorSidelite, where the door is the middle opening. Any other structure
            ' leaves all three Nothing.
            Select Case ProductStructure
                Case DoorProductStructure.Door, DoorProductStructure.Sidelite, DoorProductStructure.SingleWindow
                    frame1 = ws.Windows(0)
                    ' isWall is True only for single-opening structures, and it is passed through
                    ' to every call-size match.
                    isWall = True
                Case DoorProductStructure.DoorSidelite
                    frame1 = ws.Windows(0)
                    sideLite1 = ws.Windows(1)
                Case DoorProductStructure.SideliteDoor
                    sideLite1 = ws.Windows(0)
                    frame1 = ws.Windows(1)
                Case DoorProductStructure.SideliteDoorSidelite
                    sideLite1 = ws.Windows(0)
                    frame1 = ws.Windows(1)
                    sideLite2 = ws.Windows(2)
            End Select

            Dim SizeApplied As Boolean
            Dim redrawGroup As Boolean = False
            Dim applyDesiredToTipValue As Boolean = False
            'We are defaulting when we can and not taking into account detail.
            'I don't want to do all the dimensioning logic.
            If (args.ApplyDefaults) Then
                'Apply by default the Door. APply the secondary frame by callwidth
                SizeApplied = AutoSelectCallSizesForProductSearch(frame1, sideLite1, sideLite2, applyDesiredToTipValue)
                ' The desired size is adjusted only when the product tolerance is above 0.01.
                If (Not SizeApplied) Then
                    'Adjust the desired sizes
                    If (prodTolerance > 0.01) Then
                        '' Try to adjust the desired size
                        If AdjustDesiredSizeDuringProductSearch(args, applyDesiredToTipValue) Then
                            'Can't set to default tolerance if we don't have starting width and starting height
                            'This causes mulls to be skipped after applying default call sizes.
                            'This is possibly an issue with the size answers no longer being available after applying call sizes.
                            'You want to set the size and then set the call sizes after. Again fixed with AP-26043
                            SizeApplied = (ws.Width > 0.0F) AndAlso (ws.Height > 0.0F) AndAlso (Not HasHardLimitationsDuringProductSearch(args.WindowGroup))
                        End If
                    End If
                End If
                ' The redraw is flagged even when sizing failed, but it still waits on SizeApplied
                ' below.
                redrawGroup = True
            Else
                ' Without defaults the size counts as applied even if no call size matches. The
                ' desired-size inputs are therefore always removed from the failed list on this
                ' path.
                SizeApplied = True
                'Only match the primary, secondary call widths 
                If AutoSelectCallSizeForProductMatch(frame1, applyTolerance, isWall, "Call Width", "Desired Width", False) Then
                    Call ws.FillWindowsWrap()
                    redrawGroup = True
                    Dim sash2Set As Boolean = True
                    'Set the  and call height for sidelite 1 if results exist
                    If sideLite1 IsNot Nothing Then
                        If AutoSelectCallSizeForProductMatch(sideLite1, applyTolerance, isWall, "Call Width", "Desired Width", True) Then
                            'Set the call width for sidelite 2 if results exist
                            If sideLite2 IsNot Nothing Then
                                AutoSelectCallSizeForProductMatch(sideLite2, applyTolerance, isWall, "Call Width", "Desired Width", True)
                                Call ws.FillWindowsWrap()
                            End If
                        Else
                            ' A width miss on sidelite 1 skips the whole call-height step. The
                            ' result for sidelite 2 is not checked.
                            sash2Set = False
                        End If
                    End If

                    'Keep to match call height if call sized and we can keep going
                    If sash2Set AndAlso AutoSelectCallSizeForProductMatch(frame1, applyTolerance, isWall, "Call Height", "Desired Height", False) Then
                        If sideLite1 IsNot Nothing Then
                            Dim desiredAns As Answer
                            Dim callHeightDim1 As Dimension = sideLite1.Dimensions("Call Height")
                            ' The sidelite takes the door's call height by backend name. If its
                            ' own list lacks that answer or hides it, the sidelite keeps its
                            ' current height.
                            desiredAns = callHeightDim1.Answers(frame1.Dimensions("Call Height").CurrentAnswerBackendName)
                            If (desiredAns IsNot Nothing) AndAlso (desiredAns.Visible) AndAlso (callHeightDim1.CurrentAnswer IsNot desiredAns) Then
                                sideLite1.TrackDimensionChange(callHeightDim1, desiredAns, AnsweredBy.User)
                            End If
                        End If
                        If sideLite2 IsNot Nothing Then
                            Dim desiredAns As Answer
                            Dim callHeightDim2 As Dimension = sideLite2.Dimensions("Call Height")
                            desiredAns = callHeightDim2.Answers(frame1.Dimensions("Call Height").CurrentAnswerBackendName)
                            If (desiredAns IsNot Nothing) AndAlso (desiredAns.Visible) AndAlso (callHeightDim2.CurrentAnswer IsNot desiredAns) Then
                                sideLite2.TrackDimensionChange(callHeightDim2, desiredAns, AnsweredBy.User)
                            End If
                        End If
                        Call ws.FillWindowsWrap()
                    End If
                End If
            End If
            'Set the tolerance
            If (args.ApplyDefaults) Then wfSettings.DesiredSizeTolerance = adjacentTolerance

            ' The tolerance input is removed along with the sizes, so it isn't applied again
            ' later.
            If SizeApplied Then
                'Remove from failed list
                If (desiredWidth IsNot Nothing) Then CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(desiredWidth)
                If (desiredHeight IsNot Nothing) Then CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(desiredHeight)
                If (desiredTol IsNot Nothing) Then CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(desiredTol)
                If redrawGroup Then
                    'can't get starting failed attributes because we aren't always going to start with a blank window group
                    args.WindowGroup.DrawMe()
                    'make sure the start x,y's have been re-calculated'
                    If Not args.WindowGroup.DrawMeUpdatesStartYs Then args.WindowGroup.CalculateStartYs()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sizes window products. With defaults on, it tries call sizes for CII sets, accepts an
    ''' already matching size for simple sets, and otherwise searches standard windows, then mull
    ''' types, then custom mull widths until the desired width fits. The original tolerance is
    ''' restored before cleanup.
    ''' </summary>
    Private Sub ApplyNomenclatureDimensionsWindowVendor(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim ws As AWindowset = args.WindowGroup.WindowSets(0)

        Dim prodTolerance As Single = 0.0F
        Dim applyTolerance As Boolean = False
        DetermineProductSearchCallSizeTolerance(args, prodTolerance, applyTolerance, wfSettings)
        ' Tolerances within 0.01 of zero count as none, and the adjust-and-retry steps are
        ' skipped.
        Dim anyTolerance As Boolean = Math.Abs(prodTolerance) > 0.01F
        ' Example: a product tolerance of 2 gives 1. Retries then use a target of 35 for a width
        ' of 36, with the tolerance set to 1.
        Dim halfAdjSizes As Single = prodTolerance / 2

        Dim adjacentTolerance As Single = wfSettings.DesiredSizeTolerance

        'Desired size tolerance is tolerance with regards to target sized, but the default tolerance when defaulting to closest sash size.
        If (args.ApplyDefaults) Then wfSettings.DesiredSizeTolerance = prodTolerance
        'Set the desired size, set tolerance if we are defaulting.
        If ApplyNomenclatureDesiredSize(args) Then
            'Runs for changing the NME when size is already set.
            'Always try to apply desired size
            Dim result As Boolean = False
            Dim callWidthType As Dimension = ws.Dimensions("TipToTip Measurement Type")
            Dim desiredWidth As Dimension = ws.Dimensions("Desired Width")
            Dim desiredHeight As Dimension = ws.Dimensions("Desired Height")
            Dim desiredToTipWidth As Dimension = ws.Dimensions("Desired TipToTip Width")
            Dim desiredToTipHeight As Dimension = ws.Dimensions("Desired TipToTip Height")

            Dim ttt As TipToTipTypes = GetTipToTipType(callWidthType)
            Dim desiredSizeW As Single = desiredWidth.Value
            Dim desiredSizeH As Single = desiredHeight.Value

            'AP-26043
            'When applying default tolerance we want to use the biggest combination of sizes first in case we need a number to use
            'We want to step the sizes down until we find a match that is within tolerance if we aren't working with a standard combo
            Dim TipToTipW As Single
            Dim TipToTipH As Single
            Dim isTT1 As Boolean = True
            ' Type X sizes from the desired width and height. Any other type sizes from the
            ' tip-to-tip dimensions, and isTT1 = False makes the retries below rewrite those
            ' instead.
            Select Case ttt
                Case TipToTipTypes.X
                    TipToTipW = desiredSizeW
                    TipToTipH = desiredSizeH
                Case Else
                    'When the type is CII Tip to Tip we want to size off the C2 ttols because our window is slightly smaller to compensate
                    TipToTipW = desiredToTipWidth.Value
                    TipToTipH = desiredToTipHeight.Value
                    isTT1 = False
            End Select
            Dim overallHeight As Dimension = Nothing
            Dim overallwidth As Dimension = Nothing
            Dim calcHeightWidth As Boolean = True
            GetOverallCallSizes(ws, overallwidth, overallHeight, calcHeightWidth)

            ' This is the same CII rule as the basic path: a visible overall call width.
            Dim isCII As Boolean = Not (overallwidth Is Nothing OrElse (Not overallwidth.Visible))

            'AP-42506
            'Only default once
            If (args.ApplyDefaults) Then
                ' Only the CII route sets call sizes directly. Unmulled sets and configurations P,
                ' Z and X only accept a size that already matches. Every other set goes through
                ' the standard-window and mull search.
                If (isCII) Then
                    Dim defWidth As Single = desiredSizeW
                    Dim defHeight As Single = desiredSizeH
                    ' When GetOverallCallSizes turns calcHeightWidth off, the call sizes are
                    ' searched against the tip-to-tip targets.
                    If calcHeightWidth = False Then
                        defWidth = TipToTipW
                        defHeight = TipToTipH
                    End If
                    Dim apply1 As Boolean = False, apply2 As Boolean = False
                    Dim ret1 As Boolean = SetWindowsetCallSizeDimension(ws, overallwidth, defWidth, prodTolerance, apply1)
                    Dim ret2 As Boolean = SetWindowsetCallSizeDimension(ws, overallHeight, defHeight, prodTolerance, apply2)
                    ' Either side failing without allowing a fallback is a failure. Both sides set
                    ' is a success. Anything else succeeds only if there are no hard limits, or if
                    ' a size adjustment clears them.
                    If (Not ret1 AndAlso Not apply1) OrElse (Not ret2 AndAlso Not apply2) Then
                        'Failed
                        result = False
                    ElseIf ret1 AndAlso ret2 Then
                        'All good, continue with finding the best source material
                        result = True
                    Else
                        'Let's try adjusting window sizes if we can continue, don't continue if we can't adjust
                        result = Not HasHardLimitationsDuringProductSearch(args.WindowGroup)
                        'Ok should I just adjust size or adjust call size too? Try adjusting size first
                        'TFS 526260 - Call sizes set on secondary section not sizing correctly anymore
                        If Not result AndAlso anyTolerance AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                            ' An adjustment counts only if it leaves both sizes positive and no
                            ' hard limits remain.
                            result = (ws.Width > 0.0F) AndAlso (ws.Height > 0.0F) AndAlso (Not HasHardLimitationsDuringProductSearch(args.WindowGroup))
                        End If
                    End If
                ElseIf ws.mulls.Count = 0 OrElse ws.ProductConfiguration = ProductConfigurations.P OrElse ws.ProductConfiguration = ProductConfigurations.Z OrElse ws.ProductConfiguration = ProductConfigurations.X Then
                    'AP-43929
                    If GetOverallWidthDimension(ws, ttt).Value = TipToTipW AndAlso GetOverallHeightDimension(ws, ttt).Value = TipToTipH Then
                        'Already defaulted to the right size
                        result = (Not HasHardLimitationsDuringProductSearch(args.WindowGroup))
                        'Ok should I just adjust size or adjust call size too? Try adjusting size first
                        If Not result AndAlso anyTolerance AndAlso AdjustDesiredSizeDuringProductSearch(args, True) Then
                            ' An overall size that differs at all from the target leaves result
                            ' False, since the check above uses exact equality.
                            result = (ws.Width > 0.0F) AndAlso (ws.Height > 0.0F) AndAlso (Not HasHardLimitationsDuringProductSearch(args.WindowGroup))
                        End If
                    End If
                Else
                    'Save out the current mull type
                    Dim currentMullOption As MullAnswer = TryCast(ws.mulls(0).CurrentAnswer, MullAnswer)
                    ' The first mull's type, option and width are saved so the whole set can be
                    ' reverted if the standard search fails.
                    Dim currentMullType As MullTypes = ws.mulls(0).MullType
                    Dim currentMullOptionWindowSet As MullOption = ws.mulls(0).SelectedMullOption
                    Dim currentWidth As Single = ws.mulls(0).Width
                    Dim defaultedMullType As MullTypes = Nothing
                    Dim defaultedMullOption As Integer = Nothing
                    'Reguardless of how the standard windows are being applied we would like to fill the windowset with standards
                    Dim callWidth As Answer = GetBestStandardWindowAnswer(ws, "Call Width", desiredSizeW)
                    'Fill out the window set with standard sizes if we can
                    If (callWidth IsNot Nothing) AndAlso SetStandardWindowSizes(ws, callWidth, "Call Width") Then
                        'Custom code is responsible for setting the call width on all the openings
                        'It also resets any calculator  set reveal settings
                        'Apply the desired size by adjusting the reveal settings
                        result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                        'Start working through different mull types until one satisfies the desired size.
                        If (Not result And Not ws.mulls(0).Locked) Then
                            'Get the sash area available
                            Dim areaAvailableForSash As Single = desiredSizeW
                            ' Example: a desired width of 72 with two 35-wide openings leaves 2
                            ' for the mulls.
                            For Each op As AWindow In ws.Windows
                                areaAvailableForSash -= op.Width
                            Next

                            Dim mullTypes As New List(Of MullTypes)
                            Dim mullOptions As New List(Of Integer)
                            Dim supressedIDs As New List(Of Guid)
                            ' The lists carry the types and options already tried, so each pass
                            ' applies a new mull. The loop ends on a fit or when
                            ' ApplyNextStandardMull has nothing left.
                            While Not result AndAlso ApplyNextStandardMull(ws, mullTypes, mullOptions, supressedIDs, defaultedMullType, defaultedMullOption, areaAvailableForSash)
                                result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                            End While
                            ' MullTypes.X means the search produced no fallback type.
                            If (Not result AndAlso defaultedMullType <> WeltaRia.MullTypes.X) Then
                                ApplyMullType(ws, defaultedMullType)
                                If (defaultedMullOption <> 0) Then ApplyMullOption(ws, defaultedMullOption)
                                'Size the mull custom but set it to the increment model
                                Dim mullWidth As Single = SetMullSizeToIncrement(ws, areaAvailableForSash / (ws.NumberWide - 1))
                                ApplyMullCustomWidth(ws, mullWidth)
                                'Try to defualt to a solution that fits this mull
                                result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                            End If
                        End If
                    End If
                    ' The revert order is type, then option, then width, because the option and
                    ' width need the type in place first.
                    If Not result Then
                        'We failed the standard window size solution
                        'Revert back to the original mull type, option
                        ApplyMullType(ws, currentMullType)
                        If (currentMullOptionWindowSet IsNot Nothing) Then ApplyMullOption(ws, currentMullOptionWindowSet.MullID)
                        'Certain operations require the mull type and option to be set before being applied.
                        If (currentMullOption IsNot Nothing) Then
                            ApplyMullStandardWidth(ws, currentMullOption)
                        Else
                            ApplyMullCustomWidth(ws, currentWidth)
                        End If
                        'There might not be a source material solution if sizing agaisnt tipToTips
                        Dim sourcedResult As Boolean = SetCustomWindowSizes(ws)
                        ' The tolerance retries below run only when custom window sizes could be
                        ' set.
                        If (sourcedResult) Then
                            Dim adjustable As Boolean = False
                            'Try the custom solution which is doing either custom or past custom
                            If (anyTolerance) Then
                                adjustable = AdjustDesiredSizeDuringProductSearch(args, True)
                            End If
                            result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                            If (Not result) Then
                                'Apply the desired size to the overall sizes with the reveal adjustments
                                If (anyTolerance) Then
                                    If (isTT1) Then
                                        ' The target is lowered by half the tolerance and the
                                        ' tolerance halved for one adjustment. The full tolerance
                                        ' is restored before the final test.
                                        ws.TrackDimensionChange(desiredWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                    Else
                                        ws.TrackDimensionChange(desiredToTipWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                    End If
                                    wfSettings.DesiredSizeTolerance = halfAdjSizes
                                    'TFS 541300 -- The adjustments were already done so there is no reason to 
                                    'run this in the loop again. Only the tolerance changed (to check for the 
                                    'smaller sizes within the original acceptable tolerance).
                                    AdjustDesiredSizeDuringProductSearch(args, True)
                                    wfSettings.DesiredSizeTolerance = prodTolerance
                                    'TestDesiredWidthAndApplyHeight handles all the mulls
                                    result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                                    If (Not result) Then
                                        If (isTT1) Then
                                            ' On failure both original targets are restored,
                                            ' height as well as width, so the next attempt starts
                                            ' from them.
                                            ws.TrackDimensionChange(desiredWidth, TipToTipW, AnsweredBy.User)
                                            ws.TrackDimensionChange(desiredHeight, TipToTipH, AnsweredBy.User)
                                        Else
                                            ws.TrackDimensionChange(desiredToTipWidth, TipToTipW, AnsweredBy.User)
                                            ws.TrackDimensionChange(desiredToTipHeight, TipToTipH, AnsweredBy.User)
                                        End If
                                    End If
                                End If

                            End If
                            If (Not result And Not ws.mulls(0).Locked) Then
                                ' Unlike the first search, the space available isn't derived from
                                ' the opening widths here.
                                Dim areaAvailableForSash As Single = Single.MaxValue
                                ' Fresh lists are used, so mulls tried by the standard search are
                                ' tried again with custom window sizes.
                                Dim mullTypes As New List(Of MullTypes)
                                Dim mullOptions As New List(Of Integer)
                                Dim supressedIDs As New List(Of Guid)
                                While Not result AndAlso ApplyNextStandardMull(ws, mullTypes, mullOptions, supressedIDs, defaultedMullType, defaultedMullOption, areaAvailableForSash)
                                    adjustable = False
                                    If (anyTolerance) Then
                                        adjustable = AdjustDesiredSizeDuringProductSearch(args, True)
                                    End If
                                    result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                                    If (Not result) Then
                                        'Apply the desired size to the overall sizes with the reveal adjustments
                                        If (anyTolerance) Then
                                            If (isTT1) Then
                                                ws.TrackDimensionChange(desiredWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                            Else
                                                ws.TrackDimensionChange(desiredToTipWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                            End If
                                            wfSettings.DesiredSizeTolerance = halfAdjSizes
                                            'TFS 541300 -- The adjustments were already done so there is no reason to 
                                            'run this in the loop again. Only the tolerance changed (to check for the 
                                            'smaller sizes within the original acceptable tolerance).
                                            AdjustDesiredSizeDuringProductSearch(args, True)
                                            wfSettings.DesiredSizeTolerance = prodTolerance
                                            'TestDesiredWidthAndApplyHeight handles all the mulls
                                            result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                                            If (Not result) Then
                                                If (isTT1) Then
                                                    ws.TrackDimensionChange(desiredWidth, TipToTipW, AnsweredBy.User)
                                                    ws.TrackDimensionChange(desiredHeight, TipToTipH, AnsweredBy.User)
                                                Else
                                                    ws.TrackDimensionChange(desiredToTipWidth, TipToTipW, AnsweredBy.User)
                                                    ws.TrackDimensionChange(desiredToTipHeight, TipToTipH, AnsweredBy.User)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                                If (Not result And Not (defaultedMullType = WeltaRia.MullTypes.X)) Then
                                    ApplyMullType(ws, defaultedMullType)
                                    If (defaultedMullOption <> 0) Then ApplyMullOption(ws, defaultedMullOption)
                                    'function is defined in Dimension Logic - Regions
                                    For Each mullWidth As Single In GetCustomMullWidthsToTry()
                                        'found an option within size limits so use that one
                                        If (ws.mulls(0).MinValue < mullWidth) AndAlso (mullWidth < ws.mulls(0).MaxValue) Then
                                            adjustable = False
                                            'set mull width to be something ususual to check
                                            ApplyMullCustomWidth(ws, mullWidth)
                                            If (anyTolerance) Then
                                                adjustable = AdjustDesiredSizeDuringProductSearch(args, True)
                                            End If
                                            result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                                            If (Not result) Then
                                                'Apply the desired size to the overall sizes with the reveal adjustments
                                                If (anyTolerance) Then
                                                    If (isTT1) Then
                                                        ws.TrackDimensionChange(desiredWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                                    Else
                                                        ws.TrackDimensionChange(desiredToTipWidth, TipToTipW - halfAdjSizes, AnsweredBy.User)
                                                    End If
                                                    wfSettings.DesiredSizeTolerance = halfAdjSizes
                                                    'TFS 541300 -- The adjustments were already done so there is no reason to 
                                                    'run this in the loop again. Only the tolerance changed (to check for the 
                                                    'smaller sizes within the original acceptable tolerance).
                                                    AdjustDesiredSizeDuringProductSearch(args, True)
                                                    wfSettings.DesiredSizeTolerance = prodTolerance
                                                    'TestDesiredWidthAndApplyHeight handles all the mulls
                                                    result = TestDesiredWidthAndApplyHeight(ws, desiredSizeW, wfSettings)
                                                    If (result) Then
                                                        ' The first custom mull width that fits is kept.
                                                        Exit For
                                                    Else
                                                        If (isTT1) Then
                                                            ws.TrackDimensionChange(desiredWidth, TipToTipW, AnsweredBy.User)
                                                            ws.TrackDimensionChange(desiredHeight, TipToTipH, AnsweredBy.User)
                                                        Else
                                                            ws.TrackDimensionChange(desiredToTipWidth, TipToTipW, AnsweredBy.User)
                                                            ws.TrackDimensionChange(desiredToTipHeight, TipToTipH, AnsweredBy.User)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                            End If
                        End If
                    End If
                End If
            End If
            'Set the tolerance
            If (args.ApplyDefaults) Then wfSettings.DesiredSizeTolerance = adjacentTolerance

            ' After a failed default, the inputs stay in the failed list. Without defaults they
            ' are always removed.
            If (result Or Not args.ApplyDefaults) Then
                'Desired Width cleanup code.
                Dim dim1 As Dimension = args.NomenclatureDimensions("Desired Width")
                If dim1 IsNot Nothing Then
                    CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(dim1)
                End If
                dim1 = args.NomenclatureDimensions("Desired Height")
                If dim1 IsNot Nothing Then
                    CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(dim1)
                End If
                dim1 = args.NomenclatureDimensions("Tolerance")
                If dim1 IsNot Nothing Then
                    CType(args.FailedDimensions, ZALDETIAArrayList3).Remove(dim1)
                End If

                'can't get starting failed attributes because we aren't always going to start with a blank window group
                If (args.ApplyDefaults) Then Call SetOtherDimensionDefaults(Nothing, args)
                'force a re-do of the grids and moulds
                If (ws.Width > 0.0F) AndAlso (ws.Height > 0.0F) Then
                    args.WindowGroup.DrawMe()
                    'make sure the start x,y's have been re-calculated'
                    If Not args.WindowGroup.DrawMeUpdatesStartYs Then args.WindowGroup.CalculateStartYs()
                End If
                'at these points in the code there is no way to gauruntee that a field has a answer or that attributes are applied
                'this will need to be done in the control with a VPB call before the user regains focus
            End If
        End If
    End Sub

End Class
