Imports WeltaRia
Imports System.Collections.Generic
Imports DorroTo.RenderControl.Primes
Imports System.Text.RegularExpressions
Imports CP = WeltaRia.SharedLibrary.CPRegistration
Imports ZALDETIA.DataExchange.Schema.ETransmit.Schema.WindowSet
Imports ObjectConstants



Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Gets a set of <see cref="OffsetSettings"/> from sash parameters in <paramref name="sashParams"/>.
    ''' </summary>
    ''' <param name="mainWindow">The main window.</param>
    ''' <param name="oglass">The original glass the sash is constrained to.</param>
    ''' <param name="sashParams">The sash parameters.</param>
    ''' <param name="drawingInfo">The drawing information to be used for drawing.</param>
    ''' <param name="sashSuName">The name of the sash sub unit.</param>
    ''' <returns>The <see cref="OffsetSettings"/> for the sash.</returns>
    Private Function GetSashOffsetsFromParameters(ByVal mainWindow As WeltaRia.AWindow, ByVal oglass As Glass, ByVal sashParams As Dictionary(Of String, Single), ByVal drawingInfo As DrawingInformation, ByVal sashSuName As String) As OffsetSettings
        ' Product types not listed below leave the prefix empty. The keys are then the bare names,
        ' such as "glass to sash side offset".
        Dim glassTypePrefix As String = String.Empty


        '''''Check to see if the offsets would work with the current window type
        'Get the right glass from the window.
        Select Case drawingInfo.ProductType
            Case ProductTypes.Doublehung, ProductTypes.Singlehung
                'Glass definition here may not be robust enough
                glassTypePrefix = CStr(IIf(oglass.Equals(SharedLibrary.GetGlassFromLocation(mainWindow, SharedLibrary.GlassLocations.Upper)), "upper ", "lower "))
                ' A sash whose name does not match the glass position gets empty offsets, so only
                ' the matching sash contributes.
                Select Case glassTypePrefix
                    Case "upper "
                        If sashSuName <> "Upper Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "lower "
                        If sashSuName <> "Lower Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                End Select
            Case ProductTypes.Horizontalslider, ProductTypes.Casement, ProductTypes.SideLoadAwning
                glassTypePrefix = CStr(IIf(oglass.Equals(SharedLibrary.GetGlassFromLocation(mainWindow, SharedLibrary.GlassLocations.Left)), "left ", "right "))
                Select Case glassTypePrefix
                    Case "left "
                        If sashSuName <> "Left Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "right "
                        If sashSuName <> "Right Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                End Select
                ' After the name check the side prefix is swapped for a role prefix, so keys are
                ' looked up by role. OX gives left "fixed " and right "op ". OO makes both "fixed
                ' " and XX makes both "op ". Any other operation gives right "fixed " and left "op
                ' ".
                If drawingInfo.Operation = "OX" OrElse drawingInfo.Operation = "OX" Then
                    If glassTypePrefix = "left " Then
                        glassTypePrefix = "fixed "
                    Else
                        glassTypePrefix = "op "
                    End If
                ElseIf drawingInfo.Operation = "OO" OrElse drawingInfo.Operation = "OO" Then
                    glassTypePrefix = "fixed "
                ElseIf drawingInfo.Operation = "XX" Then
                    glassTypePrefix = "op "
                Else
                    If glassTypePrefix = "right " Then
                        glassTypePrefix = "fixed "
                    Else
                        glassTypePrefix = "op "
                    End If
                End If
            Case ProductTypes.Bay
                ' Index 0 is left and 1 is center. Any other index is treated as right.
                Select Case SharedLibrary.GetGlassIndex(mainWindow, oglass)
                    Case 0
                        glassTypePrefix = "left "
                    Case 1
                        glassTypePrefix = "center "
                    Case Else
                        glassTypePrefix = "right "
                End Select
                Select Case glassTypePrefix
                    Case "left "
                        If sashSuName <> "Left Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "center "
                        If sashSuName <> "Center Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "right "
                        If sashSuName <> "Right Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                End Select
            Case ProductTypes.TripleCasement, ProductTypes.BayGarden
                ' Indexes 0 to 2 map to left, left center and right center. Any other index is
                ' treated as right.
                Select Case SharedLibrary.GetGlassIndex(mainWindow, oglass)
                    Case 0
                        glassTypePrefix = "left "
                    Case 1
                        glassTypePrefix = "left center "
                    Case 2
                        glassTypePrefix = "right center "
                    Case Else
                        glassTypePrefix = "right "
                End Select
                Select Case glassTypePrefix
                    Case "left "
                        If sashSuName <> "Left Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "left center "
                        If sashSuName <> "Left Center Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "right center "
                        If sashSuName <> "Right Center Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                    Case "right "
                        If sashSuName <> "Right Sash" Then
                            Return OffsetSettings.EmptyOffsetSettings
                        End If
                End Select
            Case ProductTypes.Awning
                ' Awnings never get sash offsets from parameters.
                Return OffsetSettings.EmptyOffsetSettings
        End Select

        Dim sideOffset As Single
        Dim rightSideOffset As Single
        Dim leftSideOffset As Single

        Dim topSideOffset As Single
        Dim bottomSideOffset As Single

        ' A missing key is 0, and the checks below only accept values above 0, so 0 means "not
        ' set".
        If Not sashParams.TryGetValue(glassTypePrefix & "glass to sash side offset", sideOffset) Then
            sideOffset = 0
        End If

        If Not sashParams.TryGetValue(glassTypePrefix & "glass to sash left side offset", leftSideOffset) Then
            leftSideOffset = 0
        End If

        If Not sashParams.TryGetValue(glassTypePrefix & "glass to sash right side offset", rightSideOffset) Then
            rightSideOffset = 0
        End If

        If Not sashParams.TryGetValue(glassTypePrefix & "glass to sash head offset", topSideOffset) Then
            topSideOffset = 0
        End If

        If Not sashParams.TryGetValue(glassTypePrefix & "glass to sash sill offset", bottomSideOffset) Then
            bottomSideOffset = 0
        End If
        Dim out As New OffsetSettings

        ' The prefix decides which keys count. With no prefix, the shared side offset is used
        ' unless it is exactly 1, and otherwise the left and right pair is used. Center positions
        ' use only the left and right pair. All other positions use only the shared side offset.
        Select Case glassTypePrefix
            Case String.Empty
                'window singleset, sash offsets same as window, convert to all sides
                Dim offsetAmt As Single
                If sideOffset > 0 AndAlso sideOffset <> 1 Then
                    offsetAmt = sideOffset
                    out.RightSideOffset = offsetAmt
                    out.LeftSideOffset = offsetAmt
                ElseIf leftSideOffset > 0 AndAlso rightSideOffset > 0 Then
                    out.RightSideOffset = rightSideOffset
                    out.LeftSideOffset = leftSideOffset
                End If

            Case "center ", "left center ", "right center "
                If leftSideOffset > 0 AndAlso rightSideOffset > 0 Then
                    out.RightSideOffset = rightSideOffset
                    out.LeftSideOffset = leftSideOffset
                End If
            Case Else
                If sideOffset > 0 Then
                    out.RightSideOffset = sideOffset
                    out.LeftSideOffset = sideOffset
                End If
        End Select

        ' Head and sill are only applied as a pair. If only one is present, neither is set.
        If topSideOffset > 0 AndAlso bottomSideOffset > 0 Then
            out.TopOffset = topSideOffset
            out.BottomOffset = bottomSideOffset
        End If

        ' Callers receive the inverse settings generated from out, not out itself.
        Return out.GenerateInverseOffsetSettings()
    End Function

#Region "New Drawing System Scaffolding"
    ''' <summary>
    ''' Gets the available room drawings.
    ''' </summary>
    ''' <param name="Room">The room to draw.</param>
    ''' <returns>
    ''' A <see cref="DrawingSectionList" /> of valid <see cref="DrawingSection" /> objects describing the different
    ''' drawings the room can present.
    ''' </returns>
    Public Overridable Function GetAvailableRoomDrawings(ByVal Room As ARoom) As DrawingSectionList
        ' The base returns Nothing, so callers must treat Nothing as no drawings available.
        Return Nothing
    End Function

    ''' <summary>
    ''' Draws a room in room mode.
    ''' </summary>
    ''' <param name="Room">The room to draw.</param>
    ''' <param name="DrawingSection">The drawing section to draw for.</param>
    Public Overridable Sub DrawRoom(ByVal Room As ARoom, ByVal DrawingSection As DrawingSection)
    End Sub

    ''' <summary>
    ''' Removes numbered Detail Section layer ordering.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    Public Sub ForceAllLayersToBase(ByVal SourceWindow As AWindow)
        ' Integer.MaxValue marks an unset draw order. Layers that already have an order keep it,
        ' and sub units are handled recursively.
        For Each l As LayerContainer In SourceWindow.oPC.oLayers
            If l.DrawOrder = Integer.MaxValue Then
                l.DrawOrder = NonCS_CommonConstants.DrawingLayerTypes.Base
            End If
        Next
        For Each oSubUnit As AWindow In SourceWindow.SubUnits
            ForceAllLayersToBase(oSubUnit)
        Next
    End Sub

    ''' <summary>
    ''' Sets the specified layer order.
    ''' </summary>
    ''' <param name="CurrentLayer">The current <see cref="LayerContainer" /> to set.</param>
    ''' <param name="CurrentWindow">The <see cref="AWindow" /> that describes the LayerContainer.</param>
    Public Overridable Sub SetDrawingLayerOrder(ByVal CurrentLayer As LayerContainer, ByVal CurrentWindow As AWindow)
        If CurrentLayer Is Nothing Then
            Exit Sub
        End If
        'No need to process already set layers
        If CurrentLayer.DrawOrder <> Integer.MaxValue Then
            Exit Sub
        End If
        ' Unknown layer names get the default type value, which is no longer Integer.MaxValue, so
        ' later calls treat them as already set and never revisit them.
        CurrentLayer.DrawOrder = GetDrawingLayerType(CurrentLayer, CurrentWindow)
    End Sub

    ''' <summary>
    ''' Gets the type of the drawing layer.
    ''' </summary>
    ''' <param name="CurrentLayer">The current <see cref="LayerContainer" /> whose type should be checked.</param>
    ''' <param name="currentWindow">The <see cref="AWindow" /> that describes the LayerContainer.</param>
    ''' <returns>The layer type code for the LayerContainer as described in <see cref="NonCS_CommonConstants.DrawingLayerTypes" /></returns>
    Public Overridable Function GetDrawingLayerType(ByVal CurrentLayer As LayerContainer, ByVal currentWindow As AWindow) As NonCS_CommonConstants.DrawingLayerTypes
        ' Ordered types are SectionBase plus an offset. For example, Operation and Arrow become
        ' SectionBase + LineAboveSash.
        Dim out As NonCS_CommonConstants.DrawingLayerTypes = Nothing
        Select Case CurrentLayer.sLayerName
            Case "Operation", "Arrow"
                out = NonCS_CommonConstants.DrawingLayerTypes.SectionBase + NonCS_CommonConstants.DrawingLayerTypes.LineAboveSash
            Case "Tempered Label", "Egress Label", "Bore Holes"
                out = NonCS_CommonConstants.DrawingLayerTypes.SectionBase + NonCS_CommonConstants.DrawingLayerTypes.Dimensions3MaxDim
            Case "Louver Detail"
                out = NonCS_CommonConstants.DrawingLayerTypes.SectionBase + NonCS_CommonConstants.DrawingLayerTypes.AboveDimensions
            Case Else

        End Select
        Return out
    End Function


    ''' <summary>
    ''' A method that demonstrates the generation of copy of a certain length.
    ''' </summary>
    ''' <param name="BaseADP">The base ADP, on which the offsets will be based.</param>
    ''' <param name="OffsetCount">The offset count.</param>
    ''' <param name="OffsetAmount">The offset amount.</param>
    Public Function GenerateADPPerformanceTest(ByVal BaseADP As AAdvacnedDrawingParametric, ByVal OffsetCount As Integer, ByVal OffsetAmount As Double) As AAdvacnedDrawingParametric()
        Dim list As New List(Of AAdvacnedDrawingParametric)
        ' Each copy is offset from the previous copy rather than from BaseADP, so the offsets
        ' build up. An OffsetCount of 0 or 1 still returns one shape.
        list.Add(BaseADP.GenerateOffsetShape(New OffsetSettings(OffsetAmount, OffsetAmount, OffsetAmount, OffsetAmount)))
        For i As Integer = 1 To OffsetCount - 1
            list.Add(list(i - 1).GenerateOffsetShape(New OffsetSettings(OffsetAmount, OffsetAmount, OffsetAmount, OffsetAmount)))
        Next
        Return list.ToArray
    End Function

    Protected Overridable Sub DrawUEFWindow(ByVal window As AWindow)
        ' Existing primes are cleared first, so redrawing does not stack layers. If the ADP is
        ' missing or not valid, the window stays cleared.
        ClearAllPrimes(window)
        If IsNothing(window.ADP) = False Then
            Dim usingADP As AAdvacnedDrawingParametric = TryCast(window.ADP, AAdvacnedDrawingParametric)
            If usingADP.ValidForDrawing() Then
                window.oPC.SelectionOrder = usingADP.DrawingSettings.SelectionOrder
                For Each prime As Object In usingADP.DrawMeLayers
                    window.oPC.AddLayer(prime)
                Next
            End If
        End If

        ' Sub units are drawn even when this window's own ADP could not be drawn.
        For Each subunit As AWindow In window.SubUnits
            DrawUEFWindow(subunit)
        Next
    End Sub

    ''' <summary>
    ''' Draws the UEF mull.
    ''' </summary>
    ''' <param name="SourceMull">The source mull.</param>
    Public Sub DrawUEFMull(ByVal SourceMull As Mull)
        ' Existing primes are cleared first. Unlike windows, mulls have no sub units to draw.
        ClearAllPrimes(SourceMull)
        If IsNothing(SourceMull.ADP) = False Then
            Dim usingADP As AAdvacnedDrawingParametric = TryCast(SourceMull.ADP, AAdvacnedDrawingParametric)
            If usingADP.ValidForDrawing() Then
                SourceMull.oPC.SelectionOrder = usingADP.DrawingSettings.SelectionOrder
                For Each prime As Object In usingADP.DrawMeLayers
                    SourceMull.oPC.AddLayer(prime)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates new ZALDETIAGlasses to represent the SnR definition.
    ''' </summary>
    ''' <param name="window">The forced window whose glass should be upgraded to SnR.</param>
    ''' <returns>Whether a change in window configuration has been detected by the new method.</returns>
    Public Overridable Function GenerateUEFGlass(ByVal window As AWindow) As Boolean
        Dim changed As Boolean = False

        For Each subunit As AWindow In window.SubUnits
            ' Or is used rather than OrElse so every sub unit is regenerated even after one has
            ' already reported a change. Sub units are handled before this window, so the
            ' MullSpace and other branches below collect glass that is already up to date.
            changed = changed Or GenerateUEFGlass(subunit)
        Next
        ''Begin the manipulation of the GlassDef members here
        Select Case window.SubUnitType
            Case SubUnitTypes.Singleset
                Dim theADP As SnRGlassPanelParametric = TryCast(window.ADP, SnRGlassPanelParametric)
                If Not theADP Is Nothing Then
                    ' Exactly one glass is updated in place. Zero or several glasses are replaced
                    ' by a single generated glass and count as a change.
                    If window.glass.Count = 1 Then
                        theADP.UpdateZALDETIAGlass(window.glass(0))
                    Else
                        window.glass.Clear()
                        window.glass.Add(theADP.GenerateZALDETIAGlass())
                        changed = True
                    End If
                Else

                    'This code will be depreciated in the future.
                    Dim code As AGlassParametric = TryCast(window.ADP, AGlassParametric)
                    If Not code Is Nothing Then
                        If window.glass.Count = 1 Then
                            code.UpdateZALDETIAGlass(window.glass(0))
                        Else
                            window.glass.Clear()
                            window.glass.Add(code.GenerateZALDETIAGlass())
                            changed = True
                        End If

                        Dim OrigGlassCount As Integer = window.glass.Count
                        'Both Code snippits are capable of generating more than one glass, probably a choice is in order here.
                        changed = changed Or (OrigGlassCount <> window.glass.Count)

                        ' The grille pattern is reapplied only when glass changed, glass exists
                        ' and the pattern's GPI is not zero.
                        If (changed = True) And (Not window.Grillepattern Is Nothing) Then
                            If (window.glass.Count <> 0) And (window.Grillepattern.GPI <> 0) Then
                                window.GrilleEngine.ApplyGrillePatternToWindow(window, window.Grillepattern)
                            End If
                        End If

                        If (Not window.Grillepattern Is Nothing) Then
                            ' When the pattern has no bars, the GrilleBars already on the
                            ' parametric are left as they are.
                            If window.Grillepattern.GrilleBars.Count > 0 Then

                                'copy grille bars to all adps
                                code.GrilleBars.Clear()

                                For Each bar As GrilleBar In window.Grillepattern.GrilleBars
                                    Dim gb As New GenericGrilleBarParametric
                                    ' Bars that fail to load are skipped, so GrilleBars can hold
                                    ' fewer bars than the pattern.
                                    If DirectCast(gb, AGrilleBarParametric).LoadFromGrilleBar(bar) Then
                                        code.GrilleBars.Add(gb)
                                    End If
                                Next
                            End If
                        End If


                        'TDL test
                        Dim theGL As AAdvacnedDrawingParametric
                        ' Each grille lite is shifted 70 units along X and filled. Its layers are
                        ' renamed "TDL Test" before they are added to the window.
                        For Each theGL In code.GetGrilleLites()
                            theGL.Translate(New PointD(theGL.StartX, theGL.StartY), New PointD(theGL.StartX + 70, theGL.StartY))
                            theGL.FillStyle = PrimeFill.Fill
                            If IsNothing(theGL) = False AndAlso theGL.ValidForDrawing() Then
                                For Each prime As Object In theGL.DrawMeLayers
                                    CType(prime, LayerContainer).sLayerName = "TDL Test"
                                    window.oPC.AddLayer(prime)
                                Next
                            End If
                        Next

                    End If
                End If

            Case SubUnitTypes.MullSpace
                ' A change is detected only by glass count. Different glass with the same count is
                ' not flagged.
                Dim ct As Integer = window.glass.Count
                window.glass.Clear()
                For Each subunit As AWindow In window.SubUnits
                    window.glass.AddRange(subunit.glass)
                Next
                changed = changed Or (ct <> window.glass.Count)


                If (changed = True) And (Not window.Grillepattern Is Nothing) Then

                    If (window.glass.Count <> 0) And (window.Grillepattern.GPI <> 0) Then
                        window.GrilleEngine.ApplyGrillePatternToWindow(window, window.Grillepattern)
                    End If

                End If

            Case Else
                ' Glass is rebuilt from the sub units here, but no change is reported and no
                ' grille pattern is reapplied.
                window.glass.Clear()
                For Each subunit As AWindow In window.SubUnits
                    window.glass.AddRange(subunit.glass)
                Next
        End Select
        Return changed
    End Function


    ''' <summary>
    ''' Draws a windowset in room mode.
    ''' </summary>
    ''' <param name="SourceWindowset">The windowset to draw.</param>
    Public Overridable Sub DrawWindowset(ByVal SourceWindowset As AWindowset)
        Select Case SourceWindowset.ProductType
            ' Stacking and tandem products are drawn without the ADP sync check.
            Case ProductTypes.StackingRightCovered, ProductTypes.StackingLeftCovered,
                ProductTypes.StackingRightFaceToFace, ProductTypes.StackingLeftFaceToFace,
                ProductTypes.TandemRear
                For Each unit As AWindow In SourceWindowset.SubUnits
                    DrawUEFWindow(unit)
                Next
            Case Else
                ' When the windowset is not synced at Force level, nothing is drawn and existing
                ' primes are left untouched.
                If SharedLibrary.IsWindowsetADPSynced(SourceWindowset, SharedLibrary.ADPSyncLevels.Force) = False Then
                    Exit Sub
                End If

                For Each unit As AWindow In SourceWindowset.SubUnits
                    DrawUEFWindow(unit)
                Next unit
        End Select
    End Sub

    ''' <summary>
    ''' Re-draws an individual windowset detail in room mode.
    ''' </summary>
    ''' <param name="SourceWindowset">The source windowset.</param>
    ''' <param name="DrawSection">The drawing section number to draw.</param>
    Public Overridable Sub IndexedDrawWindowset(ByVal SourceWindowset As AWindowset, ByVal DrawSection As Integer)
        ' Only section 0 draws. Any other section does nothing here.
        If DrawSection = 0 Then
            DrawWindowset(SourceWindowset)
        End If
    End Sub


    ''' <summary>
    ''' Redraws a windowset section based on the drawing section definition.
    ''' </summary>
    ''' <param name="SourceWindowset">The source windowset.</param>
    ''' <param name="ds">The drawing section definition.</param>
    Public Overridable Sub SectionDrawWindowset(ByVal SourceWindowset As AWindowset, ByVal ds As DrawingSection)
        ' Only DrawMeNumber 0 draws. Other sections are left to overrides.
        If ds.DrawMeNumber = 0 Then
            DrawWindowset(SourceWindowset)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Sets the garage door image.
    ''' </summary>
    ''' <param name="SourceWindow">The source window.</param>
    Public Overridable Sub SetGarageDoorImage(ByVal SourceWindow As AWindow)
        ' Sub units are visited only inside this check, so a parent of any other product type
        ' stops the recursion.
        If SourceWindow.ProductType = ProductTypes.PreMadeGarageDoor Then
            Dim gd As AGarageDoorParametric = TryCast(SourceWindow.ADP, AGarageDoorParametric)
            If Not gd Is Nothing Then
                ' DrawImage is true only when ImagePath holds a non-whitespace value.
                gd.DrawingSettings.DrawImage = Not String.IsNullOrWhiteSpace(gd.DrawingSettings.ImagePath)
            End If

            For Each subunit As AWindow In SourceWindow.SubUnits
                SetGarageDoorImage(subunit)
            Next
        End If
    End Sub
#End Region

#Region "X for WindowCopy Rev0"


    ''' <summary>
    ''' Stub function that accepts the draw window copy call from the windowset move system.
    ''' </summary>
    ''' <param name="SourceWindow">The copy of the source window on which X's will be drawn.</param>
    Public Overridable Sub DrawXForWindowCopy(ByVal SourceWindow As AWindow)
        'do nothing
    End Sub

    ''' <summary>
    ''' Stub function that accepts the clear window copy call from the windowset move system.
    ''' </summary>
    ''' <param name="SourceWindows">The copy of the source window to be removed of X's.</param>
    Public Overridable Sub ClearXForWindowCopy(ByRef SourceWindows As WindowList)
        'do nothing
    End Sub


#End Region

#Region "Get Drawing Information Revision 0"


    ''' <summary>
    ''' Gets drawing information from a window.
    ''' </summary>
    ''' <param name="window">The window whose information is being harvested.</param>
    ''' <param name="DrawingInfo">Drawing information structure.</param>
    Public Overridable Sub GetDrawingInformation(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        ' Detail drawing 0 is used for the default drawing.
        GetDrawingInformationForDetailDrawing(window, DrawingInfo, 0)
    End Sub

    ''' <summary>
    ''' Gets drawing information from a window asking for a specific detail drawing
    '''    at the end of this function call the parametric name, all parameters, and the glass count
    '''    have to be filled in
    ''' </summary>
    ''' <param name="window">The window whose information is to be collected.</param>
    ''' <param name="DrawingInfo">The drawing information gathered from the window.</param>
    ''' <param name="DetailDrawingID">The detail-drawing to obtain information for.</param>
    Public Overridable Sub GetDrawingInformationForDetailDrawing(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation, ByVal DetailDrawingID As Integer)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDrawingInformationForDetailDrawing>  " & _
                                      "Began Retrieving Drawing Information for WID" & window.WID)
        ' The parametric name must be read first, because the multi-panel branch below depends on
        ' it. ValidateParameters runs last so it sees the per-panel parameters.
        Try
            'Done by all functions
            GetParametricName(window, DrawingInfo)
            'Done by all functions
            GetGlassCount(window, DrawingInfo)
            'If a functions asks about details they need to be handled here
            GetParameters(window, DrawingInfo, DetailDrawingID)

            ' Every product type falls into Case Else, so the parametric name alone selects the
            ' multi-panel path.
            Select Case DrawingInfo.ProductType
                Case Else
                    If DrawingInfo.ParametricName = "MultiPanelDoor" Then
                        Dim Den As New DrawingInformation
                        Den.ProductType = DrawingInfo.ProductType
                        Den.ParametricName = DrawingInfo.ParametricName

                        Dim plus As Integer = 0
                        Dim units As IList(Of AWindow) = Nothing
                        Dim found As Boolean = SharedLibrary.TryGetSubUnits(window, (SubUnitTypes.CoupledSingleset), units)
                        If found Then
                            plus = units.Count
                        Else
                            Dim quest As Question = window.QuestionGroups.FindQuestion("Number of Panels")
                            If quest IsNot Nothing Then
                                ' Convert.ToInt32 rounds halves to the nearest even number, so a
                                ' value of 2.5 gives 2 panels and 3.5 gives 4. When no coupled sub
                                ' units and no question are found, plus stays 0 and no panel
                                ' parameters are added.
                                plus = Convert.ToInt32(quest.CurrentFloatValue)
                            End If
                        End If

                        Dim pattern As String = Nothing
                        For curUnit As Integer = 1 To plus
                            ' Den is reused for every panel, and CurrentUnitProcessing tells
                            ' GetParameters which panel is being read.
                            Den.CurrentUnitProcessing = curUnit
                            Dim unitToGet As AWindow = window
                            ' Without coupled sub units, every panel reads its parameters from the
                            ' window itself. Only CurrentUnitProcessing tells the panels apart.
                            If found Then
                                unitToGet = units(curUnit - 1)
                            End If
                            GetParameters(unitToGet, Den, DetailDrawingID)

                            If DrawingInfo.ParametricName = "MultiPanelDoor" Then
                                If pattern Is Nothing Then
                                    ' The pattern is built once, on the first panel, and then
                                    ' reused.
                                    pattern = ValidMultiPanelPerPanelParameterPattern()
                                End If
                                Dim newName As String = String.Empty
                                For Each paramElement As ParametricParameter In Den.Parameters
                                    ' Panel 2 with parameter "X" gives the key "Panel 2 X". Only
                                    ' keys that match the pattern are copied.
                                    newName = String.Format("Panel {0} {1}", curUnit.ToString(), paramElement.Name)
                                    If Regex.IsMatch(newName, pattern) Then
                                        If paramElement.ValueType = ParametricParameter.ValueTypes.FloatValue Then
                                            DrawingInfo.Parameters.Add(newName, paramElement.FloatValue)
                                        Else
                                            DrawingInfo.Parameters.Add(newName, paramElement.StringValue)
                                        End If
                                    End If
                                Next
                            Else
                                For Each p As ParametricParameter In Den.Parameters
                                    If p.ValueType = ParametricParameter.ValueTypes.FloatValue Then
                                        DrawingInfo.Parameters.Add(String.Format("Panel {0} {1}", curUnit.ToString(), p.Name), p.FloatValue)
                                    Else
                                        DrawingInfo.Parameters.Add(String.Format("Panel {0} {1}", curUnit.ToString(), p.Name), p.StringValue)
                                    End If
                                Next
                            End If
                        Next
                        If DrawingInfo.ParametricName = "MultiPanelDoor" Then
                            ' This runs after all panel parameters are added, so it sees the full
                            ' set.
                            Me.UpdateMultiPanelParameters(window, DrawingInfo)
                        End If
                    End If
            End Select
            'Lastly do any cleanup operations, offsets, etc
            ValidateParameters(window, DrawingInfo)


            'this is just a very dirty hack currently
            If DrawingInfo.UnitWide > 1 Then
                ' Multi-wide units skip the direct CurrentUnitGlassList assignment below.
                ApplyMultiwideHack(window, DrawingInfo)
            Else
                'set current unit glass?
                DrawingInfo.CurrentUnitGlassList = window.glass
            End If
        Catch ex As Exception
            StatusLogging.WriteSimpleErrorLogMessage(ex)
            ' The exception is logged and then rethrown with Throw, which keeps the original stack
            ' trace.
            Throw
        End Try
    End Sub


#End Region

End Class
