Imports System.Collections.Generic
Imports ZALDETIA.Components.ParadigmPlus.Concrete.Implementation.StandardConfiguration
Partial Public Class NonCS_WindowQuestionFiltering
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' This function creates a cross buck ADP if one does not already exist
    ''' </summary>
    ''' <param name="window"></param>
    ''' <param name="ADPsToRecalc"></param>
    ''' <remarks></remarks>
    Private Function UpdateSRCrossBuckParametric(ByVal window As WeltaRia.AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' Returns True only when this call created a new cross buck ADP. A reused ADP that
        ' needs recalculating is added to ADPsToRecalc instead, so a caller never gets both
        ' for the same window.
        Dim CreatedNewADP As Boolean = False
        Dim NeedsUpdate As Boolean = False
        Dim ExistingADPShape As ExtendedShapes
        'Holds the current shape, prefer the current shape from the old ADP first
        ExistingADPShape = window.Shape

        Dim AdpToUse As CrossBuckConfigurationParametric
        AdpToUse = TryCast(window.ADP, CrossBuckConfigurationParametric)

        ' An ADP of any other type on the window is disposed and replaced. Its shape is read
        ' before Dispose, so the replacement keeps the old ADP's shape rather than the
        ' window's.
        If AdpToUse Is Nothing And window.ADP IsNot Nothing Then
            'We need to dispose of this thing
            ExistingADPShape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape
            window.ADP.Dispose()
            window.ADP = Nothing
        End If

        'If the ADP is to use has not been created yet
        If AdpToUse Is Nothing Then
            'instatiate a new parametric
            AdpToUse = New CrossBuckConfigurationParametric
            'Initialize the new parametric
            InitializeNewSpecialPanelADP(window, AdpToUse, SpecialConfigurationParametric.StandardSpecialTypes.CrossBucks)
            'Assign shape and update flag
            AdpToUse.Shape = ExistingADPShape
            ' InitializeNewSpecialPanelADP makes ParentParametric the new
            ' SnRSpecialPanelParametric wrapper, so this line gives the wrapper the same shape
            ' as the inner configuration.
            AdpToUse.ParentParametric.Shape = ExistingADPShape
            CreatedNewADP = True
        End If

        Dim NewSplitSetting As CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions
        NewSplitSetting = Me.GetCrossbuckSplitOption(window)

        ' A changed "Crossbuck Split" answer alone is enough to queue a reused ADP for
        ' recalculation.
        If AdpToUse.CalculationSpecifications.CrossRailSplitOption <> NewSplitSetting Then
            AdpToUse.CalculationSpecifications.CrossRailSplitOption = NewSplitSetting
            NeedsUpdate = True
        End If

        'We need to pass in references to the four corner panels stored in the cross buck that way we can massacre them later without losing the references

        Dim PanelsHaveChanged As Boolean = False

        Dim Q3Panel As AAdvacnedDrawingParametric = Nothing

        Dim Q1Panel As AAdvacnedDrawingParametric = Nothing
        Dim Q2Panel As AAdvacnedDrawingParametric = Nothing
        Dim Q4Panel As AAdvacnedDrawingParametric = Nothing

        ' Each child is updated recursively before its ADP is read, because the recursion may
        ' dispose and replace SubUnit.ADP. Reading first could hand a disposed panel to the
        ' cross buck.
        For Each SubUnit As AWindow In window.SubUnits
            ' Or does not short-circuit, and the call sits on the left, so every child is
            ' updated even after a change has already been seen.
            PanelsHaveChanged = Me.UpdateStileRailParametricRecurse(SubUnit, ADPsToRecalc) Or PanelsHaveChanged

            Select Case SubUnit.SubUnitType
                Case WeltaRia.SubUnitTypes.Glass
                    ' Several names map to one quadrant, for example "Top Right Glass", "Right
                    ' Glass" and "Bottom Right Glass" all fill Q4Panel. When more than one is
                    ' present, the last in SubUnits order wins. A quadrant with no matching
                    ' child stays Nothing.
                    Select Case SubUnit.SubUnitName
                        Case "Left Glass"
                            Q3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Right Glass", "Right Glass", "Bottom Right Glass"
                            Q4Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Left Glass", "Upper Glass", "Bottom Left Glass"
                            Q1Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Lower Glass"
                            Q2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                    End Select
                Case WeltaRia.SubUnitTypes.WoodPanel
                    Select Case SubUnit.SubUnitName
                        Case "Left Wood Panel"
                            Q3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Right Wood Panel", "Right Wood Panel", "Bottom Right Wood Panel"
                            Q4Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Left Wood Panel", "Top Wood Panel", "Bottom Left Wood Panel"
                            Q1Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Bottom Wood Panel"
                            Q2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                    End Select
            End Select
        Next

        NeedsUpdate = NeedsUpdate Or PanelsHaveChanged

        ' Any difference, including a panel that has disappeared, replaces the slot and forces
        ' a recalc. A panel handed to the cross buck has its own shape calculation turned off
        ' before it is assigned.
        If AdpToUse.Q1Panel IsNot Q1Panel Then
            If Q1Panel IsNot Nothing Then
                Q1Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.Q1Panel = Q1Panel
            NeedsUpdate = True
        End If

        If AdpToUse.Q2Panel IsNot Q2Panel Then
            If Q2Panel IsNot Nothing Then
                Q2Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.Q2Panel = Q2Panel
            NeedsUpdate = True
        End If

        If AdpToUse.Q3Panel IsNot Q3Panel Then
            If Q3Panel IsNot Nothing Then
                Q3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.Q3Panel = Q3Panel
            NeedsUpdate = True
        End If

        If AdpToUse.Q4Panel IsNot Q4Panel Then
            If Q4Panel IsNot Nothing Then
                Q4Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.Q4Panel = Q4Panel
            NeedsUpdate = True
        End If

        'Go ahead and generate almost anything from the window
        NeedsUpdate = GenerateFromWindow(AdpToUse, window) Or NeedsUpdate

        ' A cross buck with adorners is also queued when any corner panel is already in
        ' ADPsToRecalc. This depends on the recursion above having queued changed children
        ' earlier in this same call.
        If AdpToUse.Adorners.Count > 0 Then
            'Do we need to recalc alleviation?
            If ADPsToRecalc.Contains(Q4Panel) OrElse ADPsToRecalc.Contains(Q2Panel) OrElse ADPsToRecalc.Contains(Q1Panel) OrElse ADPsToRecalc.Contains(Q3Panel) Then
                'one of the corner panels has changed in some way
                NeedsUpdate = True
            End If
        End If

        ' window.ADP is AdpToUse here whether it was reused or created, because
        ' InitializeNewADP assigns it to the window.
        If NeedsUpdate And Not CreatedNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return CreatedNewADP
    End Function

    Protected Overridable Function GetCrossbuckSplitOption(ByVal subunit As WeltaRia.AWindow) As CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions
        ' Matching is on the answer's backend name and must be exact. A missing question gives
        ' NoSplit.
        Dim SplitQ As WeltaRia.Question = subunit.QuestionGroups.FindQuestion("Crossbuck Split")
        If SplitQ Is Nothing = False Then
            Select Case SplitQ.CurrentAnswerBackendName
                Case "Split by Bottom Left to Top Right Rail"
                    Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.Diagonal
                Case "Split by Top Left to Bottom Right Rail"
                    Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.Inverse_Diagonal
                Case "Top Left to Bottom Right Rail Only"
                    Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.Inverse_Rail_Only
                Case "Bottom Left to Top Right Rail Only"
                    Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.Rail_Only
            End Select
        Else
            'If there is no split specified, then we just assume no split
            Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.NoSplit
        End If

        ' Reached when the answer matches none of the four cases, so any unrecognised answer
        ' also means NoSplit.
        Return CrossBuckConfigurationCalculationSpecifications.CrossRailSplitOptions.NoSplit
    End Function
    ''' <summary>
    ''' This creates a new SR Circle ADP if the window is not yet assigned a "correct" ADP.
    ''' </summary>
    ''' <param name="window"></param>
    ''' <param name="ADPsToRecalc"></param>
    ''' <remarks></remarks>
    Private Function UpdateSRCircleInsetParametric(ByVal window As WeltaRia.AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' Returns True only when a new circle inset ADP was created in this call. Otherwise
        ' the reused ADP is queued when it needs recalculating.
        Dim CreatedNewADP As Boolean = False
        Dim ExistingADPShape As ExtendedShapes
        'Holds the current shape, prefer the current shape from the old ADP first
        ExistingADPShape = window.Shape

        Dim AdpToUse As CircleInsertConfigurationParametric
        AdpToUse = TryCast(window.ADP, CircleInsertConfigurationParametric)

        'If the window currently had an ADP, it must be of the wrong type, dispose of it and create a new one
        If AdpToUse Is Nothing And window.ADP IsNot Nothing Then
            'We need to dispose of this thing
            ExistingADPShape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape
            window.ADP.Dispose()
            window.ADP = Nothing
        End If

        'If the ADP is to use has not been created yet
        If AdpToUse Is Nothing Then
            'instatiate a new parametric
            AdpToUse = New CircleInsertConfigurationParametric
            'Initialize the new parametric
            InitializeNewSpecialPanelADP(window, AdpToUse, SpecialConfigurationParametric.StandardSpecialTypes.CircleInsert)
            'Assign shape and update flag
            AdpToUse.Shape = ExistingADPShape
            AdpToUse.ParentParametric.Shape = ExistingADPShape
            CreatedNewADP = True
        End If

        Dim NeedsUpdate As Boolean = False

        Dim CirclePanel As AAdvacnedDrawingParametric = Nothing
        Dim PanelsHaveChanged As Boolean = False
        ' Every Glass or WoodPanel child is taken as the circle panel, whatever its name. If
        ' there are several, the last one in SubUnits order is used.
        For Each SubUnit As AWindow In window.SubUnits
            PanelsHaveChanged = Me.UpdateStileRailParametricRecurse(SubUnit, ADPsToRecalc) Or PanelsHaveChanged

            Select Case SubUnit.SubUnitType
                Case WeltaRia.SubUnitTypes.Glass
                    CirclePanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                Case WeltaRia.SubUnitTypes.WoodPanel
                    CirclePanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
            End Select
        Next

        NeedsUpdate = NeedsUpdate Or PanelsHaveChanged

        'We need to pass in the reference to the circle panel
        If AdpToUse.CirclePanel IsNot CirclePanel Then
            If CirclePanel IsNot Nothing Then
                CirclePanel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.CirclePanel = CirclePanel
            NeedsUpdate = True
        End If

        'Go ahead and generate almost anything from the window
        NeedsUpdate = GenerateFromWindow(AdpToUse, window) Or NeedsUpdate

        ' A new ADP is reported through the return value, not through ADPsToRecalc.
        If NeedsUpdate And Not CreatedNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return CreatedNewADP
    End Function
    ''' <summary>
    ''' This function creates a SR 3+2 ADP if one does not already exist
    ''' </summary>
    ''' <param name="window"></param>
    ''' <param name="ADPsToRecalc"></param>
    ''' <remarks></remarks>
    Private Function UpdateSRThreeBottomTwoTopParametric(ByVal window As WeltaRia.AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' Returns True only when a new ThreeBottomTwoTop ADP was created in this call.
        Dim CreatedNewADP As Boolean = False
        Dim NeedsUpdate As Boolean = False
        Dim ExistingADPShape As ExtendedShapes
        'Holds the current shape, prefer the current shape from the old ADP first
        ExistingADPShape = window.Shape

        Dim AdpToUse As ThreeBottomTwoTopConfigurationParametric
        AdpToUse = TryCast(window.ADP, ThreeBottomTwoTopConfigurationParametric)

        If AdpToUse Is Nothing And window.ADP IsNot Nothing Then
            'We need to dispose of this thing
            ExistingADPShape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape
            window.ADP.Dispose()
            window.ADP = Nothing
        End If

        'If the ADP is to use has not been created yet
        If AdpToUse Is Nothing Then
            'instatiate a new parametric
            AdpToUse = New ThreeBottomTwoTopConfigurationParametric
            'Initialize the new parametric
            InitializeNewSpecialPanelADP(window, AdpToUse, SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop)
            'Assign shape and update flag
            AdpToUse.Shape = ExistingADPShape
            AdpToUse.ParentParametric.Shape = ExistingADPShape
            CreatedNewADP = True
        End If

        Dim PanelsHaveChanged As Boolean = False

        Dim bc3Panel As AAdvacnedDrawingParametric = Nothing
        Dim bcgPanel As AAdvacnedDrawingParametric = Nothing
        Dim br3Panel As AAdvacnedDrawingParametric = Nothing
        Dim bpPanel As AAdvacnedDrawingParametric = Nothing
        Dim cc3Panel As AAdvacnedDrawingParametric = Nothing
        Dim cp3Panel As AAdvacnedDrawingParametric = Nothing
        Dim tc3Panel As AAdvacnedDrawingParametric = Nothing
        Dim tc2Panel As AAdvacnedDrawingParametric = Nothing
        Dim tp2Panel As AAdvacnedDrawingParametric = Nothing

        ' Children are updated recursively before their ADPs are read, for the same reason as
        ' in the cross buck update.
        For Each SubUnit As AWindow In window.SubUnits
            PanelsHaveChanged = Me.UpdateStileRailParametricRecurse(SubUnit, ADPsToRecalc) Or PanelsHaveChanged
            Select Case SubUnit.SubUnitType
                Case WeltaRia.SubUnitTypes.Glass
                    Select Case SubUnit.SubUnitName
                        Case "Bottom Left Glass"
                            bc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Center Left Glass"
                            cc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Left Glass"
                            tc2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Bottom Right Glass"
                            bcgPanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Center Right Glass"
                            cp3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Right Glass"
                            tp2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Bottom Center Glass"
                            br3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        ' "Center Glass" and "Center Wood Panel" fill tc3Panel, which is
                        ' assigned to InsideGothicParametric below.
                        Case "Center Glass"
                            tc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)

                    End Select
                Case WeltaRia.SubUnitTypes.WoodPanel
                    Select Case SubUnit.SubUnitName
                        Case "Bottom Left Wood Panel"
                            bc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Center Left Wood Panel"
                            cc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Left Wood Panel"
                            tc2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Bottom Right Wood Panel"
                            bcgPanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Center Right Wood Panel"
                            cp3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Top Right Wood Panel"
                            tp2Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Bottom Center Wood Panel"
                            br3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                        Case "Center Wood Panel"
                            tc3Panel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                    End Select
            End Select
        Next

        NeedsUpdate = NeedsUpdate Or PanelsHaveChanged

        ' Each of the eight slots is compared by reference. A missing child clears its slot to
        ' Nothing, and any change queues a recalc.
        If AdpToUse.BottomLeftParametric IsNot bc3Panel Then
            If bc3Panel IsNot Nothing Then
                bc3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.BottomLeftParametric = bc3Panel
            NeedsUpdate = True
        End If

        If AdpToUse.CenterLeftParametric IsNot cc3Panel Then
            If cc3Panel IsNot Nothing Then
                cc3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.CenterLeftParametric = cc3Panel
            NeedsUpdate = True
        End If

        If AdpToUse.TopLeftParametric IsNot tc2Panel Then
            If tc2Panel IsNot Nothing Then
                tc2Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.TopLeftParametric = tc2Panel
            NeedsUpdate = True
        End If

        If AdpToUse.BottomRightParametric IsNot bcgPanel Then
            If bcgPanel IsNot Nothing Then
                bcgPanel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.BottomRightParametric = bcgPanel
            NeedsUpdate = True
        End If

        If AdpToUse.CenterRightParametric IsNot cp3Panel Then
            If cp3Panel IsNot Nothing Then
                cp3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.CenterRightParametric = cp3Panel
            NeedsUpdate = True
        End If

        If AdpToUse.TopRightParametric IsNot tp2Panel Then
            If tp2Panel IsNot Nothing Then
                tp2Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.TopRightParametric = tp2Panel
            NeedsUpdate = True
        End If

        If AdpToUse.BottomCenterParametric IsNot br3Panel Then
            If br3Panel IsNot Nothing Then
                br3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.BottomCenterParametric = br3Panel
            NeedsUpdate = True
        End If

        If AdpToUse.InsideGothicParametric IsNot tc3Panel Then
            If tc3Panel IsNot Nothing Then
                tc3Panel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.InsideGothicParametric = tc3Panel
            NeedsUpdate = True
        End If


        'Go ahead and generate almost anything from the window
        NeedsUpdate = GenerateFromWindow(AdpToUse, window) Or NeedsUpdate

        If NeedsUpdate And Not CreatedNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return CreatedNewADP
    End Function
    ''' <summary>
    ''' This function creates a SR Clipped ADP if one does not already exist
    ''' </summary>
    ''' <param name="window"></param>
    ''' <param name="ADPsToRecalc"></param>
    ''' <remarks></remarks>
    Private Function UpdateSRClippedCornersParametric(ByVal window As WeltaRia.AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' Returns True only when a new clipped corners ADP was created in this call.
        Dim CreatedNewADP As Boolean = False

        Dim NeedsUpdate As Boolean = False

        Dim ExistingADPShape As ExtendedShapes
        'Holds the current shape, prefer the current shape from the old ADP first
        ExistingADPShape = window.Shape

        Dim AdpToUse As ClippedCornersConfigurationParametric
        AdpToUse = TryCast(window.ADP, ClippedCornersConfigurationParametric)

        If AdpToUse Is Nothing And window.ADP IsNot Nothing Then
            'We need to dispose of this thing
            ExistingADPShape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape
            window.ADP.Dispose()
            window.ADP = Nothing
        End If

        'If the ADP is to use has not been created yet
        If AdpToUse Is Nothing Then
            'instatiate a new parametric
            AdpToUse = New ClippedCornersConfigurationParametric
            'Initialize the new parametric
            InitializeNewSpecialPanelADP(window, AdpToUse, SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners)
            'Assign shape and update flag
            AdpToUse.Shape = ExistingADPShape
            AdpToUse.ParentParametric.Shape = ExistingADPShape
            CreatedNewADP = True
        End If

        Dim PanelsHaveChanged As Boolean = False
        Dim InsidePanel As AAdvacnedDrawingParametric = Nothing

        ' Only children named exactly "Inside Glass Panel" or "Inside Wood Panel" are wired
        ' in. Every other child is still updated recursively.
        For Each SubUnit As AWindow In window.SubUnits
            PanelsHaveChanged = Me.UpdateStileRailParametricRecurse(SubUnit, ADPsToRecalc) Or PanelsHaveChanged

            Select Case SubUnit.SubUnitType
                Case WeltaRia.SubUnitTypes.Glass
                    Select Case SubUnit.SubUnitName
                        Case "Inside Glass Panel"
                            InsidePanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                    End Select
                Case WeltaRia.SubUnitTypes.WoodPanel
                    Select Case SubUnit.SubUnitName
                        Case "Inside Wood Panel"
                            InsidePanel = TryCast(SubUnit.ADP, AAdvacnedDrawingParametric)
                    End Select
            End Select
        Next

        NeedsUpdate = NeedsUpdate Or PanelsHaveChanged

        'We need to pass in the reference to the inside panel
        If AdpToUse.InsidePanel IsNot InsidePanel Then
            ' The inside panel stops calculating its own shape once the clipped corners ADP
            ' holds it.
            If InsidePanel IsNot Nothing Then
                InsidePanel.AutoCalculateShape = False
            End If
            'To avoid any potential memory leaks, the instance in the ADP actually belongs to this window
            AdpToUse.InsidePanel = InsidePanel
            NeedsUpdate = True
        End If

        'Go ahead and generate almost anything from the window
        NeedsUpdate = GenerateFromWindow(AdpToUse, window) Or NeedsUpdate

        If NeedsUpdate And Not CreatedNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return CreatedNewADP
    End Function

    Private Sub InitializeNewADP(ByVal window As WeltaRia.AWindow, _
            ByVal adp As AAdvacnedDrawingParametric)

        ' The window and the ADP are linked both ways: the window holds the ADP as
        ' IDisposable, and the ADP holds the window as AssignedWindow.
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewADP(AWindow, AAdvacnedDrawingParametric)> - Start")

        'set the passed adp to the window's adp
        window.ADP = CType(adp, IDisposable)

        'set the adp's assigned window to the window
        adp.AssignedWindow = window

        'set Shape of panel to shape of window
        adp.Shape = window.Shape

        'set the parent parametric of the adp
        If window.ParentWindow IsNot Nothing Then
            ' Without a parent window, ParentParametric keeps whatever the ADP already had. If
            ' the parent window's ADP is not an AContainerParametric, ParentParametric becomes
            ' Nothing.
            adp.ParentParametric = TryCast(window.ParentWindow.ADP, AContainerParametric)
        End If

        ' The event handler is added last, after the window, shape and parent are all set.
        AddADPEventHandler(adp)

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewADP(AWindow, AAdvacnedDrawingParametric)> - End")

    End Sub

    ''' <summary>
    ''' This windowset variant sets only the ADP, the shape and the event handler. No assigned
    ''' window or parent parametric is set.
    ''' </summary>
    Private Sub InitializeNewADP(ByVal windowset As WeltaRia.AWindowset, ByVal adp As AAdvacnedDrawingParametric)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewADP(AWindowset, AAdvacnedDrawingParametric)> - Start")
        windowset.ADP = CType(adp, IDisposable)

        adp.Shape = windowset.Shape

        AddADPEventHandler(adp)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewADP(AWindowset, AAdvacnedDrawingParametric)> - End")
    End Sub

    ''' <summary>
    ''' Wraps adp in a new SnRSpecialPanelParametric. The wrapper takes adp's former parent and
    ''' then becomes adp's parent, giving the chain: container, then wrapper, then adp.
    ''' </summary>
    Protected Sub InitializeNewSpecialPanelADP(ByVal window As WeltaRia.AWindow, _
            ByVal adp As AAdvacnedDrawingParametric, ByVal SpecialType As SpecialConfigurationParametric.StandardSpecialTypes)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewSpecialPanelADP(AWindow, AAdvacnedDrawingParametric, SpecialConfigurationParametric)> - Start")
        ' This must run first so that adp.ParentParametric already holds the parent window's
        ' container when it is copied to the wrapper.
        InitializeNewADP(window, adp)

        'Create the Special Panel Parametric
        Dim SnRSpecial As New SnRSpecialPanelParametric

        'Set up some properties
        SnRSpecial.ParentParametric = adp.ParentParametric
        SnRSpecial.StandardSpecialPanelType = SpecialType
        ' CType throws InvalidCastException unless adp is a SpecialConfigurationParametric, so
        ' only special configuration ADPs may be passed here.
        SnRSpecial.InsideSpecialConfiguration = CType(adp, SpecialConfigurationParametric)

        'Set containment properties
        adp.ParentParametric = SnRSpecial

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <InitializeNewSpecialPanelADP(AWindow, AAdvacnedDrawingParametric, SpecialConfigurationParametric)> - End")
    End Sub

    ''' <summary>
    ''' Creates a SnRConfiguration ADP in the window if it did not alrady exist there
    ''' </summary>
    ''' <param name="window"></param>
    ''' <param name="ADPsToRecalc"></param>
    ''' <remarks></remarks>
    Private Function UpdateSRContainerParametric(ByVal window As WeltaRia.AWindow, _
        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        'Dont need much in the way of length shifts, all the important shifting changes are made later in the editor
        Dim NeedsUpdate As Boolean = False
        ' Any SnRConfigurationPanelParametric already on the window is reused as it is. Any
        ' other ADP is disposed.
        Dim ContainerADP As SnRConfigurationPanelParametric = Nothing
        'This container needs to be replaced
        If window.ADP IsNot Nothing Then
            'If it's the correct type then it doesn't need replacing
            'This container is allowed to swap types between stile and rail and stile and rail slab configurations
            'This happens when the question level changes.  
            If TypeOf window.ADP Is SnRConfigurationPanelParametric Then
                ContainerADP = TryCast(window.ADP, SnRConfigurationPanelParametric)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        Dim CreatedNewADP As Boolean = False
        If ContainerADP Is Nothing Then
            'doesn't exist, so we need to create it
            ContainerADP = New SnRConfigurationPanelParametric
            ' This reads window.ParentWindow.ADP without a check, so creating a container
            ' requires the window to have a parent window. When the parent's ADP is neither a
            ' configuration nor a slab, no parent is set here.
            If TypeOf window.ParentWindow.ADP Is SnRConfigurationPanelParametric Then
                'Configurations can only be contained in other configuration ADPs
                ContainerADP.ParentParametric = TryCast(window.ParentWindow.ADP, SnRConfigurationPanelParametric)
            ElseIf TypeOf window.ParentWindow.ADP Is StileAndRailSlab Then
                'Could be a config in a slab
                ContainerADP.ParentParametric = TryCast(window.ParentWindow.ADP, StileAndRailSlab)
                ' ParentSlab is filled only when the parent is a slab.
                ContainerADP.ParentSlab = TryCast(window.ParentWindow.ADP, StileAndRailSlab)
            End If

            ' InitializeNewADP sets ParentParametric again from the parent window's ADP.
            InitializeNewADP(window, ContainerADP)
            CreatedNewADP = True
        End If

        ' The defaults hold unless a child changes them: MultiBay until a vertical mullion
        ' child is found, and Invalid until a Glass or WoodPanel child sets a panel type.
        Dim AssignedConfigurationType As SnRConfigurationPanelParametric.SnRConfigurationTypes = SnRConfigurationPanelParametric.SnRConfigurationTypes.MultiBay
        Dim AssignedPanelType As SnRConfigurationPanelParametric.SnRPanelTypes = SnRConfigurationPanelParametric.SnRPanelTypes.Invalid

        'Moving the Collection outside the loop
        Dim IntAdps As New List(Of AStileAndRailPanelParametric)(window.SubUnits.GetByType(WeltaRia.SubUnitTypes.SnRConfigurationCenterMullion).Count + _
                window.SubUnits.GetByType(WeltaRia.SubUnitTypes.SnRConfigurationVerticalMullion).Count)

        ' The GetByType counts only pre-size the lists. Entries are added in the loop in
        ' SubUnits order.
        Dim PanelAdps As New List(Of SnRConfigurationPanelParametric)(window.SubUnits.GetByType(WeltaRia.SubUnitTypes.StileAndRailConfigurationPanel).Count)

        Dim AssignedPanelADP As AStileAndRailPanelParametric = Nothing
        Dim SpecialConfig As SpecialConfigurationParametric = Nothing

        'Tracks whether subunits have been changed during the update (either they changed types, parents changed, count changed, assignments changed etc...)
        Dim SubadaptersHaveChanged As Boolean = False

        For Each SubUnit As AWindow In window.SubUnits
            'Alert!  Recursion ahead - this sould be fine (it implies that a container assigns all its subwindows to have its parent ADP)
            Dim ChildWindowChanged As Boolean = Me.UpdateStileRailParametricRecurse(SubUnit, ADPsToRecalc)

            ' Mullions and configuration panels are collected in SubUnits order. For Glass and
            ' WoodPanel children, the last one found sets the assigned panel and type.
            Select Case SubUnit.SubUnitType
                Case WeltaRia.SubUnitTypes.SnRConfigurationVerticalMullion
                    'These two get grouped together because they map to containers directly
                    IntAdps.Add(TryCast(SubUnit.ADP, AStileAndRailPanelParametric))
                    AssignedConfigurationType = SnRConfigurationPanelParametric.SnRConfigurationTypes.HorizontalBays
                    SubadaptersHaveChanged = SubadaptersHaveChanged Or ChildWindowChanged
                Case WeltaRia.SubUnitTypes.SnRConfigurationCenterMullion
                    IntAdps.Add(TryCast(SubUnit.ADP, AStileAndRailPanelParametric))
                    SubadaptersHaveChanged = SubadaptersHaveChanged Or ChildWindowChanged
                Case WeltaRia.SubUnitTypes.StileAndRailConfigurationPanel
                    PanelAdps.Add(TryCast(SubUnit.ADP, SnRConfigurationPanelParametric))
                    SubadaptersHaveChanged = SubadaptersHaveChanged Or ChildWindowChanged

                    'Note that B2B doors are simply handled with a control over type of door blank and not configured
                    'Most personnel and stock doors are handled this way as well.
                Case WeltaRia.SubUnitTypes.Glass
                    AssignedPanelADP = TryCast(SubUnit.ADP, AStileAndRailPanelParametric)
                    AssignedPanelType = SnRConfigurationPanelParametric.SnRPanelTypes.FlatPanel
                    SubadaptersHaveChanged = SubadaptersHaveChanged Or ChildWindowChanged
                Case WeltaRia.SubUnitTypes.WoodPanel
                    AssignedPanelADP = TryCast(SubUnit.ADP, AStileAndRailPanelParametric)

                    ' A WoodPanel whose ADP is not an AStileAndRailPanelParametric counts as a
                    ' special panel only when its ADP is a SpecialConfigurationParametric.
                    ' Otherwise the panel type stays as an earlier child or the default left
                    ' it.
                    If AssignedPanelADP IsNot Nothing Then
                        'This is a build-in custom splitterbar
                        AssignedPanelType = SnRConfigurationPanelParametric.SnRPanelTypes.StockSplitterBar
                    Else
                        'This is a special window
                        SpecialConfig = TryCast(SubUnit.ADP, SpecialConfigurationParametric)
                        If SpecialConfig IsNot Nothing Then
                            AssignedPanelType = SnRConfigurationPanelParametric.SnRPanelTypes.SpecialPanel
                        End If
                    End If

                    SubadaptersHaveChanged = SubadaptersHaveChanged Or ChildWindowChanged
            End Select
        Next

        'Should probably double check to make sure the property change events are properly subscribed to (assigned parents properly etc...)
        If SubadaptersHaveChanged Or CreatedNewADP Then
            NeedsUpdate = True
        ElseIf Not NeedsUpdate Then
            ' With nothing flagged so far, the stored arrays are checked against the children
            ' by total count. For example, 2 panels and 1 mullion need 3 entries; an existing
            ' Panels array of length 2 with IntermediateItems Nothing gives 2, which forces a
            ' rebuild.
            Dim AssignedChildCount As Integer = 0
            If ContainerADP.Panels IsNot Nothing Then
                'If there are children, they always get assigned to Panels
                AssignedChildCount = ContainerADP.Panels.Length
            End If
            If ContainerADP.IntermediateItems IsNot Nothing Then
                'Intermediate items are counted as children as well
                AssignedChildCount += ContainerADP.IntermediateItems.Length
            End If

            'Be sure that both the generic Panels and IntermediateItems arrays are sized correctly for their respective child counts
            If AssignedChildCount <> PanelAdps.Count + IntAdps.Count Then
                'needs an update
                NeedsUpdate = True
            End If
        End If
        ' The arrays are rebuilt only when a change was detected above. This block must stay
        ' before the type checks that follow.
        If NeedsUpdate Then
            'Update the panels and intermediate items so that they map to the current child parametrics
            ContainerADP.IntermediateItems = IntAdps.ToArray()
            ContainerADP.Panels = PanelAdps.ToArray()
            'containers cannot have custom cuts in them anyways (the parent container would have custom cuts in it if this was the case)
        End If

        ' These checks come after the rebuild, so a type change on its own queues a recalc
        ' without rebuilding Panels or IntermediateItems.
        If ContainerADP.SnRConfigurationType <> AssignedConfigurationType Then
            ContainerADP.SnRConfigurationType = AssignedConfigurationType
            NeedsUpdate = True
        End If

        If ContainerADP.AssignedPanelType <> AssignedPanelType Then
            ContainerADP.AssignedPanelType = AssignedPanelType
            NeedsUpdate = True
        End If

        'This needs to be first, because container's aligned panels may need to change to be consistent with this value
        If AssignedPanelType = SnRConfigurationPanelParametric.SnRPanelTypes.SpecialPanel Then
            ' For a special panel, the container holds the SnRSpecialPanelParametric wrapper
            ' (SpecialConfig.ParentParametric, as built by InitializeNewSpecialPanelADP), not
            ' SpecialConfig itself. DirectCast throws if that parent is not an
            ' AStileAndRailPanelParametric.
            If ContainerADP.AssignedPanelParametric IsNot SpecialConfig.ParentParametric Then
                'get the actual special config 
                ContainerADP.AssignedPanelParametric = DirectCast(SpecialConfig.ParentParametric, AStileAndRailPanelParametric)
                NeedsUpdate = True
            End If
            Dim SnrSpecialPanelADP As SnRSpecialPanelParametric = TryCast(ContainerADP.AssignedPanelParametric, SnRSpecialPanelParametric)

            ' The wrapper's type and inside configuration are kept matching SpecialConfig, and
            ' SpecialConfig is pointed back at the wrapper, so both directions of the link
            ' agree after this block.
            If SnrSpecialPanelADP.StandardSpecialPanelType <> SpecialConfig.StandardSpecialPanelType Then
                SnrSpecialPanelADP.StandardSpecialPanelType = SpecialConfig.StandardSpecialPanelType
                NeedsUpdate = True
            End If

            If SnrSpecialPanelADP.InsideSpecialConfiguration IsNot SpecialConfig Then
                SnrSpecialPanelADP.InsideSpecialConfiguration = SpecialConfig
                NeedsUpdate = True
            End If

            'probably should never happen, just covering my butt
            If SnrSpecialPanelADP IsNot SpecialConfig.ParentParametric Then
                SpecialConfig.ParentParametric = SnrSpecialPanelADP
                NeedsUpdate = True
            End If
        Else
            ' For every other panel type, Invalid included, the container points directly at
            ' the last Glass or WoodPanel ADP found, or at Nothing when there is none.
            If ContainerADP.AssignedPanelParametric IsNot AssignedPanelADP Then
                ContainerADP.AssignedPanelParametric = AssignedPanelADP
                NeedsUpdate = True
            End If
        End If

        'Go ahead and generate almost anything from the window
        NeedsUpdate = GenerateFromWindow(ContainerADP, window) Or NeedsUpdate

        ' Children queued during the recursion come before this container in ADPsToRecalc.
        If NeedsUpdate And Not CreatedNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If

        ' True only when the container was created in this call.
        Return CreatedNewADP
    End Function
End Class
