' Decides whether each dimension of the assigned window, windowset or window group is shown and
' locked. The decision uses the dimension's measurement kind, the drawing's shape, answers on
' related dimensions and the tip-to-tip setting. FilterAssignedDimension clears a dimension's
' state, reveals or locks it for its case, passes it through UpdateTipToTipLock, and ends with
' UpdateGeometricLock, which can add a lock but never removes one. The sizing-method members keep
' a per-measurement dictionary of IMeasurementInfo: TrySetMeasurementSizingMethod asks the parent
' chain and this object for permission through the two overridable Allow methods, applies the new
' method to every parametric they collected, and then stores it here. The last members raise this
' class's events and keep a list of added child parametrics that no handler accepted.
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged


#Region "Events"


#End Region

    ''' <summary>
    ''' Filters one dimension at a time and reads Me.Shape and Me.AssignedType, so both must be set
    ''' before it is called. Each handled branch first calls ResetDimensionVisibilityAndLockedState
    ''' and then only sets Visible or Locked to True. A branch's result therefore depends only on
    ''' the current shape and answers, not on what an earlier shape left behind. Locks set by later
    ''' steps in the same call add up and are never undone.
    ''' </summary>
    Protected Overridable Sub FilterAssignedDimension(ByVal SourceDimension As Dimension)
        Select Case SourceDimension.MeasurementKind
            Case MeasurementTypes.Width
                ' Width is always shown, whatever the shape; only its lock depends on the checks
                ' below.
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                SourceDimension.Visible = True

                'lock width dimensions when a rough width is given
                Dim TempDimensions As DimensionList = Nothing
                ' Takes the dimension list of whichever item type is assigned; for any other
                ' assigned type TempDimensions stays Nothing and the rough-width check is skipped.
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        TempDimensions = Me.AssignedWindow.Dimensions
                    Case ADPAssignedItemTypes.Windowset
                        TempDimensions = Me.AssignedWindowset.Dimensions
                    Case ADPAssignedItemTypes.WindowGroup
                        TempDimensions = Me.AssignedWindowGroup.Dimensions
                End Select
                If TempDimensions IsNot Nothing Then
                    Dim RoughWidthDim As Dimension = TempDimensions.FindByType(MeasurementTypes.RoughWidth)
                    ' Locks the width when a RoughWidth dimension exists, has a current answer,
                    ' and that answer's FloatValue is not within 0.001 of -99. Example: a
                    ' FloatValue of 36.5 differs by 135.5, so the width is locked; a FloatValue of
                    ' -99.0 differs by 0, so it stays unlocked.
                    If RoughWidthDim IsNot Nothing AndAlso RoughWidthDim.CurrentAnswer IsNot Nothing AndAlso Not (Math.Abs(RoughWidthDim.CurrentAnswer.FloatValue - (-99.0F)) < 0.001) Then
                        SourceDimension.Locked = True
                    End If
                End If

                ' UpdateTipToTipLock can only set Locked to True, so it never undoes the
                ' rough-width lock applied just above.
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Mirrors the Width branch, with RoughHeight taking the place of RoughWidth in the
            ' lock test.
            Case MeasurementTypes.Height
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                SourceDimension.Visible = True

                'lock height dimensions when a rough height is given
                Dim TempDimensions As DimensionList = Nothing
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.Window
                        TempDimensions = Me.AssignedWindow.Dimensions
                    Case ADPAssignedItemTypes.Windowset
                        TempDimensions = Me.AssignedWindowset.Dimensions
                    Case ADPAssignedItemTypes.WindowGroup
                        TempDimensions = Me.AssignedWindowGroup.Dimensions
                End Select
                If TempDimensions IsNot Nothing Then
                    Dim RoughHeightDim As Dimension = TempDimensions.FindByType(MeasurementTypes.RoughHeight)
                    ' Same -99 tolerance test as the width branch, applied to the rough height's
                    ' current answer.
                    If RoughHeightDim IsNot Nothing AndAlso RoughHeightDim.CurrentAnswer IsNot Nothing AndAlso Not (Math.Abs(RoughHeightDim.CurrentAnswer.FloatValue - (-99.0F)) < 0.001) Then
                        SourceDimension.Locked = True
                    End If
                End If
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' A rough width is shown only when at least one of its answers is visible; with zero
            ' visible answers it stays hidden after the reset, though it can still be locked.
            Case MeasurementTypes.RoughWidth
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                If SourceDimension.Answers.VisibleAnswerCount > 0 Then SourceDimension.Visible = True
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Same rule as RoughWidth: visibility follows the count of visible answers.
            Case MeasurementTypes.RoughHeight
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                If SourceDimension.Answers.VisibleAnswerCount > 0 Then SourceDimension.Visible = True
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' HeightA is shown only for the shapes listed below; for any other shape it stays
            ' hidden but can still be locked by the steps that follow.
            Case MeasurementTypes.HeightA
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, _
                                                          ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner, _
                                                           ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedAsymmetricalEyebrow, _
                                                            ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.ExtendedGothicEyebrow, _
                                                             ExtendedShapes.ExtendedEllipse
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' HeightB is shown only for clipped-corner, double-clipped-corner and truncated-hip
            ' shapes.
            Case MeasurementTypes.HeightB
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner, _
                                  ExtendedShapes.TruncatedHip
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' GothicRadius is never made visible here; after the reset only its lock can change.
            Case MeasurementTypes.GothicRadius
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' DiagonalA is shown for the two extended triangles and the two clipped-corner shapes,
            ' and its current answer then decides whether DiagonalB and DiagonalC appear.
            Case MeasurementTypes.DiagonalA
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, _
                                          ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' DiagonalB and DiagonalC are shown only for the same four shapes, and only when the
            ' assigned item's DiagonalA has a current answer whose BackendName is "Yes". Whether
            ' DiagonalA is visible is not checked here. A shown DiagonalC is also locked, while a
            ' shown DiagonalB stays editable.
            Case MeasurementTypes.DiagonalB, MeasurementTypes.DiagonalC
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, _
                           ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                        Dim TempDim As Dimension = Nothing
                        Select Case Me.AssignedType
                            Case ADPAssignedItemTypes.Window
                                TempDim = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.DiagonalA)
                            Case ADPAssignedItemTypes.Windowset
                                TempDim = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.DiagonalA)
                            Case ADPAssignedItemTypes.WindowGroup
                                TempDim = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.DiagonalA)
                        End Select

                        ' If DiagonalA is missing or has no current answer, both diagonals stay
                        ' hidden and unlocked after the reset.
                        If TempDim IsNot Nothing AndAlso TempDim.CurrentAnswer IsNot Nothing AndAlso TempDim.CurrentAnswer.BackendName = "Yes" Then
                            SourceDimension.Visible = True
                            If SourceDimension.MeasurementKind = MeasurementTypes.DiagonalC Then SourceDimension.Locked = True
                        End If

                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Throat is shown for the round, eyebrow, gothic and full-circle shapes listed below.
            Case MeasurementTypes.Throat
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.HalfRound, ExtendedShapes.Eyebrow, _
                                            ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedAsymmetricalEyebrow, _
                                             ExtendedShapes.QuarterRound, ExtendedShapes.QuarterEyebrow, _
                                             ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.GothicEyebrow, ExtendedShapes.ExtendedGothicEyebrow, _
                                             ExtendedShapes.FullCircle
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' SweepAngle is shown only for Ellipse, ExtendedEllipse and FullOval.
            Case MeasurementTypes.SweepAngle
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.Ellipse, ExtendedShapes.ExtendedEllipse, ExtendedShapes.FullOval
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Radius is shown and locked for the same three oval shapes, so it can be displayed
            ' but not edited there.
            Case MeasurementTypes.Radius
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.Ellipse, ExtendedShapes.ExtendedEllipse, ExtendedShapes.FullOval
                        SourceDimension.Visible = True
                        SourceDimension.Locked = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Depth is shown for the right-triangle, clipped-corner, quarter-round,
            ' quarter-eyebrow and quarter-ellipse shapes listed below.
            Case MeasurementTypes.Depth
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                Select Case Me.Shape
                    Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.RightTriangle, ExtendedShapes.ClippedCorner, _
                                                     ExtendedShapes.QuarterRound, ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.QuarterEyebrow, ExtendedShapes.QuarterEllipse, ExtendedShapes.ExtendedQuarterEllipse
                        SourceDimension.Visible = True
                End Select
                UpdateTipToTipLock(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
                'check if depth is supported
                Dim NotSupportedAnswer As Answer = SourceDimension.Answers("NotSupported")
                ' The NotSupported answer is hidden before validation runs, so
                ' ValidateCurrentAnswerShared already sees it as hidden.
                If NotSupportedAnswer IsNot Nothing Then NotSupportedAnswer.Visible = False
                ' All three assigned types make the same validation call; any other assigned type
                ' skips validation entirely.
                Select Case AssignedType
                    Case ADPAssignedItemTypes.Window
                        QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                    Case ADPAssignedItemTypes.Windowset
                        QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                    Case ADPAssignedItemTypes.WindowGroup
                        QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                End Select
            ' Reveal dimensions stay hidden and unlocked here apart from the NotSpecified lock.
            ' They skip UpdateTipToTipLock, but UpdateGeometricLock at the end can still lock
            ' them.
            Case MeasurementTypes.RevealLeft, MeasurementTypes.RevealRight
                ResetDimensionVisibilityAndLockedState(SourceDimension)
                'measurement sources for all opening types
                If Me.Shape = ExtendedShapes.NotSpecified Then SourceDimension.Locked = True
            ' Dimensions whose measurement kind has no case above are matched by backend name,
            ' then by their tip-to-tip mapping. A dimension that matches neither is never reset,
            ' so it keeps its previous Visible and Locked state and only UpdateGeometricLock
            ' touches it.
            Case Else
                Select Case SourceDimension.BackendName
                    ' Hold Width and Hold Height are always shown and unlocked at this point; Hold
                    ' Height can still be locked later by UpdateGeometricLock through the parent
                    ' grid check.
                    Case "Hold Width"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        SourceDimension.Visible = True
                    Case "Hold Height"
                        ResetDimensionVisibilityAndLockedState(SourceDimension)
                        SourceDimension.Visible = True
                    Case Else
                        ' A tip-to-tip dimension is handled according to the plain measurement
                        ' type it maps to.
                        If QnAHelpers.IsTipToTipDimension(SourceDimension) Then
                            Select Case QnAHelpers.GetTipToTipDimensionMeasurementType(SourceDimension)
                                ' Same rule as the plain DiagonalB and DiagonalC case, with two
                                ' differences: DiagonalA is found by scanning for a dimension
                                ' whose tip-to-tip mapping is DiagonalA, and it must also be
                                ' visible. No lock is applied to a tip-to-tip DiagonalC here.
                                Case MeasurementTypes.DiagonalB, MeasurementTypes.DiagonalC
                                    ResetDimensionVisibilityAndLockedState(SourceDimension)
                                    Select Case Me.Shape
                                        Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, _
                                                ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                                            Dim DiagonalADim As Dimension = Nothing
                                            Select Case Me.AssignedType
                                                Case ADPAssignedItemTypes.Window
                                                    ' Exit For keeps the first matching dimension in
                                                    ' list order; later matches are ignored.
                                                    For Each AssignedDimension As Dimension In Me.AssignedWindow.Dimensions
                                                        If QnAHelpers.GetTipToTipDimensionMeasurementType(AssignedDimension) = MeasurementTypes.DiagonalA Then
                                                            DiagonalADim = AssignedDimension
                                                            Exit For
                                                        End If
                                                    Next
                                                Case ADPAssignedItemTypes.Windowset
                                                    For Each AssignedDimension As Dimension In Me.AssignedWindowset.Dimensions
                                                        If QnAHelpers.GetTipToTipDimensionMeasurementType(AssignedDimension) = MeasurementTypes.DiagonalA Then
                                                            DiagonalADim = AssignedDimension
                                                            Exit For
                                                        End If
                                                    Next
                                                Case ADPAssignedItemTypes.WindowGroup
                                                    For Each AssignedDimension As Dimension In Me.AssignedWindowGroup.Dimensions
                                                        If QnAHelpers.GetTipToTipDimensionMeasurementType(AssignedDimension) = MeasurementTypes.DiagonalA Then
                                                            DiagonalADim = AssignedDimension
                                                            Exit For
                                                        End If
                                                    Next
                                            End Select

                                            If DiagonalADim IsNot Nothing AndAlso DiagonalADim.Visible AndAlso DiagonalADim.CurrentAnswer IsNot Nothing AndAlso DiagonalADim.CurrentAnswer.BackendName = "Yes" Then
                                                SourceDimension.Visible = True
                                            End If
                                    End Select
                                ' Only window groups and windowsets fill AssignedDimensions; for a
                                ' window assignment the tip-to-tip depth stays hidden, although
                                ' its answers are still validated below.
                                Case MeasurementTypes.Depth
                                    ResetDimensionVisibilityAndLockedState(SourceDimension)

                                    Dim AssignedDimensions As DimensionList = Nothing
                                    Select Case Me.AssignedType
                                        Case ADPAssignedItemTypes.WindowGroup
                                            AssignedDimensions = Me.AssignedWindowGroup.Dimensions
                                        Case ADPAssignedItemTypes.Windowset
                                            AssignedDimensions = Me.AssignedWindowset.Dimensions
                                    End Select

                                    If AssignedDimensions IsNot Nothing Then
                                        ' When the tip-to-tip type is anything but NotSpecified,
                                        ' this dimension copies the visibility of the plain
                                        ' dimension of the mapped type. The copy reflects that
                                        ' dimension's state right now, so the plain dimension must
                                        ' be filtered first for the copy to be current.
                                        Dim GroupType As TipToTipTypes = GetTipToTipType(AssignedDimensions)
                                        If GroupType <> TipToTipTypes.NotSpecified Then
                                            Dim AssignedDim As Dimension = GetDimensionByType(QnAHelpers.GetTipToTipDimensionMeasurementType(SourceDimension))
                                            If AssignedDim IsNot Nothing Then
                                                SourceDimension.Visible = AssignedDim.Visible
                                            End If
                                        End If
                                    End If

                                    'check if tip to tip group is supported
                                    Dim NotSupportedAnswer As Answer = SourceDimension.Answers("NotSupported")
                                    ' As with the plain Depth, NotSupported is hidden before
                                    ' validation so the validation sees it as hidden.
                                    If NotSupportedAnswer IsNot Nothing Then NotSupportedAnswer.Visible = False
                                    Select Case AssignedType
                                        Case ADPAssignedItemTypes.Window
                                            QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                                        Case ADPAssignedItemTypes.Windowset
                                            QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                                        Case ADPAssignedItemTypes.WindowGroup
                                            QnAHelpers.ValidateCurrentAnswerShared(SourceDimension, True)
                                    End Select
                                ' Other tip-to-tip dimensions follow the same pattern as Depth,
                                ' but a tip-to-tip type of Off also keeps them hidden. Example:
                                ' Off or NotSpecified leaves the dimension hidden, while any other
                                ' type copies the plain dimension's current visibility.
                                Case Else
                                    ResetDimensionVisibilityAndLockedState(SourceDimension)
                                    Dim TempDimensions As DimensionList = Nothing
                                    If Me.AssignedType = ADPAssignedItemTypes.WindowGroup Then
                                        TempDimensions = Me.AssignedWindowGroup.Dimensions
                                    ElseIf Me.AssignedType = ADPAssignedItemTypes.Windowset Then
                                        TempDimensions = Me.AssignedWindowset.Dimensions
                                    End If

                                    If TempDimensions IsNot Nothing Then
                                        Dim GroupType As TipToTipTypes = GetTipToTipType(TempDimensions)
                                        Select Case GroupType
                                            Case TipToTipTypes.Off, TipToTipTypes.NotSpecified
                                            Case Else
                                                Dim TempDim As Dimension = GetDimensionByType(QnAHelpers.GetTipToTipDimensionMeasurementType(SourceDimension))
                                                If TempDim IsNot Nothing Then SourceDimension.Visible = TempDim.Visible
                                        End Select
                                    End If

                            End Select
                        End If
                End Select
        End Select

        'set geometric criterias
        UpdateGeometricLock(SourceDimension)
    End Sub

    ''' <summary>
    ''' Clears both flags so each branch of FilterAssignedDimension builds its result from scratch.
    ''' Without this, a lock or visibility left by an earlier shape would stay, because later steps
    ''' only set these flags to True.
    ''' </summary>
    Protected Sub ResetDimensionVisibilityAndLockedState(ByVal SourceDimension As Dimension)
        SourceDimension.Visible = False
        SourceDimension.Locked = False
    End Sub

    ''' <summary>
    ''' Acts only for window-group assignments, where any tip-to-tip type other than NotSpecified
    ''' locks the dimension. The method never unlocks, and for windows and windowsets it does
    ''' nothing.
    ''' </summary>
    Protected Sub UpdateTipToTipLock(ByVal SourceDimension As Dimension)
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.WindowGroup
                ' do not unlock dimension directly in dimension list because of missing reset
                ' in this case revealDim could be locked by HngHght/WthChgd event because of
                ' measurementsources set geometric criterias
                If Me.AssignedWindowGroup.TipToTipType <> TipToTipTypes.NotSpecified Then SourceDimension.Locked = True
        End Select
    End Sub

    ''' <summary>
    ''' Adds geometric locks after the per-kind filtering and never unlocks. It runs last in
    ''' FilterAssignedDimension so it sees the lock state the branches produced.
    ''' </summary>
    Protected Sub UpdateGeometricLock(ByVal SourceDimension As Dimension)
        Dim CheckParentRows As Boolean = False
        Dim MeasurementType As MeasurementTypes = SourceDimension.MeasurementKind
        ' A tip-to-tip dimension is resolved to its mapped type so the Select below treats it like
        ' the plain dimension.
        If MeasurementType = MeasurementTypes.TipToTip Then MeasurementType = QnAHelpers.GetTipToTipDimensionMeasurementType(SourceDimension)

        CheckParentRows = False

        ' The switch uses the resolved measurement type, so a tip-to-tip dimension is handled
        ' like the plain dimension it maps to.
        Select Case MeasurementType
            Case MeasurementTypes.Throat, MeasurementTypes.HeightA, MeasurementTypes.HeightB, _
                 MeasurementTypes.Depth, MeasurementTypes.SweepAngle, MeasurementTypes.Radius, _
                 MeasurementTypes.Length, MeasurementTypes.Angle, _
                 MeasurementTypes.RevealLeft, MeasurementTypes.RevealRight, _
                 MeasurementTypes.DiagonalB, MeasurementTypes.DiagonalC, _
                 MeasurementTypes.GothicRadius
                ' Locks shape-driven measurements only when IsShapeManaged returns True; an
                ' existing lock is kept because IsShapeManaged is consulted only while the
                ' dimension is unlocked.
                If Not SourceDimension.Locked Then SourceDimension.Locked = IsShapeManaged()
            ' Height, and Hold Height through the Else branch, depend on the nearest grid ancestor
            ' rather than on this parametric's own shape.
            Case MeasurementTypes.Height
                CheckParentRows = True
            Case Else
                If SourceDimension.BackendName = "Hold Height" Then
                    CheckParentRows = True
                End If
        End Select

        If CheckParentRows Then
            Dim ParentParametric As AAdvacnedDrawingParametric = Me.ParentADP
            ' Walks up ParentADP to the first ancestor whose manager type is GridManager; with no
            ' such ancestor the loop ends on Nothing and no lock is added.
            While (ParentParametric IsNot Nothing) AndAlso (ParentParametric.ADPManagerType <> ADPManagerTypes.GridManager)
                ParentParametric = ParentParametric.ParentADP
            End While
            ' Locks when that grid's shape is not Rectangle and it has exactly one row. Example: a
            ' HalfRound grid with RowCount 1 locks the height, while RowCount 2 leaves it
            ' unchanged. The DirectCast relies on every GridManager-typed parametric being an
            ' AADPGridManager.
            If ParentParametric IsNot Nothing AndAlso ParentParametric.Shape <> ExtendedShapes.Rectangle AndAlso DirectCast(ParentParametric, AADPGridManager).RowCount = 1 Then
                SourceDimension.Locked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up a dimension by type in the assigned item's list; for an assigned type other than
    ''' window, windowset or window group it returns Nothing.
    ''' </summary>
    Protected Function GetDimensionByType(ByVal MeasurementType As MeasurementTypes) As Dimension
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.Window
                Return GetDimensionByType(Me.AssignedWindow.Dimensions, MeasurementType)
            Case ADPAssignedItemTypes.Windowset
                Return GetDimensionByType(Me.AssignedWindowset.Dimensions, MeasurementType)
            Case ADPAssignedItemTypes.WindowGroup
                Return GetDimensionByType(Me.AssignedWindowGroup.Dimensions, MeasurementType)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' SourceDimensions must not be Nothing, since FindByType is called on it directly.
    ''' </summary>
    Protected Function GetDimensionByType(ByVal SourceDimensions As DimensionList, ByVal MeasurementType As MeasurementTypes) As Dimension
        Return SourceDimensions.FindByType(MeasurementType)
    End Function

#Region " Standard Dimension "

    ''' <summary>
    ''' Locks width and height for both quarter-round shapes. A dimension missing from the list is
    ''' skipped, and every other shape leaves all locks unchanged.
    ''' </summary>
    Private Sub FilterStandardDimensions(ByVal SourceDimensions As DimensionList)
        Dim WidthDimension As Dimension = SourceDimensions.FindByType(MeasurementTypes.Width)
        Dim HeightDimension As Dimension = SourceDimensions.FindByType(MeasurementTypes.Height)
        Dim HeightADim As Dimension = SourceDimensions.FindByType(MeasurementTypes.HeightA)
        Dim HeightBDim As Dimension = SourceDimensions.FindByType(MeasurementTypes.HeightB)
        Dim ThroatDim As Dimension = SourceDimensions.FindByType(MeasurementTypes.Throat)
        Dim SweepAngleDim As Dimension = SourceDimensions.FindByType(MeasurementTypes.SweepAngle)
        Dim RadiusDim As Dimension = SourceDimensions.FindByType(MeasurementTypes.Radius)
        Dim DepthDim As Dimension = SourceDimensions.FindByType(MeasurementTypes.Depth)

        Select Case Me.Shape
            Case ExtendedShapes.QuarterRound
                If WidthDimension IsNot Nothing Then WidthDimension.Locked = True
                If HeightDimension IsNot Nothing Then HeightDimension.Locked = True
            Case ExtendedShapes.ExtendedQuarterRound
                If WidthDimension IsNot Nothing Then WidthDimension.Locked = True
                If HeightDimension IsNot Nothing Then HeightDimension.Locked = True
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' The base version does nothing; subclasses override it to filter their own questions and
    ''' answers.
    ''' </summary>
    Public Overridable Sub FilterAssignedQuestions() Implements IAdvancedDrawingParametric.FilterAssignedQuestions
        'override this function to filter specific question-answer of child implementations
    End Sub

#Region " MeasurementInfo "

    ' Method to check if measurement info is available for a measurement type.
    Public Function IsMeasurementInfoAvailable(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As Boolean Implements IAdvancedDrawingParametric.IsMeasurementInfoAvailable
        ' A measurement counts as available only if its key is registered and its stored info is
        ' not Nothing, so a key registered with Nothing reports False.
        Return (Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) AndAlso (Me.MeasurementsInfo(SourceMeasurementType) IsNot Nothing))
    End Function

    ' Method to get measurement info for specific measurement type.
    Public Function GetMeasurementInfo(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As WeltaRia.PKLibrary.IMeasurementInfo Implements IAdvancedDrawingParametric.GetMeasurementInfo
        ' Returns Nothing both for unregistered keys and for keys registered with Nothing, so
        ' callers cannot tell those two cases apart.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) Then Return Me.MeasurementsInfo(SourceMeasurementType)
        Return Nothing
    End Function

    ' Method to set measurement information for the current child adp.
    ' The information however needs to be passed down the hierarchy first.
    Public Function SetMeasurementInfo(ByVal SourceMeasurementType As WeltaRia.PKLibrary.ExtendedMeasurementTypes, ByVal SourceInfo As IMeasurementInfo) As Boolean Implements IAdvancedDrawingParametric.SetMeasurementInfo
        ' Only replaces the info for keys already present; it never adds a key. The set of
        ' measurements is therefore fixed by whatever fills MeasurementsInfo, and unknown keys
        ' return False.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) Then
            Me.MeasurementsInfo(SourceMeasurementType) = SourceInfo
            Return True
        End If
        Return False
    End Function

    ' Method to change the sizing method of the current child and find its parent and change their selection as well.
    Public Sub SetMeasurementSizingMethod(ByVal SourceMeasurementType As WeltaRia.PKLibrary.ExtendedMeasurementTypes, ByVal SizingMethod As WeltaRia.PKLibrary.MeasurementSizingMethods, ByVal Reason As WeltaRia.PKLibrary.MeasurementSizingMethodReasons) Implements IAdvancedDrawingParametric.SetMeasurementSizingMethod
        ' An unregistered measurement is ignored without any error or return value.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) Then
            If Me.MeasurementsInfo(SourceMeasurementType) Is Nothing OrElse Me.MeasurementsInfo(SourceMeasurementType).SizingMethod <> SizingMethod Then
                ' A missing info or a different method replaces the whole info object. Reason
                ' flags from the old entry are dropped and only Reason remains.
                SetMeasurementInfo(SourceMeasurementType, AMeasurementInfo.GetMeasurementInfo(SizingMethod, Reason))
            Else
                ' When the method is unchanged, a non-None Reason is OR-ed into the existing flags
                ' rather than replacing them. Example: existing UserSpecified plus Reason Locked
                ' leaves both flags set; Reason None changes nothing.
                If Reason <> MeasurementSizingMethodReasons.None Then Me.MeasurementsInfo(SourceMeasurementType).SizingMethodReason = Reason Or Me.MeasurementsInfo(SourceMeasurementType).SizingMethodReason
            End If
        End If
    End Sub

    ' Method to get the measurement sizing information.
    Public Function GetMeasurementSizingMethod(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As MeasurementSizingMethods Implements IAdvancedDrawingParametric.GetMeasurementSizingMethod
        ' Falls back to NotSpecified both for an unregistered key and for a key whose info is
        ' Nothing.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) AndAlso Me.MeasurementsInfo(SourceMeasurementType) IsNot Nothing Then Return Me.MeasurementsInfo(SourceMeasurementType).SizingMethod
        Return MeasurementSizingMethods.NotSpecified
    End Function

    ' Method to get the measurement sizing reason.
    Public Function GetMeasurementSizingMethodReason(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As MeasurementSizingMethodReasons Implements IAdvancedDrawingParametric.GetMeasurementSizingMethodReason
        ' Returns the stored reason flags, or None when the key is not registered.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) Then Return Me.MeasurementsInfo(SourceMeasurementType).SizingMethodReason
        Return MeasurementSizingMethodReasons.None
    End Function

    ' Method attempts to set the measurement info on the current adp. The adp to sizing method
    ' change is checked before the method is initiated.
    Public Function TrySetMeasurementSizingMethod(ByVal SourceMeasurementType As ExtendedMeasurementTypes, ByVal SizingMethod As WeltaRia.PKLibrary.MeasurementSizingMethods, ByVal Reason As WeltaRia.PKLibrary.MeasurementSizingMethodReasons) As Boolean
        ' Returns False for an unregistered measurement. Otherwise it always ends with True,
        ' unless one of the two permission checks refuses the change.
        If Me.MeasurementsInfo.ContainsKey(SourceMeasurementType) Then
            ' Collects the parametrics the Allow methods add to their output list; each of them
            ' receives the new sizing method once both checks have passed.
            Dim TempADPs As New List(Of AAdvacnedDrawingParametric)
            If Me.MeasurementsInfo(SourceMeasurementType) Is Nothing OrElse Me.MeasurementsInfo(SourceMeasurementType).SizingMethod <> SizingMethod Then
                'try to set measurement info for current measurement from top to bottom
                If Me.ParentADP IsNot Nothing AndAlso Me.ParentADP.AllowChildSizingMethodChange(Me, Me, SourceMeasurementType, SizingMethod, True, TempADPs) = False Then Return False
                ' Me is passed as the source, so the base check skips its Locked and UserSpecified
                ' test: this object's own flags never block its own change, and only an override
                ' can refuse here.
                If Not Me.AllowParentChangeMySizingMethod(Me, Me, SourceMeasurementType, SizingMethod, True, TempADPs) Then Return False

                For Each TempADP As AAdvacnedDrawingParametric In TempADPs
                    ' Collected parametrics get reason None. A changed method replaces their info
                    ' with a None reason; an unchanged method leaves their existing flags as they
                    ' are.
                    TempADP.SetMeasurementSizingMethod(SourceMeasurementType, SizingMethod, MeasurementSizingMethodReasons.None)
                Next

                ' This object is updated last and is the only one that keeps the given Reason; the
                ' key was already confirmed present, so the set succeeds.
                SetMeasurementInfo(SourceMeasurementType, AMeasurementInfo.GetMeasurementInfo(SizingMethod, Reason))
            Else
                ' Same flag merge as in SetMeasurementSizingMethod: no permission check is needed
                ' because the method itself does not change.
                If Reason <> MeasurementSizingMethodReasons.None Then Me.MeasurementsInfo(SourceMeasurementType).SizingMethodReason = Reason Or Me.MeasurementsInfo(SourceMeasurementType).SizingMethodReason
            End If
            Return True
        End If
        Return False
    End Function

    ' Every adp implementation that has a sizing method property needs to override this method.
    Public Overridable Function AllowChildSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean Implements IAdvancedDrawingParametric.AllowChildSizingMethodChange
        ' The base version allows every change and adds nothing to output, so without an override
        ' a parent never blocks or collects anything.
        Return True
    End Function

    ' Every adp implementation that has a sizing method property needs to override this method.
    Public Overridable Function AllowParentChangeMySizingMethod(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean Implements IAdvancedDrawingParametric.AllowParentChangeMySizingMethod
        ' Only a request that would change the method and that comes from another parametric is
        ' checked; an unchanged method, or a request from this object itself, is always allowed.
        If (Me.GetMeasurementSizingMethod(measurement) <> newSizingMethod) AndAlso (sourceADP IsNot Me) Then
            Dim TempSizingMethodReason As MeasurementSizingMethodReasons = Me.GetMeasurementSizingMethodReason(measurement)
            'do not allow change, as user info should not be changed not part of the adp
            If (Not (TempSizingMethodReason And MeasurementSizingMethodReasons.Locked) = 0) Then Return False
            If (changeIfUserSpecified = False) AndAlso (Not (TempSizingMethodReason And MeasurementSizingMethodReasons.UserSpecified) = 0) Then Return False
        End If

        Return True
    End Function

#End Region

#Region " Raise Events "

    ''' <summary>
    ''' Raises the PropertyChanged event required by INotifyPropertyChanged, with this object as
    ''' sender.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

    ''' <summary>
    ''' Raises DimensionChanged carrying the name of the dimension that changed.
    ''' </summary>
    Protected Overridable Sub OnDimensionChanged(ByVal DimensionName As String)
        RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(DimensionName))
    End Sub

    ''' <summary>
    ''' Passes both the original and the most recent recalculation source along with the direction,
    ''' so handlers can tell where a recalculation chain started and where it came from.
    ''' </summary>
    Protected Overridable Sub OnRecalculated(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        RaiseEvent Recalculated(Me, New RecalculatedEventArgs(RecalculationSource, LastRecalculationSource, RecalculationDirection))
    End Sub

    ''' <summary>
    ''' After the event is raised, a handler that sets Handled removes the child from
    ''' UnhandledAddedChildADPs. Otherwise the child is added, but only while
    ''' TrackUnhandledAddedChildADPs is on. The Contains checks keep the list free of duplicates,
    ''' and a removal for a child that is not in the list does nothing.
    ''' </summary>
    Protected Overridable Sub OnSubParametricAdded(ByVal ParentParametric As AAdvacnedDrawingParametric, ByVal NewParametric As AAdvacnedDrawingParametric)
        Dim TempArgs As New SubParametricAddedEventArgs(ParentParametric, NewParametric)
        RaiseEvent SubParametricAdded(Me, TempArgs)
        If TempArgs.Handled Then
            If UnhandledAddedChildADPs.Contains(NewParametric) Then UnhandledAddedChildADPs.Remove(NewParametric)
        Else
            If TrackUnhandledAddedChildADPs AndAlso (Not UnhandledAddedChildADPs.Contains(NewParametric)) Then UnhandledAddedChildADPs.Add(NewParametric)
        End If
    End Sub

#End Region

End Class
