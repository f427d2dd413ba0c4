' Keeps a window set's overall frame dimensions and its TipToTip dimensions in step, and fills the
' display-only TipToTip dimensions of the other measurement types; the window-group methods do the
' same conversion for groups. GetTipToTipOffsets supplies the offsets. The rectangle and trapezoid
' routines use GrowSize to pick a direction: when it is true the frame drives TipToTip, otherwise
' TipToTip drives the frame. After writing values they run the before, window-set and after
' dimension change handlers, in that order. Both then end at a FillAndExit label that fills the
' display-only dimensions for every visible measurement type. A value below zero marks an unset
' dimension and is written as -1 rather than offset.
Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "TipToTip Dimension Logic"


    ''' <summary>
    ''' Builds the offsets between the frame and the chosen TipToTip measurement by combining
    ''' subunit offsets and QA offsets with the + operator of OffsetSettings. Only InsideOfInFrame
    ''' gets non-default parts; every other type returns the sum of two freshly constructed
    ''' OffsetSettings.
    ''' </summary>
    Public Overridable Function GetTipToTipOffsets(SourceWindowset As AWindowset, CurrentTipToTipMeasurement As TipToTipTypes) As OffsetSettings

        Dim QADimOffsets As New OffsetSettings
        Dim SubUnitDimOffsets As New OffsetSettings
        Dim theSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)
        ' With no dimension workflow, the method returns default offsets before looking at the
        ' measurement type, so even InsideOfInFrame gets no subunit or QA adjustment.
        Select Case theSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.None
                Return SubUnitDimOffsets + QADimOffsets
        End Select
        Select Case CurrentTipToTipMeasurement
            Case TipToTipTypes.InsideOfInFrame

                ' The QA offsets come only from the first window, so a DoorVendor window set must
                ' hold at least one window.
                If theSettings.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.DoorVendor Then
                    QADimOffsets = SharedLibrary.QnAHelpers.DoorVendorWF_GetQADimensionOffsets(SourceWindowset.Windows(0)).GenerateInverseOffsetSettings()
                End If
                'Check for subunits
                Dim subunits As SubUnitList
                Dim win As AWindow
                ' Stops at the first window that has any FrameUnit subunit and uses only that
                ' subunit. The offsets of later windows or subunits are ignored, and if no window
                ' has one, SubUnitDimOffsets stays at its default.
                For Each win In SourceWindowset.Windows
                    subunits = SharedLibrary.GetAllSubUnits(win, SubUnitTypes.FrameUnit)
                    If subunits.Count > 0 Then
                        SubUnitDimOffsets = GetSubUnitOffsetSettings(win, subunits(0)).GenerateInverseOffsetSettings
                        Exit For
                    End If
                Next


        End Select
        Return SubUnitDimOffsets + QADimOffsets
    End Function

    ''' <summary>
    ''' Recomputes one side of the frame/TipToTip pair for a rectangle-style window set. When
    ''' GrowSize is true, TipToTip is derived as frame plus offsets. Otherwise the frame is derived
    ''' as TipToTip minus offsets, and each frame change is pushed through the change handlers.
    ''' </summary>
    Public Overridable Sub TipToTipRectangleDimensionLogic(SourceWindowset As AWindowset, CurrentTipToTipMeasurement As TipToTipTypes)

        Select Case CurrentTipToTipMeasurement
            ' For None and OutsideOfOutFrame, the TipToTip values are blanked to -1 and the frame
            ' is left alone. The jump still reaches FillAndExit, so the display-only dimensions
            ' are refreshed.
            Case TipToTipTypes.None, TipToTipTypes.OutsideOfOutFrame
                'Don’t change Frame.
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", -1)
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", -1)
                'Skip all stuff
                ClearCornerUnitTipToTipDimensions(SourceWindowset)
                GoTo FillAndExit
        End Select

        Dim TipToTipOffSets As OffsetSettings = GetTipToTipOffsets(SourceWindowset, CurrentTipToTipMeasurement)

        Dim newValue As Double
        ' In this branch the frame drives TipToTip, for example frame width 36 with left and right
        ' offsets of 0.5 each gives a TipToTip width of 37.
        If SourceWindowset.GrowSize Then

            ' NonBayOSWindow sets have their width handled through the corner-unit sync instead of
            ' the single overall width. Height is still computed below for every configuration.
            If SourceWindowset.ProductConfiguration = ProductConfigurations.NonBayOSWindow Then
                SyncCornerSizesToTipToTipSizes(SourceWindowset, TipToTipOffSets)
            Else
                Dim FrameWidth As Double = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
                ' A negative frame width means unset, so it is passed on as -1 instead of having
                ' the offsets added to it.
                If FrameWidth >= 0 Then
                    newValue = FrameWidth + TipToTipOffSets.LeftSideOffset + TipToTipOffSets.RightSideOffset
                Else
                    newValue = -1
                End If
                SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "TipToTip Width", newValue)
            End If

            Dim FrameHeight As Double = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
            If FrameHeight >= 0 Then
                newValue = FrameHeight + TipToTipOffSets.BottomOffset + TipToTipOffSets.TopOffset
            Else
                newValue = -1
            End If
            SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "TipToTip Height", newValue)

        Else

            ' In this branch TipToTip drives the frame, the reverse of the grow path. A TipToTip
            ' width of 37 with 0.5 offsets on each side gives a frame width of 36.
            If SourceWindowset.ProductConfiguration = ProductConfigurations.NonBayOSWindow Then
                SyncTipToTipSizesToCornerSizes(SourceWindowset, TipToTipOffSets)
            Else
                ' The seed only happens when a real frame width exists and TipToTip is still
                ' unset. Running it before the subtraction below makes the round trip return the
                ' same frame width instead of writing -1.
                If SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width") > 0 AndAlso SourceWindowset.Dimensions.GetDimensionValue("TipToTip Width") < 0 Then
                    'when OA grid default to on and frame size is set, reset TipToTip size
                    SourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width") + TipToTipOffSets.LeftSideOffset + TipToTipOffSets.RightSideOffset)
                End If
                Dim TipToTipWidth As Double = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Width")
                If TipToTipWidth >= 0 Then
                    newValue = TipToTipWidth - TipToTipOffSets.LeftSideOffset - TipToTipOffSets.RightSideOffset
                Else
                    newValue = -1
                End If
                SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Width", newValue)
                ' The same Dimension object is passed as both the new and the old argument, so
                ' these handlers get no separate prior value. TipToTipOverallFrameDimensionChange
                ' clones first for that purpose.
                BeforeWindowSetDimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Width"), SourceWindowset.Dimensions("Overall Frame Width"), SourceWindowset)
                SourceWindowset.DimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Width"), SourceWindowset.Dimensions("Overall Frame Width"))
                AfterWindowSetDimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Width"), SourceWindowset.Dimensions("Overall Frame Width"), SourceWindowset)
            End If

            ' This is the height counterpart of the width seed above. It uses the bottom and top
            ' offsets and runs for every configuration, including NonBayOSWindow.
            If SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height") > 0 AndAlso SourceWindowset.Dimensions.GetDimensionValue("TipToTip Height") < 0 Then
                'when OA grid default to on and frame size is set, reset TipToTip size
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height") + TipToTipOffSets.BottomOffset + TipToTipOffSets.TopOffset)
            End If
            Dim TipToTipHeight As Double = SourceWindowset.Dimensions.GetDimensionValue("TipToTip Height")
            If TipToTipHeight >= 0 Then
                newValue = TipToTipHeight - TipToTipOffSets.BottomOffset - TipToTipOffSets.TopOffset
            Else
                newValue = -1
            End If
            SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Height", newValue)
            BeforeWindowSetDimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Height"), SourceWindowset.Dimensions("Overall Frame Height"), SourceWindowset)
            SourceWindowset.DimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Height"), SourceWindowset.Dimensions("Overall Frame Height"))
            AfterWindowSetDimensionChangeLogic(SourceWindowset.Dimensions("Overall Frame Height"), SourceWindowset.Dimensions("Overall Frame Height"), SourceWindowset)
        End If

        ' Only non-rectangular shapes are refilled here; a plain rectangle needs no geometric
        ' fill.
        Select Case SourceWindowset.Shape
            Case WindowTypes.Rectangle
                'Do nothing
            Case Else
                StandardGeometricFillWindowsLogic(SourceWindowset)
        End Select

FillAndExit:

        ' The workflow settings are read again here because the None/OutsideOfOutFrame path jumps
        ' straight to this label.
        Dim theSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)
        Select Case theSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor, DimensionWorkflowSettingsTS.WorkflowTypes.Manufacturer
                VendorWF_TipToTipUserEnteredDimensionLogic(SourceWindowset, CurrentTipToTipMeasurement)
        End Select
        ' The display-only routine skips whichever type is passed as current. Mapping
        ' NA_OrRoughOpenings to None therefore lets its display-only dimensions be filled whenever
        ' a workflow is active. The change applies only to this local copy of the parameter.
        If theSettings.CurrentWorkFlow <> DimensionWorkflowSettingsTS.WorkflowTypes.None AndAlso _
        CurrentTipToTipMeasurement = TipToTipTypes.NA_OrRoughOpenings Then
            CurrentTipToTipMeasurement = TipToTipTypes.None
        End If
        TipToTipDisplayOnlyRectangleDimensionLogic(SourceWindowset, CurrentTipToTipMeasurement, GetTipToTipTypesForDisplayOnly(SourceWindowset.Dimensions))
    End Sub


    ''' <summary>
    ''' Trapezoid version of the rectangle logic, which also handles a short side. The angle of the
    ''' sloped top is taken from the height and short-side difference over the width. The top offset
    ''' is then split into a term along the slope and a term from that slope, and these terms are
    ''' added to the height and short side in one direction and removed in the other.
    ''' </summary>
    Public Overridable Sub TipToTipTrapezoidDimensionLogic(SourceWindowset As AWindowset, CurrentTipToTipMeasurement As TipToTipTypes)

        Dim TipToTipOffSets As OffsetSettings
        Dim newValue, TopOffsetAdjustment, SlopeOffsetAdjustment, AngleBetweenFrameAndTipToTip As Double

        Dim doTipToTips As Boolean
        ' These three locals hold the TipToTip values, read through names from
        ' GetTipToTipDimensionName, despite their Frame prefix. They are Single, so Double results
        ' assigned to them are narrowed.
        Dim FrameWidth As Single = SourceWindowset.Dimensions.GetDimensionValue(SharedLibrary.QnAHelpers.GetTipToTipDimensionName(MeasurementTypes.Width))
        Dim FrameHeight As Single = SourceWindowset.Dimensions.GetDimensionValue(SharedLibrary.QnAHelpers.GetTipToTipDimensionName(MeasurementTypes.Height))
        Dim FrameShortSide As Single = SourceWindowset.Dimensions.GetDimensionValue(SharedLibrary.QnAHelpers.GetTipToTipDimensionName(MeasurementTypes.ShortSide))
        Dim OverallFrameWidth As Single = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Dim OverallFrameHeight As Single = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
        Dim OverallFrameShortSide As Single = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Short Side")

        ' None and OutsideOfOutFrame skip all offset math and go to the block that copies TipToTip
        ' into the frame and then clears TipToTip.
        Select Case CurrentTipToTipMeasurement
            Case TipToTipTypes.None, TipToTipTypes.OutsideOfOutFrame
                GoTo OutsideOfOutSizeAndBeyond
        End Select

        TipToTipOffSets = GetTipToTipOffsets(SourceWindowset, CurrentTipToTipMeasurement)

        If SourceWindowset.GrowSize Then

            If SourceWindowset.ProductConfiguration = ProductConfigurations.NonBayOSWindow Then
                SyncCornerSizesToTipToTipSizes(SourceWindowset, TipToTipOffSets)
            Else
                newValue = OverallFrameWidth
                If newValue >= 0 Then
                    newValue = newValue + TipToTipOffSets.LeftSideOffset + TipToTipOffSets.RightSideOffset
                Else
                    newValue = -1
                End If
                TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("TipToTip Width"), newValue)
            End If

            ' A width above zero is required because it is the divisor of the angle. A negative
            ' height or short side means unset and yields -1 for both sloped TipToTip values.
            If OverallFrameHeight >= 0 AndAlso OverallFrameShortSide >= 0 AndAlso OverallFrameWidth > 0 Then
                doTipToTips = True
            Else
                doTipToTips = False
            End If
            If doTipToTips Then
                ' For example, width 40, height 50 and short side 20 give an angle of atan(30/40),
                ' with cos 0.8 and tan 0.75. A top offset of 2 then gives a top adjustment of 2.5
                ' and a slope adjustment of 1.5.
                AngleBetweenFrameAndTipToTip = Math.Atan((OverallFrameHeight - OverallFrameShortSide) / OverallFrameWidth)
                TopOffsetAdjustment = TipToTipOffSets.TopOffset / Math.Cos(AngleBetweenFrameAndTipToTip)
                SlopeOffsetAdjustment = TipToTipOffSets.TopOffset * Math.Tan(AngleBetweenFrameAndTipToTip)
            End If

            If doTipToTips Then
                ' Continuing the example with a bottom offset of 1: the TipToTip height is
                ' 50+1+2.5+1.5 = 55 and the TipToTip short side is 20+1+2.5-1.5 = 22.
                newValue = OverallFrameHeight + TipToTipOffSets.BottomOffset + TopOffsetAdjustment + SlopeOffsetAdjustment
            Else
                newValue = -1
            End If
            TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("TipToTip Height"), newValue)
            If doTipToTips Then
                newValue = OverallFrameShortSide + TipToTipOffSets.BottomOffset + TopOffsetAdjustment - SlopeOffsetAdjustment
            Else
                newValue = -1
            End If
            TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("TipToTip Short Side"), newValue)

        Else
            Dim rpe As Dimension = SourceWindowset.Dimensions("Roof Pitch Entry")
            ' When TipToTip drives the frame, a Yes answer on Roof Pitch Entry is switched to No
            ' as rule-supplied.
            If rpe IsNot Nothing AndAlso rpe.CurrentAnswer IsNot Nothing AndAlso rpe.CurrentAnswer.BackendName = "Yes" Then
                rpe.SetCurrentAnswerAndAnsweredBy(rpe.Answers("No"), AnsweredBy.RuleLogicSupplied)
            End If
            ' An unset TipToTip value is seeded from the matching overall frame value, both in the
            ' local and in the dimension, so the offsets below are subtracted from a real number
            ' instead of producing -1.
            If FrameWidth < 0 Then
                FrameWidth = OverallFrameWidth
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", OverallFrameWidth)
            End If
            If FrameHeight < 0 Then
                FrameHeight = OverallFrameHeight
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", OverallFrameHeight)
            End If
            If FrameShortSide < 0 Then
                FrameShortSide = OverallFrameShortSide
                SourceWindowset.Dimensions.SetDimensionValue("TipToTip Short Side", OverallFrameShortSide)
            End If
            If SourceWindowset.ProductConfiguration = ProductConfigurations.NonBayOSWindow Then
                SyncTipToTipSizesToCornerSizes(SourceWindowset, TipToTipOffSets)
            Else
                newValue = FrameWidth
                If newValue >= 0 Then
                    newValue = newValue - TipToTipOffSets.LeftSideOffset - TipToTipOffSets.RightSideOffset
                Else
                    newValue = -1
                End If
                TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Width"), newValue)
            End If
            If FrameHeight >= 0 AndAlso FrameShortSide >= 0 AndAlso FrameWidth > 0 Then
                doTipToTips = True
            Else
                doTipToTips = False
            End If

            If doTipToTips Then
                ' The angle is now measured on the TipToTip values, not the frame values. With the
                ' same offsets, the grow-path result of 55 and 22 over width 40 does not map back
                ' to exactly 50 and 20.
                AngleBetweenFrameAndTipToTip = Math.Atan((FrameHeight - FrameShortSide) / FrameWidth)
                TopOffsetAdjustment = TipToTipOffSets.TopOffset / Math.Cos(AngleBetweenFrameAndTipToTip)
                SlopeOffsetAdjustment = TipToTipOffSets.TopOffset * Math.Tan(AngleBetweenFrameAndTipToTip)
            End If
            If doTipToTips Then
                ' The adjustments are subtracted as a group, so the height loses top plus slope
                ' and the short side loses top minus slope, mirroring the grow path.
                newValue = FrameHeight - TipToTipOffSets.BottomOffset - (TopOffsetAdjustment + SlopeOffsetAdjustment)
            Else
                newValue = -1
            End If
            TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Height"), newValue)
            If doTipToTips Then
                newValue = FrameShortSide - TipToTipOffSets.BottomOffset - (TopOffsetAdjustment - SlopeOffsetAdjustment)
            Else
                newValue = -1
            End If
            TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Short Side"), newValue)

        End If
        ' Jumps over the OutsideOfOut block, which must run only for None and OutsideOfOutFrame.
        GoTo FillAndExit
OutsideOfOutSizeAndBeyond:


        ' Only positive TipToTip values are copied into the frame, and only when they differ, so
        ' unchanged values do not trigger the change handlers.
        If FrameWidth > 0 Then
            If OverallFrameWidth <> FrameWidth Then
                TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Width"), FrameWidth)
            End If
        End If

        If FrameHeight > 0 Then
            If OverallFrameHeight <> FrameHeight Then
                TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Height"), FrameHeight)
            End If
        End If

        If FrameShortSide > 0 Then
            If OverallFrameShortSide <> FrameShortSide Then
                TipToTipOverallFrameDimensionChange(SourceWindowset, SourceWindowset.Dimensions("Overall Frame Short Side"), FrameShortSide)
            End If
        End If


        ' Once their values have moved into the frame, the TipToTip dimensions are blanked so they
        ' no longer drive anything.
        SourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", -1)
        SourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", -1)
        SourceWindowset.Dimensions.SetDimensionValue("TipToTip Short Side", -1)

        ClearCornerUnitTipToTipDimensions(SourceWindowset)

FillAndExit:
        ' Both paths end here: the trapezoid is refilled, then every visible TipToTip type other
        ' than the current one is populated.
        FillTrapezoid(SourceWindowset)
        TipToTipDisplayOnlyTrapezoidDimensionLogic(SourceWindowset, CurrentTipToTipMeasurement, GetTipToTipTypesForDisplayOnly(SourceWindowset.Dimensions))
    End Sub

    ''' <summary>
    ''' Fills the display-only TipToTip width, height and short side of each visible type, excluding
    ''' the current one, from the overall frame values. It uses the same slope adjustment as
    ''' TipToTipTrapezoidDimensionLogic, with that type's own bottom and width offsets.
    ''' </summary>
    Private Sub TipToTipDisplayOnlyTrapezoidDimensionLogic(ByVal sourceWindowset As AWindowset, ByVal currentTipToTipMeasurement As TipToTipTypes, ByVal displayOnlyTypes As IList(Of TipToTipTypes))
        Dim overallFrameWidth As Double = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Dim overallFrameHeight As Double = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
        Dim overallFrameShortSide As Double = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Short Side")
        ' The frame width must be above zero because it is divided by in the angle. If the check
        ' fails, all three frame values become -1 on the first pass, so every display-only value
        ' is written as -1.
        Dim doTipToTips As Boolean = (overallFrameHeight >= 0 AndAlso overallFrameShortSide >= 0 AndAlso overallFrameWidth > 0)
        Dim frameDimensionsInvalidated As Boolean = False
        Dim topOffsetAdjustment As Double = 0
        Dim slopeOffsetAdjustment As Double = 0

        ' The same None, OutsideOfOutFrame and current-type skips apply as in the rectangle
        ' version. The frame values are read once, before the loop.
        For Each tipToTipType As TipToTipTypes In displayOnlyTypes
            Select Case tipToTipType
                Case TipToTipTypes.None, TipToTipTypes.OutsideOfOutFrame
                    Continue For
                Case Else
                    If tipToTipType = currentTipToTipMeasurement Then Continue For
                    Dim tipToTipWidth As Dimension = SharedLibrary.QnAHelpers.FindTipToTipDisplayOnlyDimension(sourceWindowset.Dimensions, tipToTipType, MeasurementTypes.Width)
                    Dim tipToTipHeight As Dimension = SharedLibrary.QnAHelpers.FindTipToTipDisplayOnlyDimension(sourceWindowset.Dimensions, tipToTipType, MeasurementTypes.Height)
                    Dim tipToTipShortSide As Dimension = SharedLibrary.QnAHelpers.FindTipToTipDisplayOnlyDimension(sourceWindowset.Dimensions, tipToTipType, MeasurementTypes.ShortSide)
                    If tipToTipWidth Is Nothing AndAlso tipToTipHeight Is Nothing AndAlso tipToTipShortSide Is Nothing Then
                        'That type isn't present, so don't recalculate just to populate the display-only TipToTips
                        Continue For
                    End If
                    'Get the offsets that apply to the tiptotip type we're working with now
                    Dim tempOffSets As OffsetSettings = GetTipToTipOffsets(sourceWindowset, tipToTipType)
                    'Calculate the frame width and angles only once using the offsets we got on the first pass (will be whichever tiptotip type
                    'we run into first)
                    If Not frameDimensionsInvalidated Then
                        If (doTipToTips) Then
                            'Calc degree of angle of dimensions taken from overall frame (angle not square to unit)
                            Dim angleBetweenFrameAndTipToTip As Double = Math.Atan((overallFrameHeight - overallFrameShortSide) / overallFrameWidth)
                            topOffsetAdjustment = tempOffSets.TopOffset / Math.Cos(angleBetweenFrameAndTipToTip)
                            slopeOffsetAdjustment = tempOffSets.TopOffset * Math.Tan(angleBetweenFrameAndTipToTip)
                        Else
                            overallFrameWidth = -1
                            overallFrameHeight = -1
                            overallFrameShortSide = -1
                        End If
                        frameDimensionsInvalidated = True
                    End If
                    'Apply the frame numbers with the offsets we just got
                    If tipToTipWidth IsNot Nothing Then
                        ' Width takes tempOffSets.WidthOffset directly rather than the left and
                        ' right offsets used in the main trapezoid logic.
                        TipToTipSetDimensionValue(tipToTipWidth, overallFrameWidth, tempOffSets.WidthOffset)
                    End If
                    If tipToTipHeight IsNot Nothing Then
                        TipToTipSetDimensionValue(tipToTipHeight, overallFrameHeight, tempOffSets.BottomOffset + topOffsetAdjustment + slopeOffsetAdjustment)
                    End If
                    If tipToTipShortSide IsNot Nothing Then
                        TipToTipSetDimensionValue(tipToTipShortSide, overallFrameShortSide, tempOffSets.BottomOffset + topOffsetAdjustment - slopeOffsetAdjustment)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Rectangle counterpart: each visible type, other than the current one, gets frame plus that
    ''' type's WidthOffset or HeightOffset in its display-only width and height dimensions.
    ''' </summary>
    Private Sub TipToTipDisplayOnlyRectangleDimensionLogic(ByVal sourceWindowset As AWindowset, ByVal currentTipToTipMeasurement As TipToTipTypes, ByVal displayOnlyTypes As IList(Of TipToTipTypes))
        Dim overallFrameWidth As Double = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Dim overallFrameHeight As Double = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")

        For Each tipToTipType As TipToTipTypes In displayOnlyTypes
            Select Case tipToTipType
                Case TipToTipTypes.None, TipToTipTypes.OutsideOfOutFrame
                    Continue For
                Case Else
                    If tipToTipType = currentTipToTipMeasurement Then Continue For
                    Dim widthDimension As Dimension = SharedLibrary.QnAHelpers.FindTipToTipDisplayOnlyDimension(sourceWindowset.Dimensions, tipToTipType, MeasurementTypes.Width)
                    Dim heightDimension As Dimension = SharedLibrary.QnAHelpers.FindTipToTipDisplayOnlyDimension(sourceWindowset.Dimensions, tipToTipType, MeasurementTypes.Height)
                    If widthDimension Is Nothing AndAlso heightDimension Is Nothing Then
                        'That type isn't present, so don't recalculate just to populate the display-only TipToTips
                        Continue For
                    End If
                    ' Offsets are fetched per type, so each display-only type gets its own values.
                    ' Only InsideOfInFrame can return non-default ones.
                    Dim tempOffSets As OffsetSettings = GetTipToTipOffsets(sourceWindowset, tipToTipType)
                    If widthDimension IsNot Nothing Then
                        TipToTipSetDimensionValue(widthDimension, overallFrameWidth, tempOffSets.WidthOffset)
                    End If
                    If heightDimension IsNot Nothing Then
                        TipToTipSetDimensionValue(heightDimension, overallFrameHeight, tempOffSets.HeightOffset)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes frame plus offset as rule-supplied, or -1 as system-generated when the frame value is
    ''' negative. A Nothing dimension is ignored.
    ''' </summary>
    Private Sub TipToTipSetDimensionValue(ByVal tipToTipDimension As Dimension, ByVal frameValue As Double, ByVal offsetValue As Double)
        If tipToTipDimension Is Nothing Then Return
        If frameValue >= 0 Then
            tipToTipDimension.SetValueAndAnsweredBy(frameValue + offsetValue, AnsweredBy.RuleLogicSupplied)
        Else
            tipToTipDimension.SetValueAndAnsweredBy(-1, AnsweredBy.SystemGenerated)
        End If
    End Sub

    Private Function TipToTipUseTrueGeometricOffsets(ByVal shape As WindowTypes) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Maps each visible answer of the measurement-type dimension to a TipToTipTypes value. The
    ''' HashSet drops duplicates, and its enumeration order is unspecified. Without that dimension
    ''' the list is empty, so the display-only routines do nothing.
    ''' </summary>
    Private Function GetTipToTipTypesForDisplayOnly(ByVal dimensions As DimensionList) As IList(Of TipToTipTypes)
        Dim tipToTipMeasureTypeDimension As Dimension = dimensions("TipToTip Measurement Type")
        If tipToTipMeasureTypeDimension IsNot Nothing Then
            Dim visibleTypes As New HashSet(Of TipToTipTypes)
            For Each currentAnswer As Answer In tipToTipMeasureTypeDimension.Answers.GetVisibleAnswers()
                visibleTypes.Add(SharedLibrary.GetTipToTipType(currentAnswer.BackendName))
            Next
            Return visibleTypes.ToList()
        Else
            Return New List(Of TipToTipTypes)
        End If
    End Function

    ''' <summary>
    ''' Cloning before the set gives the handlers the prior value as olddimension. They then run in
    ''' the fixed order before, window set, after. The Single parameter narrows any Double that
    ''' callers pass.
    ''' </summary>
    Private Sub TipToTipOverallFrameDimensionChange(ByVal SourceWindowset As AWindowset, ByVal Dimension As Dimension, ByVal FloatValue As Single)
        Dim olddimension As Dimension = Dimension.Clone
        SharedLibrary.QnAHelpers.SetDimensionValue(Dimension, FloatValue)
        BeforeWindowSetDimensionChangeLogic(Dimension, olddimension, SourceWindowset)
        SourceWindowset.DimensionChangeLogic(Dimension, olddimension)
        AfterWindowSetDimensionChangeLogic(Dimension, olddimension, SourceWindowset)
    End Sub

    ''' <summary>
    ''' Converts an entered TipToTip width or height into the window group's frame value by
    ''' subtracting that dimension's side offsets. It also sets CallRegularDimensionChanges to False
    ''' so the caller skips its normal handling.
    ''' </summary>
    Public Sub WindowGroupTipToTipDimensionChangeLogic(ByVal SourceWindowGroup As AWindowGroup, ByVal output As DimensionList, _
                                                       ByVal dimension As Dimension, _
                                                       ByVal olddimension As Dimension, ByRef CallRegularDimensionChanges As Boolean)
        CallRegularDimensionChanges = False
        Dim TipToTipOffsets As OffsetSettings = GetWindowGroupTipToTipOffsets(SourceWindowGroup, SourceWindowGroup.TipToTipType)
        ' The group must have a dimension with the same backend name as the entered one, since
        ' curDim is used without a Nothing check.
        Dim curDim As Dimension = SourceWindowGroup.Dimensions(dimension.BackendName)
        Select Case curDim.MeasurementKind
            Case MeasurementTypes.Width
                Dim newValue As Single
                newValue = dimension.Value - CSng(TipToTipOffsets.LeftSideOffset) - CSng(TipToTipOffsets.RightSideOffset)
                SourceWindowGroup.TrackDimensionChange(curDim, newValue, AnsweredBy.RuleLogicSupplied)
            Case MeasurementTypes.Height
                Dim newValue As Single
                newValue = dimension.Value - CSng(TipToTipOffsets.TopOffset) - CSng(TipToTipOffsets.BottomOffset)
                SourceWindowGroup.TrackDimensionChange(curDim, newValue, AnsweredBy.RuleLogicSupplied)
                Return
            Case Else
                ' Short side and every other measurement kind are rejected with an exception
                ' rather than ignored.
                Throw New NotSupportedException("TipToTip dimension changes are not supported for " & dimension.DisplayName)
        End Select

    End Sub

    ''' <summary>
    ''' Turns outputDimensions into the group's TipToTip width and height: frame plus side offsets,
    ''' renamed after the TipToTip type. Their lock state is also set. Every other output dimension
    ''' is removed, and the function returns True on every path.
    ''' </summary>
    Public Function GetWindowGroupTipToTipFromFrame(ByVal SourceWindowGroup As AWindowGroup, ByVal inputDimensions As DimensionList, ByVal outputDimensions As DimensionList, ByVal TipToTipType As TipToTipTypes) As Boolean
        Dim TipToTipOffsets As OffsetSettings
        TipToTipOffsets = GetWindowGroupTipToTipOffsets(SourceWindowGroup, TipToTipType)
        Dim paConfig As WeltaRia.ParadigmPlusAppConfig
        paConfig = TryCast(Me.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig)
        Dim tiptotipName As String = paConfig.TipToTipTypesWrapper.GetName(TipToTipType)
        'Lock is implicit here. It can be overriden by custom logic.
        Dim lockValue As Boolean = False
        Dim manageSizeDimension As Dimension = SourceWindowGroup.Dimensions("Manage Sizing")
        ' Manage Sizing set to Yes makes lockValue True, which leaves the dimensions unlocked
        ' below because Locked is assigned Not lockValue.
        If manageSizeDimension IsNot Nothing AndAlso manageSizeDimension.CurrentAnswer IsNot Nothing AndAlso manageSizeDimension.CurrentAnswer.BackendName = "Yes" Then
            lockValue = True
        End If

        ' The loop walks backward so that RemoveAt does not shift the index of entries still to be
        ' visited.
        For i As Integer = outputDimensions.Count - 1 To 0 Step -1
            Dim CurDim As Dimension = outputDimensions(i)
            Dim FrameDim As Dimension = SourceWindowGroup.Dimensions(CurDim.BackendName)
            Select Case CurDim.BackendName
                Case "Configuration Width"
                    CurDim.DisplayName = tiptotipName + " Width"
                    ' In this method zero as well as negative frame values give -1, whereas the
                    ' window-set methods keep a zero frame and add offsets to it.
                    If FrameDim.Value <= 0 Then
                        CurDim.SetValueAndAnsweredBy(-1, AnsweredBy.SystemGenerated)
                    Else
                        CurDim.SetValueAndAnsweredBy(FrameDim.Value + CSng(TipToTipOffsets.LeftSideOffset) + CSng(TipToTipOffsets.RightSideOffset), AnsweredBy.RuleLogicSupplied)
                    End If
                    Dim oLock As Object
                    ' A stored custom property, when present, overrides the lock state derived
                    ' from Manage Sizing.
                    oLock = SharedLibrary.GetCustomProperty(SourceWindowGroup, "TipToTip Width Locked")
                    If Not oLock Is Nothing Then
                        CurDim.Locked = CBool(oLock)
                    Else
                        CurDim.Locked = Not lockValue
                    End If
                Case "Configuration Height"
                    CurDim.DisplayName = tiptotipName + " Height"
                    If FrameDim.Value <= 0 Then
                        CurDim.SetValueAndAnsweredBy(-1, AnsweredBy.SystemGenerated)
                    Else
                        CurDim.SetValueAndAnsweredBy(FrameDim.Value + CSng(TipToTipOffsets.BottomOffset) + CSng(TipToTipOffsets.TopOffset), AnsweredBy.RuleLogicSupplied)
                    End If
                    Dim oLock As Object
                    oLock = SharedLibrary.GetCustomProperty(SourceWindowGroup, "TipToTip Height Locked")
                    If Not oLock Is Nothing Then
                        CurDim.Locked = CBool(oLock)
                    Else
                        CurDim.Locked = Not lockValue
                    End If
                Case Else
                    outputDimensions.RemoveAt(i)
            End Select
        Next
        Return True
    End Function

#End Region ' TipToTip Dimension Logic
End Class
