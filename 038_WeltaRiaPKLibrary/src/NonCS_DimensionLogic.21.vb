Imports WeltaRia
Imports WeltaRia.Dimensions
Imports ZALDETIA.MathLibrary
Imports WeltaRia.SharedLibrary
Imports WeltaRia.AppSettings
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic

    Inherits WeltaRia.VSAPKLibrary

#Region "CallSize to FrameSize offset Function"

    ''' <summary>
    ''' Gets or sets the Call Size To Frame Size offsets.
    ''' </summary>
    ''' <param name="sourceUnit">The source window.</param>
    ''' <param name="offsets">The offsets.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CallSizeToFrameSizeOffsets(ByVal sourceUnit As AWindow, ByVal offsets As OffsetSettings) As OffsetSettings

        Dim bCallSizeForComponents As Boolean = True

        'If MultiPanel use the width of the Panel for the Call size dimension
        If bCallSizeForComponents And MultiPanelSlabCallSize(sourceUnit) Then
            Dim drawingInfo As DrawingInformation = DirectCast(LibraryObject.RunPKLibraryClassFunction( _
                220, "WindowDrawing", "GetDrawingDetails", New Object() {sourceUnit}), DrawingInformation)
            ' The drawing details are cached on the unit so later drawing code for this unit can
            ' reuse them.
            SharedLibrary.SetWindowDrawingInfoCache(sourceUnit, drawingInfo)

            Dim callWidthDimension As WeltaRia.Dimension = sourceUnit.Dimensions("Call Width")
            Dim MPtoFrameOffsets As OffsetSettings = Nothing

            ' Side offsets change only when the call width holds a positive answer; otherwise the
            ' offsets passed in are returned unchanged for width.
            If callWidthDimension IsNot Nothing AndAlso _
                callWidthDimension.CurrentAnswer IsNot Nothing AndAlso _
                callWidthDimension.CurrentAnswer.FloatValue > 0 Then
                'The Call width dimension has a value

                If drawingInfo.ParametricName = "MultiPanelDoor" Then
                    'Check if panels currently exist

                    Dim panelList As New MultiPanelHelpers.PanelInfoList(drawingInfo.Parameters)
                    For Each panel As MultiPanelHelpers.PanelInfo In panelList
                        ' Every panel is set to the full call width before the overall panel width
                        ' is summed.
                        panel.Width = callWidthDimension.CurrentAnswer.FloatValue
                    Next

                    MPtoFrameOffsets = MultiPanelHelpers.GetFrameToPanelOffsets(drawingInfo.Parameters)

                    ' The width offset is converted to Integer before it is added, so any
                    ' fractional part is rounded away. For example, panels totalling 70 with an
                    ' offset of 2 against a call width of 68 give 72.
                    Dim overallPanelWidth As Single = panelList.CalculateOverallPanelWidth + CType(MPtoFrameOffsets.WidthOffset, Integer)
                    If overallPanelWidth > 0 Then
                        ' The surplus is split evenly between the two sides; in the example, (72 -
                        ' 68) / 2 = 2 is added to each side. If the panels are narrower than the
                        ' call width, the result is negative and both side offsets shrink.
                        Dim halfWidthDiff As Single = (overallPanelWidth - callWidthDimension.CurrentAnswer.FloatValue) / 2
                        offsets.RightSideOffset += halfWidthDiff
                        offsets.LeftSideOffset += halfWidthDiff
                    End If
                End If
            End If

            Dim callHeightDimension As WeltaRia.Dimension = sourceUnit.Dimensions("Call Height")

            If callHeightDimension IsNot Nothing AndAlso _
                callHeightDimension.CurrentAnswer IsNot Nothing AndAlso _
                callHeightDimension.CurrentAnswer.FloatValue > 0 Then
                'The Call height dimension has a value

                If drawingInfo.ParametricName = "MultiPanelDoor" Then
                    'Check if panels currently exist

                    If MPtoFrameOffsets Is Nothing Then
                        MPtoFrameOffsets = MultiPanelHelpers.GetFrameToPanelOffsets(drawingInfo.Parameters)
                    End If
                    offsets.TopOffset += MPtoFrameOffsets.TopOffset
                    offsets.BottomOffset += MPtoFrameOffsets.BottomOffset
                End If
            End If
        End If

        Return offsets
    End Function

    ''' <summary>
    ''' Overridable hook. The base returns False, so only a derived class can enable the multi-panel
    ''' call size branch.
    ''' </summary>
    Public Overridable Function MultiPanelSlabCallSize(ByVal sourceUnita As AWindow) As Boolean
        Return False
    End Function

#End Region

#Region "Derived Frame from Call Size Logic"

    ''' <summary>
    ''' Gets or sets the sync frame width to call width. This custom window property will be checked to determine if the set full procedure should automatically set 
    ''' the Frame width sizes to the call width sizes.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub SyncFrameSizeToCallSize(ByVal SourceWindow As AWindow)
        ' The workflow settings are read once and shared by both the width and the height sync.
        Dim CurrentSizeSyncSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)

        'Determine if dimension should be synced with call sizes
        Dim bSyncFrameWidth As Boolean = False
        Dim bSyncFrameHeight As Boolean = False

        ' A missing property means "do not sync". CBool throws if the stored value cannot be
        ' converted to Boolean.
        If Not IsNothing(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth")) Then
            bSyncFrameWidth = CBool(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth"))
        End If
        If Not IsNothing(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight")) Then
            bSyncFrameHeight = CBool(SharedLibrary.GetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight"))
        End If

        If bSyncFrameWidth = True Then
            ' -1 is the fallback when there is no frame value; the private overload ignores frame
            ' sizes that are not positive.
            SyncFrameSizeToCallSize(SourceWindow.Dimensions.GetDimensionValue("Frame Width", -1), SourceWindow.Dimensions("Call Width"), CurrentSizeSyncSettings)
        End If
        If bSyncFrameHeight = True Then
            SyncFrameSizeToCallSize(SourceWindow.Dimensions.GetDimensionValue("Frame Height", -1), SourceWindow.Dimensions("Call Height"), CurrentSizeSyncSettings)
        End If

        ' Both flags are cleared after the sync, so each request syncs once. These lines must stay
        ' after the two sync calls, or the flags read above would already be False.
        SharedLibrary.SetCustomWindowProperty(SourceWindow, "SyncFrameWidthToCallWidth", False)
        SharedLibrary.SetCustomWindowProperty(SourceWindow, "SyncFrameHeightToCallHeight", False)

    End Sub

    ''' <summary>
    ''' The frame size comes from the caller, and the call dimension may be Nothing, in which case
    ''' nothing happens. The frame backend name is used only in the log text.
    ''' </summary>
    Private Sub SyncFrameSizeToCallSize(ByVal frameSize As Single, ByVal callSizeDimension As WeltaRia.Dimension, ByVal wfSettigns As DimensionWorkflowSettingsTS)


        If callSizeDimension Is Nothing Then Return
        Dim bUpdateCallSizeAnswer As Boolean = False

        Dim frameBackendName As String = String.Empty

        'Validate if slab is larger then frame opening. Set frame size based on this width
        Select Case callSizeDimension.BackendName
            Case "Call Width"
                frameBackendName = "Frame Width"
            Case "Call Height"
                ' Call heights of other measurement kinds leave the frame name empty in the log
                ' message.
                Select Case callSizeDimension.MeasurementKind
                    Case MeasurementTypes.WindowHeight
                        frameBackendName = "Frame Height"
                    Case MeasurementTypes.FlushDoorHeight
                        frameBackendName = "Frame Short Side"
                End Select

        End Select

        ' The call size is touched only when the frame size is positive and differs from it.
        ' Passing -1 as the frame fallback therefore leaves the call size alone when there is no
        ' frame value.
        bUpdateCallSizeAnswer = (frameSize > 0 AndAlso frameSize <> callSizeDimension.Value)

        Select Case wfSettigns.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.Representative, _
            DimensionWorkflowSettingsTS.WorkflowTypes.Slab, _
            DimensionWorkflowSettingsTS.WorkflowTypes.SlabFillWindow
                ' In these workflows an unset call size (value 0 or less) is never overwritten
                ' from the frame. Other workflows may fill an empty call size.
                bUpdateCallSizeAnswer = (bUpdateCallSizeAnswer AndAlso callSizeDimension.Value > 0)

        End Select

        If bUpdateCallSizeAnswer = True Then

            Dim bSpecialFrameCase As Boolean = (frameSize < 0 And (callSizeDimension.Value = 0 Or callSizeDimension.Value = -1))
            If bSpecialFrameCase = False Then

                StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncCallSizeToFrameSize>  Call Size Dimension """ & callSizeDimension.BackendName & """ Updated To Syncronized With Frame Dimension """ & frameBackendName & """", "", StatusErrorLevels.Information)
                ' The call size is first set to -99, then snapped to a matching answer below. If
                ' no visible answer equals the frame size, the -99 answer stays in place.
                SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(callSizeDimension, -99)

                'Loop through answers and find the one that corresponds to a SDL frame value
                For Each loopAnswer As WeltaRia.Answer In callSizeDimension.Answers
                    ' Exact Single equality is used, so a frame size of 35.5 snaps to a 35.5
                    ' answer but not to one stored as 35.4999. Hidden answers are never chosen.
                    If loopAnswer.Visible AndAlso loopAnswer.FloatValue = frameSize Then
                        'Snap dimension
                        callSizeDimension.SetCurrentAnswerAndAnsweredBy(loopAnswer, AnsweredBy.System)
                        ' When several visible answers carry the same value, the first one in list
                        ' order wins.
                        Exit For
                    End If
                Next
            End If

        End If

    End Sub

#End Region

#Region "Derived Frame To Call Size Logic"

    ''' <summary>
    ''' Syncs the call size to the overall frame.
    ''' </summary>
    ''' <param name="windowset">The windowset.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SyncCallSizeToOverallFrameSize(ByVal windowset As AWindowset)

        Dim overallCallwidth As WeltaRia.Dimension = windowset.Dimensions("Overall Call Width")
        Dim overallFrameWidth As WeltaRia.Dimension = Nothing

        ' Only a visible, positive overall call width drives the frame width, and the frame must
        ' also be visible to be changed.
        If overallCallwidth IsNot Nothing AndAlso overallCallwidth.Visible AndAlso overallCallwidth.Value > 0 Then

            overallFrameWidth = windowset.Dimensions("Overall Frame Width")
            If overallFrameWidth IsNot Nothing AndAlso overallFrameWidth.Visible AndAlso overallFrameWidth.Value <> overallCallwidth.Value Then
                ' The frame takes the call's AnsweredBy as well as its value, so the frame records
                ' the same origin as the call size.
                overallFrameWidth.SetValueAndAnsweredBy(overallCallwidth.Value, overallCallwidth.AnsweredBy)

                ' The before hook, the windowset's own change logic and the after hook run in this
                ' order, with the frame dimension passed as both arguments. Reordering them
                ' changes what each hook sees.
                BeforeWindowSetDimensionChangeLogic(overallFrameWidth, overallFrameWidth, windowset)
                windowset.DimensionChangeLogic(overallFrameWidth, overallFrameWidth)
                AfterWindowSetDimensionChangeLogic(overallFrameWidth, overallFrameWidth, windowset)

            End If

        End If

        ' Height is handled after width, so the height change logic runs on a windowset whose
        ' width has already been updated.
        Dim overallCallHeight As WeltaRia.Dimension = windowset.Dimensions("Overall Call Height")
        Dim overallFrameHeight As WeltaRia.Dimension = Nothing

        If overallCallHeight IsNot Nothing AndAlso overallCallHeight.Visible AndAlso overallCallHeight.Value > 0 Then

            overallFrameHeight = windowset.Dimensions("Overall Frame Height")
            If overallFrameHeight IsNot Nothing AndAlso overallFrameHeight.Visible AndAlso overallFrameHeight.Value <> overallCallHeight.Value Then
                overallFrameHeight.SetValueAndAnsweredBy(overallCallHeight.Value, overallCallHeight.AnsweredBy)

                BeforeWindowSetDimensionChangeLogic(overallFrameHeight, overallFrameHeight, windowset)
                windowset.DimensionChangeLogic(overallFrameHeight, overallFrameHeight)
                AfterWindowSetDimensionChangeLogic(overallFrameHeight, overallFrameHeight, windowset)

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' This is the reverse direction: each overall call size is snapped to an answer equal to the
    ''' windowset's current width or height. A size of 0 or less skips that axis.
    ''' </summary>
    Public Overridable Sub SyncFrameSizeToOverallCallSize(ByVal windowset As AWindowset)

        Dim foundExactAnswer As Boolean = False
        Dim overallCallwidth As WeltaRia.Dimension = windowset.Dimensions("Overall Call Width")
        If overallCallwidth IsNot Nothing AndAlso windowset.Width > 0 Then
            For Each currentAnswer As WeltaRia.Answer In overallCallwidth.Answers
                If currentAnswer.FloatValue = windowset.Width Then
                    overallCallwidth.SetCurrentAnswerAndAnsweredBy(currentAnswer, AnsweredBy.System)
                    foundExactAnswer = True
                    Exit For
                End If
            Next
            If foundExactAnswer = False Then
                ' When no answer matches exactly, the "Custom-99" answer is used. If that answer
                ' does not exist, the current answer is left as it was.
                Dim customAnswer As WeltaRia.Answer = overallCallwidth.Answers("Custom-99")
                If customAnswer IsNot Nothing Then overallCallwidth.SetCurrentAnswerAndAnsweredBy(customAnswer, AnsweredBy.System)
            End If
        End If

        ' The flag must be reset here; otherwise, when the width found an exact answer, a height
        ' with no exact match would skip its "Custom-99" fallback.
        foundExactAnswer = False
        Dim overallCallheight As WeltaRia.Dimension = windowset.Dimensions("Overall Call Height")
        If overallCallheight IsNot Nothing AndAlso windowset.Height > 0 Then
            For Each currentAnswer As WeltaRia.Answer In overallCallheight.Answers
                If currentAnswer.FloatValue = windowset.Height Then
                    overallCallheight.SetCurrentAnswerAndAnsweredBy(currentAnswer, AnsweredBy.System)
                    foundExactAnswer = True
                    Exit For
                End If
            Next
            If foundExactAnswer = False Then
                Dim customAnswer As WeltaRia.Answer = overallCallheight.Answers("Custom-99")
                If customAnswer IsNot Nothing Then overallCallheight.SetCurrentAnswerAndAnsweredBy(customAnswer, AnsweredBy.System)
            End If
        End If

    End Sub

#Region "Symmetrical Dimension Logic"

    Private Sub EnforceSymmetricalRules(ByVal SourceWindowset As AWindowset)
        'This methodology needs to set each stack window to the right or left mirror propertys.
        'Matching units must be mirrored in an X axis objects relative to the LARGEST measurement
        'in the windowset when the window has tabs or the window is a projected tab unit. After the solution engine has sized
        'all the tabbed units such that trim aligns (as need at header splice for example) finally we must mirror all these
        'units so that that tab overhang centerlines align. When the stack is a projected stack this still sizes the units to be
        'rectangular in nature but this same technique used for tab units would create a X mirror of the frame overhangs. For inswing and outswing projected
        'terminations the frame overhangs are differet in both top and bottom of the projected panel. therefore we need to mirror these units relative to the unit
        'and this creates a Y mirror of these overhangs. Other termination types need this mirror. So if the window is a termination then mirror in the X

        'If Condition to make sure that a single window is not mirrored
        If SourceWindowset.NumberWide > 1 Then

            Select Case SourceWindowset.ProductConfiguration
                Case ProductConfigurations.SymmetricalStack
                    For Each CurrentWindow As AWindow In SourceWindowset.Windows
                        CurrentWindow.AllwaysMirror = True
                    Next
                Case ProductConfigurations.SymmetricalStacktab
                    For Each CurrentWindow As AWindow In SourceWindowset.Windows
                        CurrentWindow.AllwaysMirror = True
                    Next
                Case ProductConfigurations.ProjectedStack
                    For Each CurrentWindow As AWindow In SourceWindowset.Windows
                        ' Projected stacks clear mirroring on every unit, undoing any earlier
                        ' True.
                        CurrentWindow.AllwaysMirror = False
                    Next
                Case Else 'Projected or symtab are the otherwise options
                    ' Shapes not listed here keep whatever AllwaysMirror value they already had.
                    Select Case SourceWindowset.Shape
                        Case WindowTypes.HalfRound, WindowTypes.HalfRoundWithLegs, _
                            WindowTypes.SegmentWithLegs, WindowTypes.Segment, _
                            WindowTypes.Ellipse, WindowTypes.EllipseWithLegs
                            For Each CurrentWindow As AWindow In SourceWindowset.Windows
                                CurrentWindow.AllwaysMirror = True
                            Next
                        Case WindowTypes.SymTabHalfRound, WindowTypes.SymTabTriangle
                            For Each CurrentWindow As AWindow In SourceWindowset.Windows
                                CurrentWindow.AllwaysMirror = True
                            Next
                    End Select
            End Select
        End If


    End Sub

#End Region

#Region "Is Assigned Dimensions Valid"

    ''' <summary>
    ''' Determines whether [is assigned dimension valid] [the specified source window].
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    ''' <returns>
    '''   <c>true</c> if [is assigned dimension valid] [the specified source window]; otherwise, <c>false</c>.
    ''' </returns>
    ''' <remarks></remarks>
    Public Overridable Function IsAssignedDimensionsValid(ByVal SourceWindow As AWindow) As Boolean
        'Call another specifc method depending on the general shape
        Select Case SharedLibrary.GetGeneralShape(SourceWindow)
            Case GeneralShapeTypes.Rectangular
                ' Tapered triangles are checked against the same two dimensions as rectangles.
                If DimensionListContains(SourceWindow.Dimensions, New String() {"Frame Width", "Frame Height"}) Then Return True
            Case GeneralShapeTypes.Triangular
                If DimensionListContains(SourceWindow.Dimensions, _
                                         New String() {"Frame Width", "Frame Height", _
                                                       "Frame Short Side", "Frame Head Length", _
                                                       "Frame Pitch Offset", "Frame Pitched Head Length", _
                                                       "Frame Pitch Angle"}) Then Return True
            Case GeneralShapeTypes.Circular
                If DimensionListContains(SourceWindow.Dimensions, _
                                         New String() {"Frame Width", "Frame Height", _
                                                       "Frame Short Side", "Frame Radius", _
                                                       "Frame Minor Radius", "Frame Major Radius", _
                                                       "Frame X-Axis", "Frame Y-Axis", _
                                                       "Frame Radius Point Offset"}) Then Return True
            Case GeneralShapeTypes.Tapered_Triangle
                If DimensionListContains(SourceWindow.Dimensions, New String() {"Frame Width", "Frame Height"}) Then Return True
            Case GeneralShapeTypes.Null
                Return True
            Case Else
                Return True
        End Select

        'If nothing was found return invalid
        Return False
    End Function

    ''' <summary>
    ''' Determines whether [is assigned dimension valid] [the specified source windowset].
    ''' </summary>
    ''' <param name="SourceWindowset">The source windowset.</param>
    ''' <returns>
    '''   <c>true</c> if [is assigned dimension valid] [the specified source windowset]; otherwise, <c>false</c>.
    ''' </returns>
    ''' <remarks></remarks>
    Public Overridable Function IsAssignedDimensionsValid(ByVal SourceWindowset As AWindowset) As Boolean


        Dim bSwValid As Boolean = False
        'the windowset is best determined not by the specific product type name but by the constraints in the geometrical sense.
        'A window set that has its overall sizes and rfp dimensions as the only independent variables is a termination no matter what the product types name.
        'A windowset with overall size, roof configuration and roof pitch dimensions is a trapezoid because the triangle has its RPD under the head.
        'A windowset with all of the above plus overall short dimensions is an L shape type termination.
        'A windowset with all of the above plus overall short dimension is an L shape type termination.
        Select Case SourceWindowset.Shape
            Case WindowTypes.Rectangle
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height"}) Then bSwValid = True
            Case WindowTypes.DoubleTriangle
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Roof Pitch Entry", "Roof Pitch Rise", "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.JackArchTriangle
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Roof Pitch Entry", _
                                                                                   "Roof Pitch Rise", "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.SymTabTriangle
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Roof Pitch Entry", "Roof Pitch Rise", _
                                                                                   "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.SymTabHalfRound
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side"}) Then bSwValid = True
            Case WindowTypes.Triangle
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Head Length", _
                                                                                   "Roof Pitch Entry", "Roof Pitch Rise", _
                                                                                   "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.Trapezoid
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Head Length", _
                                                                                   "Roof Pitch Entry", "Roof Pitch Rise", _
                                                                                   "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.Termination
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height"}) Then bSwValid = True
            Case WindowTypes.Trapezoid2By2
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Pitch Offset", "Roof Pitch Entry", _
                                                                                   "Roof Pitch Rise", "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.EllipticalHalf
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Pitch Offset", "Roof Pitch Entry", _
                                                                                   "Roof Pitch Rise", "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.Radialhead
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height"}) Then bSwValid = True
            Case WindowTypes.HalfRound
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.HalfRoundWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterRound
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterRoundWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.Segment
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.SegmentWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterSegment
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterSegmentWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Radius"}) Then bSwValid = True
            Case WindowTypes.Ellipse
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Minor Radius", "Overall Frame Major Radius"}) Then bSwValid = True
            Case WindowTypes.EllipseWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Minor Radius", _
                                                                                   "Overall Frame Major Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterEllipse
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Minor Radius", "Overall Frame Major Radius"}) Then bSwValid = True
            Case WindowTypes.QuarterEllipseWithLegs
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Short Side", "Overall Frame Minor Radius", _
                                                                                   "Overall Frame Major Radius"}) Then bSwValid = True
            Case WindowTypes.PitchedPentagon
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Head Length", "Roof Pitch Entry", _
                                                                                   "Roof Pitch Rise", "Roof Pitch Run"}) Then bSwValid = True
            Case WindowTypes.Pentagon
                If DimensionListContains(SourceWindowset.Dimensions, New String() {"Overall Frame Width", "Overall Frame Height", _
                                                                                   "Overall Frame Head Length"}) Then bSwValid = True
            Case Else
                bSwValid = True
        End Select

        ' This check runs after the shape check and overrides it. A symmetrical stack without
        ' "Angle Of Deflection" and "Projection" is invalid even when its shape dimensions pass.
        Select Case SourceWindowset.ProductConfiguration
            Case ProductConfigurations.SymmetricalStack, ProductConfigurations.SymmetricalStacktab
                ' This returns directly, so bSwValid is ignored for this case.
                If Not DimensionListContains(SourceWindowset.Dimensions, New String() {"Angle Of Deflection", "Projection"}) Then Return False
        End Select

        Return bSwValid
    End Function

#End Region

#Region "Utility Dimension Methods"

    Private Sub FilterOutUEFDimensions(ByVal SourceDimensions As DimensionList, ByVal SourceShape As WindowTypes)

        ' Each expansion factor type is looked up separately, and a missing one is skipped. Only
        ' the dimension FindByType returns for each type is hidden.
        Dim zDimension As WeltaRia.Dimension = SourceDimensions.FindByType(MeasurementTypes.unitExpansionFactorAB)
        If zDimension IsNot Nothing Then zDimension.Visible = False
        zDimension = SourceDimensions.FindByType(MeasurementTypes.unitExpansionFactorCD)
        If zDimension IsNot Nothing Then zDimension.Visible = False
        zDimension = SourceDimensions.FindByType(MeasurementTypes.unitExpansionFactorEF)
        If zDimension IsNot Nothing Then zDimension.Visible = False
        zDimension = SourceDimensions.FindByType(MeasurementTypes.unitExpansionFactorFG)
        If zDimension IsNot Nothing Then zDimension.Visible = False

        ' SourceShape is used only here; shape filtering runs after the four expansion factor
        ' dimensions have been hidden.
        FilterDimensionsByShape(SourceDimensions, SourceShape)


    End Sub


#End Region

End Class
