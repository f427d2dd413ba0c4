Imports System.Linq
Imports System.Collections.Generic
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports DorroTo
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

#Region "Utility Methods"

#Region "Top Down Drawing"


    ''' <summary>
    ''' Draws a frame rectangle for every panel and a swung leaf for each operating panel, all in
    ''' one Top Down View layer. On the last common it also places the welcome mat and moves the
    ''' whole section.
    ''' </summary>
    Private Sub TopDownDrawIt(ByVal sourceCommon As MIREVELCommon, _
                              ByRef topDownDrawingInfo As TopDownDrawingSettings)

        ' Create a list of SegmentList objects.  These will hold the various segment lists that will need to be combined
        ' to create the elements in the elevation.
        Dim listOfSegmentLists As New List(Of SegmentList)

        ' Create the overall elementContainer and set the layer name.
        Dim elementContainer As LayerContainer = New LayerContainer("Top Down View")

        ' Set the measurement type to deal with
        Dim topDownScale As Single = 1
        ' The fixed gaps below are in inch units and multiplied by 25.4 for metric. The 4-unit gap
        ' becomes 101.6 and the 20-unit shift becomes 508.
        If DataAccess.UserMeasurementType = ManufacturerMeasurementTypes.Metric Then topDownScale = 25.4

        ' First add the panel segments
        Dim panel As TopDownDrawingPanelSettings
        For Each panel In topDownDrawingInfo.PanelSettings
            Dim segments As SegmentList = Me.DrawRectangleSegments(panel.StartX, 0, _
                                            panel.Width, _
                                            topDownDrawingInfo.WallThickness)
            If topDownDrawingInfo.FrameThickness > 0 Then
                ' Add the left of frame line
                segments.AddLineSegment(panel.StartX + topDownDrawingInfo.FrameThickness, 0, _
                                        panel.StartX + topDownDrawingInfo.FrameThickness, topDownDrawingInfo.WallThickness)
                ' Add the right of frame line
                segments.AddLineSegment(panel.StartX + panel.Width - topDownDrawingInfo.FrameThickness, 0, _
                                        panel.StartX + panel.Width - topDownDrawingInfo.FrameThickness, topDownDrawingInfo.WallThickness)
            End If
            listOfSegmentLists.Add(segments)
        Next

        ' Now add the segments for the door.
        For Each panel In topDownDrawingInfo.PanelSettings
            ' Only operating panels get a leaf; the others show just their frame.
            If panel.Operating = False Then Continue For
            ' Get the panel thickness.
            Dim panelThickness As Single = 0
            Dim rotationDegrees As Double = 0
            ' Secondary panels are drawn half as far open as active ones.
            Dim openArcDegrees As Double = 15
            If panel.Type = PanelTypes.Secondary Then openArcDegrees = openArcDegrees / 2
            Dim XOffset As Single
            Dim YOffset As Single
            Dim RotationX As Single
            Dim RotationY As Single
            ' A HingeSide other than Left or Right matches neither case. The leaf is then drawn
            ' unrotated, with zero offsets and a pivot at the origin.
            Select Case panel.HingeSide
                Case HingeSides.Left
                    If panel.SwingDirection = SwingDirections.In Then
                        ' In-swing places the leaf against the far face of the wall. For a left
                        ' hinge, YOffset becomes WallThickness minus the panel thickness, while
                        ' out-swing gives zero.
                        panelThickness = topDownDrawingInfo.WallThickness
                        ' The angle is converted to radians despite the variable name. 15 degrees
                        ' becomes about 0.2618, and a secondary panel's 7.5 degrees about 0.1309.
                        rotationDegrees = (openArcDegrees / 180 * Math.PI)
                    Else
                        panelThickness = panel.Thickness
                        rotationDegrees = (openArcDegrees / 180 * Math.PI) * -1
                    End If
                    RotationX = 0
                    RotationY = panel.Thickness
                    XOffset = panel.StartX + topDownDrawingInfo.FrameThickness
                    YOffset = panelThickness - panel.Thickness

                Case HingeSides.Right
                    If panel.SwingDirection = SwingDirections.In Then
                        panelThickness = topDownDrawingInfo.WallThickness
                        ' Right-hinged leaves use 180 minus the arc for in-swing and 180 plus the
                        ' arc for out-swing, mirroring the left-hinged angles. With the 15 degree
                        ' arc that is 165 or 195 degrees.
                        rotationDegrees = ((180 - openArcDegrees) / 180 * Math.PI)
                    Else
                        panelThickness = panel.Thickness
                        rotationDegrees = ((180 + openArcDegrees) / 180 * Math.PI)
                    End If
                    ' The pivot is the leaf's far corner. Leaf width is the panel width less both
                    ' frame thicknesses, so a width of 36 with a frame of 1.5 gives 33.
                    RotationX = (panel.Width - (topDownDrawingInfo.FrameThickness * 2))
                    RotationY = panel.Thickness
                    XOffset = panel.StartX + panel.Width - topDownDrawingInfo.FrameThickness
                    YOffset = panelThickness
            End Select

            ' Panels with a negative StartX keep their frame rectangle but get no leaf.
            If panel.StartX >= 0 Then
                Dim DR As DorroTo.RenderControl.Primes.DrawRegion
                DR = New DorroTo.RenderControl.Primes.DrawRegion(PrimeFill.None)
                Dim panelSegments As SegmentList
                panelSegments = DrawRectangleSegments(0, 0, _
                                                      panel.Width - (topDownDrawingInfo.FrameThickness * 2), _
                                                       panel.Thickness)
                panelSegments = RotateSegmentList(RotationX, RotationY, _
                                                  rotationDegrees, panelSegments)
                panelSegments = MoveSegmentList(XOffset, YOffset, panelSegments)
                listOfSegmentLists.Add(panelSegments)

            End If
        Next

        ' Now Draw each list
        Dim sl As SegmentList
        For Each sl In listOfSegmentLists
            ' Frame lines add two segments to a panel's list, so framed panels skip the rectangle
            ' shortcut and are drawn one region per line.
            If sl.Count = 4 Then
                ' Checks to see if it has 4 segments. If so it’s a rectangle which we can shortcut to create
                ' the region a bit quicker.
                Dim Region As DorroTo.RenderControl.Primes.DrawRegion
                Region = New DorroTo.RenderControl.Primes.DrawRegion(PrimeFill.None)
                Region = CreateRectangleRegion(sl)
                elementContainer.AddPrime(Region)
            Else
                Dim sgm As ISegment
                For Each sgm In sl
                    ' Only line segments are drawn on this path; other segment types are skipped.
                    If sgm.SegmentType = SegmentTypes.Line Then

                        Dim ls As WeltaRia.LineSegment
                        ls = DirectCast(sgm, LineSegment)
                        Dim dl As DorroTo.RenderControl.Primes.DrawRegion
                        dl = New DorroTo.RenderControl.Primes.DrawRegion(PrimeFill.None)
                        dl.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY)
                        elementContainer.AddPrime(dl)
                    End If

                Next
            End If
        Next


        ' Add the element to the section and set the order.
        sourceCommon.oPC.AddLayer(elementContainer)

        'draw welcome matt
        If (IsLastCommon(sourceCommon)) Then
            ' This is reached only for the last common in the group, when every common's Top Down
            ' View layer already exists. The extents below therefore cover the whole section.
            Dim _XOffset As Single = 0
            Dim _YOffset As Single = 0


            Dim _windowList As New WindowList
            Dim _fixedWindows As OverallSizeProperties = Nothing
            Dim _sashes As OverallSizeProperties = Nothing
            For Each _common As MIREVELCommon In GetAllMWGCommons(sourceCommon)
                _windowList.AddRange(_common.Windows)
            Next
            _sashes = SharedLibrary.GetOAValues(_windowList)
            ' _fixedWindows is measured from the Top Down View layers of the whole section, and
            ' _sashes from the windows of every common.
            _fixedWindows = SharedLibrary.GetOAValues(GetAllLayersByName(sourceCommon, "Top Down View"))

            ' If either extent is missing, there is no mat and no section move.
            If Not _sashes Is Nothing AndAlso Not _fixedWindows Is Nothing Then
                If topDownDrawingInfo.ImageSetting.DrawIt Then

                    Dim _welcomMatt As New LayerContainer("Welcome Mat")
                    With topDownDrawingInfo.ImageSetting

                        _welcomMatt.DrawOrder = 0

                        Dim _segs As SegmentList = DrawRectangleSegments(0, 0, .Width, .Height)

                        'offset
                        _XOffset = _fixedWindows.StartPoint.X
                        ' Centres the mat on the _fixedWindows extent, then applies the configured
                        ' StartX. A start of 10, width of 80 and mat width of 30 give 35 before
                        ' StartX.
                        _XOffset += (_fixedWindows.Width / 2) - (.Width / 2)
                        _XOffset += .StartX
                        _YOffset = _sashes.StartPoint.Y
                        ' Places the mat so it ends a 4-unit gap before the sash start Y. With a
                        ' start Y of 0, a mat height of 24 and imperial units, YOffset is -28
                        ' before StartY.
                        _YOffset += (-.Height - (topDownScale * 4))
                        _YOffset += .StartY

                        _segs = MoveSegmentList(_XOffset, _YOffset, _segs)

                        Dim _region As New DrawRegion
                        For Each _sgm As ISegment In _segs
                            If _sgm.SegmentType = SegmentTypes.Line Then

                                Dim _seg As LineSegment = _sgm

                                _region.AddLine(_seg.StartX, _seg.StartY, _seg.EndX, _seg.EndY)
                            End If
                        Next


                        _region.SetImage("\\" & topDownDrawingInfo.ImageSetting.ImageName)

                        Dim _locationDecision As TopDownDrawingLocations = topDownDrawingInfo.DrawingLocation
                        ' Divider lines are drawn only when the view is placed at the Left and
                        ' DrawDividerSetting.DrawIt is set.
                        If _locationDecision = TopDownDrawingLocations.Left Then
                            With topDownDrawingInfo.DrawDividerSetting
                                If .DrawIt Then
                                    ' The divider pair sits 10 units past the _fixedWindows end,
                                    ' half the 20-unit shift applied to the section. The second
                                    ' line is 0.5 units further, and both span the sash Y extent.
                                    Dim _offsetFromLeftSide As Single = 20 * topDownScale / 2
                                    Dim _overhang As Single = 0.5 * (topDownScale)
                                    _welcomMatt.AddPrime(New DrawLine(_fixedWindows.EndPoint.X + _offsetFromLeftSide, _sashes.StartPoint.Y, _fixedWindows.EndPoint.X + _offsetFromLeftSide, _sashes.EndPoint.Y, .Thickness, .LineColor, LineStyleConstants.Solid))
                                    _welcomMatt.AddPrime(New DrawLine(_fixedWindows.EndPoint.X + _offsetFromLeftSide + _overhang, _sashes.StartPoint.Y, _fixedWindows.EndPoint.X + _offsetFromLeftSide + _overhang, _sashes.EndPoint.Y, .Thickness, .LineColor, LineStyleConstants.Solid))
                                End If
                            End With
                        End If

                        _welcomMatt.AddPrime(_region)

                    End With


                    sourceCommon.oPC.AddLayer(_welcomMatt)
                End If

                _XOffset = topDownDrawingInfo.XOffset
                _YOffset = topDownDrawingInfo.YOffset
                Select Case topDownDrawingInfo.DrawingLocation
                    Case TopDownDrawingLocations.Left
                        ' Left placement shifts the view 20 units past the _fixedWindows end and
                        ' centres it vertically on the sashes. A sash span of Y 0 to 80 adds 40.
                        _XOffset += 20 * (topDownScale)
                        _XOffset += _fixedWindows.EndPoint.X
                        _YOffset += _sashes.StartPoint.Y
                        _YOffset += (_sashes.EndPoint.Y - _sashes.StartPoint.Y) / 2
                    Case TopDownDrawingLocations.Top
                        ' Top placement lifts the view by the extents height plus the 4-unit gap.
                        ' Other locations use only the configured offsets.
                        _YOffset -= (_fixedWindows.Height + (topDownScale * 4))
                End Select

                ' This must follow adding the Welcome Mat layer, because the move gathers that
                ' layer too.
                TopDownMoveEntireSection(sourceCommon, _XOffset, _YOffset)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Creates the top down drawing panel settings.  
    ''' </summary>
    ''' <param name="sourceWindow">The window for which the top down drawing settings 
    ''' are being calculated.</param>
    ''' <param name="topDownDrawingInfo">The top down drawing settings.</param>
    ''' <remarks></remarks>
    Public Overridable Sub TopDownFillPanelInfo(ByVal sourceWindow As AWindow, _
                                                ByRef topDownDrawingInfo As TopDownDrawingSettings)

        ' Get the panels from the window.
        Dim panels As List(Of PanelDrawingSettings) = GetPanels(sourceWindow)

        ' Now loop through each panel and build the top down drawing panel settings.
        Dim panelNum As Integer
        ' panelNum is the position used to pick this panel's part of the Active / Inactive answer.
        ' Settings are appended to whatever PanelSettings already holds.
        For panelNum = 0 To panels.Count - 1
            ' Create the settings from the panel's drawing settings.
            Dim topDownPanelSetting As New TopDownDrawingPanelSettings(panels(panelNum))

            ' Determine the swing direction of the panel.
            TopDownGetSwingDirection(sourceWindow, topDownPanelSetting)

            ' Get the type
            TopDownGetPanelActiveInactive(sourceWindow, panelNum, topDownPanelSetting)

            ' Add the setting to the list.
            topDownDrawingInfo.PanelSettings.Add(topDownPanelSetting)
        Next panelNum

    End Sub

    ''' <summary>
    ''' Gets the swing direction of the panel.
    ''' </summary>
    ''' <param name="sourceWindow">The window that holds the panel.</param>
    ''' <param name="topDownPanelInfo">The panels' top down settings.</param>
    ''' <remarks></remarks>
    Public Overridable Sub TopDownGetSwingDirection(ByVal sourceWindow As AWindow, _
                                                    ByRef topDownPanelInfo As TopDownDrawingPanelSettings)

        Dim oQG As QuestionGroup
        Dim oUnittypeQuestion As Question

        ' Check the product type to see what direction it swings
        If sourceWindow.ProductType.ToString.Contains("Inswing") Then
            topDownPanelInfo.SwingDirection = SwingDirections.In
        ElseIf sourceWindow.ProductType.ToString.Contains("Outswing") Then
            topDownPanelInfo.SwingDirection = SwingDirections.Out
        Else
            ' See if there is an 'Unit Type' question which covers all types of swings
            ' except sliding.  Swing Type should exist.
            If Not sourceWindow Is Nothing Then
                oQG = sourceWindow.QuestionGroups.Item("Unit Type")
                If Not oQG Is Nothing Then
                    oUnittypeQuestion = oQG.Questions.Item("Swing Type")
                    If Not oUnittypeQuestion Is Nothing Then
                        If oUnittypeQuestion.CurrentAnswerBackendName <> String.Empty Then
                            If oUnittypeQuestion.CurrentAnswerBackendName.ToLower.Contains("outswing") Then
                                topDownPanelInfo.SwingDirection = SwingDirections.Out
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deterimines the valid product types for the top down drawing information.
    '''</summary>
    ''' <returns>A list of valid product types.</returns>
    ''' <remarks></remarks>
    Public Overridable Function TopDownValidProductTypes() As List(Of ProductTypes)

        ' Get all the valid products for doors and sidelites
        Dim validProducts As New List(Of ProductTypes)
        validProducts.AddRange(Me.GetValidProductTypesForDoorDetail)
        validProducts.AddRange(Me.GetValidProductTypesForSideliteDetail)

        Return validProducts

    End Function

    ''' <summary>
    ''' Gathers all the layers together in section for the top down drawing and 
    ''' moves the layers to the appropriate place on the section.
    ''' </summary>
    ''' <param name="sourceCommon">The top down common.</param>
    ''' <param name="xOffset">The X offset.</param>
    ''' <param name="yOffset">The Y offset.</param>
    ''' <remarks></remarks>
    Private Sub TopDownMoveEntireSection(ByVal sourceCommon As WeltaRia.MIREVELCommon, _
                                         ByVal xOffset As Single, _
                                         ByVal yOffset As Single)

        ' Declare varibles.
        Dim combinedTopDownLayer As New LayerContainer
        Dim welcomeMat As New LayerContainer
        Dim combinedRegion As DrawRegion = Nothing

        For Each common As MIREVELCommon In GetAllMWGCommons(sourceCommon)
            Dim indexList As New List(Of Integer)

            ' Loop through the layers, fixed window first and then operable window
            Dim layerIndex As Integer = 0
            For Each layer As LayerContainer In common.oPC.oLayers
                ' make sure only top down view & welcome matt laye is populated 
                Select Case layer.sLayerName
                    Case "Top Down View", "Welcome Mat"
                        ' Setup a couple varibles that would be used for this particular layer.
                        Select Case layer.sLayerName
                            Case "Top Down View"
                                ' Name and DrawOrder end up as those of the last matching layer
                                ' seen across all commons.
                                combinedTopDownLayer.DrawOrder = layer.DrawOrder
                                combinedTopDownLayer.sLayerName = layer.sLayerName
                            Case "Welcome Mat"
                                welcomeMat.DrawOrder = layer.DrawOrder
                                welcomeMat.sLayerName = layer.sLayerName
                        End Select

                        ' Loop through each prime.
                        For Each Prime As Object In layer.oPrimes
                            ' Primes are matched on the exact runtime type name. A subclass of
                            ' DrawRegion or DrawLine therefore falls through and is not copied
                            ' into the combined layer.
                            Select Case Prime.GetType.ToString
                                Case "DorroTo.RenderControl.Primes.DrawRegion"

                                    Dim sourceRegion As Controls.RenderControl.Primes.DrawRegion = TryCast(Prime, Controls.RenderControl.Primes.DrawRegion)
                                    If Not sourceRegion Is Nothing Then
                                        ' First create the varible to hold the combine region.
                                        combinedRegion = New Controls.RenderControl.Primes.DrawRegion

                                        ' Go through each region item and add it to the new region making sure to add the offsets.
                                        For Each regionItem As Controls.RenderControl.Primes.DrawRegion.RegionItem In sourceRegion.RegionItems
                                            Select Case regionItem.Type
                                                Case Controls.RenderControl.Primes.DrawRegion.RegionType.Line
                                                    Dim nextLine As DorroTo.RenderControl.Primes.DrawRegion.RegionLine = TryCast(regionItem.Item, DorroTo.RenderControl.Primes.DrawRegion.RegionLine)
                                                    If Not nextLine Is Nothing Then
                                                        combinedRegion.AddLine(nextLine.X1 + xOffset, nextLine.Y1 + yOffset, nextLine.X2 + xOffset, nextLine.Y2 + yOffset)
                                                    End If
                                                Case Controls.RenderControl.Primes.DrawRegion.RegionType.Image
                                                    Dim ImageRegion As DorroTo.RenderControl.Primes.DrawRegion.RegionImage = TryCast(regionItem.Item, DorroTo.RenderControl.Primes.DrawRegion.RegionImage)
                                                    If Not ImageRegion Is Nothing Then
                                                        combinedRegion.SetImage(ImageRegion.Filename)
                                                    End If
                                            End Select
                                        Next

                                        ' Saw the combined region to the combined layer
                                        Select Case layer.sLayerName
                                            Case "Top Down View"
                                                combinedTopDownLayer.AddPrime(combinedRegion)
                                            Case "Welcome Mat"
                                                welcomeMat.AddPrime(combinedRegion)
                                        End Select
                                    End If
                                Case "DorroTo.RenderControl.Primes.DrawLine"
                                    Dim l As Controls.RenderControl.Primes.DrawLine = TryCast(Prime, Controls.RenderControl.Primes.DrawLine)
                                    If Not l Is Nothing Then
                                        Dim layerCont As LayerContainer = Nothing
                                        Select Case layer.sLayerName
                                            Case "Top Down View"
                                                layerCont = combinedTopDownLayer
                                            Case "Welcome Mat"
                                                layerCont = welcomeMat
                                        End Select
                                        If Not layerCont Is Nothing Then
                                            ' DrawLine primes, such as the welcome mat dividers,
                                            ' are copied at their existing coordinates. Only
                                            ' region lines receive xOffset and yOffset.
                                            layerCont.AddPrime(New Controls.RenderControl.Primes.DrawLine(l.X1, l.Y1, l.X2, l.Y2, l.LineWidth, l.LineColor, l.LineStyle))
                                        End If
                                    End If
                            End Select
                        Next

                        ' Add the layer to the list that are going to be removed.
                        indexList.Add(layerIndex)
                End Select
                layerIndex += 1
            Next

            ' Go through the list and remove the layers that were combined.
            Dim indexCounter As Integer = 0
            For Each layerIndex In indexList
                ' Each earlier removal shifts later layers down by one, so the number of removals
                ' so far is subtracted.
                common.oPC.oLayers.RemoveAt(layerIndex - indexCounter)
                indexCounter += 1
            Next
        Next

        ' Now add the combined layer to the first window in the section.
        sourceCommon.oPC.AddLayer(combinedTopDownLayer)
        ' The combined Top Down View layer is always added to sourceCommon, but the Welcome Mat
        ' layer only if it received primes.
        If welcomeMat.oPrimes.Count > 0 Then
            sourceCommon.oPC.AddLayer(welcomeMat)
        End If

    End Sub

    ''' <summary>
    ''' Determines whether the panel is an active or a secondary panel.
    ''' </summary>
    ''' <param name="sourceWindow">The window that holds the panel.</param>
    ''' <param name="panelIndex">The index of the panel.</param>
    ''' <param name="panelInfo">The panels' top down settings.</param>
    ''' <remarks></remarks>
    Public Overridable Sub TopDownGetPanelActiveInactive(ByVal sourceWindow As AWindow, ByVal panelIndex As Integer, ByRef panelInfo As TopDownDrawingPanelSettings)
        Dim oSubunit As AWindow
        Dim oQG As QuestionGroup
        Dim oActiveInactive As Question

        ' See if there is an '' question which covers all types of active/inactive arrangement
        oQG = Nothing
        oActiveInactive = Nothing

        ' A negative index leaves Type as it was.
        If panelIndex < 0 Then
            Return
        End If

        ' Find the window holding the questions
        oSubunit = sourceWindow
        Do While oSubunit.SubUnitType <> SubUnitTypes.NotSpecified OrElse oSubunit Is Nothing
            oSubunit = oSubunit.ParentWindow
        Loop

        If Not oSubunit Is Nothing Then
            oQG = oSubunit.QuestionGroups.Item("Unit Type")
            If Not oQG Is Nothing Then
                oActiveInactive = oQG.Questions.Item("Active / Inactive Panel Design")
                If Not oActiveInactive Is Nothing Then
                    ' The answer holds one part per panel in order, split on "/". For
                    ' "Active/Inactive", panel 1 becomes Secondary and panel 0 is left alone.
                    Dim panelDesigns() As String = oActiveInactive.CurrentAnswerBackendName.Split("/")
                    ' Panels beyond the number of parts keep their existing Type.
                    If panelDesigns.Length > panelIndex Then
                        ' A part containing secondary, inactive or passive, in any case, marks the
                        ' panel Secondary. This method never sets any other type.
                        Select Case panelDesigns(panelIndex).ToLower.Contains("secondary")
                            Case True
                                panelInfo.Type = PanelTypes.Secondary
                            Case False
                                Select Case panelDesigns(panelIndex).ToLower.Contains("inactive")
                                    Case True
                                        panelInfo.Type = PanelTypes.Secondary
                                    Case False
                                        Select Case panelDesigns(panelIndex).ToLower.Contains("passive")
                                            Case True
                                                panelInfo.Type = PanelTypes.Secondary
                                        End Select
                                End Select
                        End Select
                    End If
                End If
            End If
        End If
        Return
    End Sub

#End Region


#Region "Bore Hole Methods"

    ''' <summary>
    ''' Object that performs the heavy lifting for the bore hole function
    ''' user interface builders should drive this function down to allow for
    ''' automatic creation of the drawing overrides
    ''' </summary>
    ''' <param name="sourceWindow"></param>
    ''' <remarks></remarks>
    Public Overridable Sub BoreHoleDrawSection(ByVal sourceWindow As AWindow)
        ' Panel settings must be filled before hole settings, because holes are attached to each
        ' entry in PanelSettings.
        Dim drawingProps As New BoreHoleDrawingProperties

        'Validity Checks
        If Not Me.BoreHoleGetValidProductTypes.Contains(sourceWindow.ProductType) Then
            ' Products outside the door and sidelite lists get no bore holes.
            Exit Sub
        End If

        'Override drawing parameters
        drawingProps.LayerName = "Bore Holes"

        'First fill Panel Settings
        Me.BoreHoleFillPanelSettings(sourceWindow, drawingProps)

        'Next fill Hole Settings
        Me.BoreHoleFillHoleSettings(sourceWindow, drawingProps)

        'Finally Draw the Bore Holes
        BoreHoleDrawIt(sourceWindow, drawingProps)

    End Sub
    ''' <summary>
    ''' Fills the Panel Settings - Called by BoreHoleDrawSection
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="oBoreHoleProps"></param>
    ''' <remarks></remarks>
    Public Overridable Sub BoreHoleFillPanelSettings(ByVal SourceWindow As Window, ByRef oBoreHoleProps As BoreHoleDrawingProperties)
        If SourceWindow Is Nothing OrElse oBoreHoleProps Is Nothing Then Exit Sub

        Dim panels As List(Of PanelDrawingSettings)
        Dim boreHolePanel As List(Of BoreHolePanelSettings) = oBoreHoleProps.PanelSettings

        'Just fill with the drawing settings right now
        panels = GetPanels(SourceWindow)
        If panels Is Nothing Then Exit Sub

        For Each pnl As PanelDrawingSettings In panels
            ' Appends one entry per panel. A missing panel list leaves PanelSettings unchanged.
            boreHolePanel.Add(New BoreHolePanelSettings(pnl))
        Next

    End Sub

    ''' <summary>
    ''' Fills the Hole Settings - Called by BoreHoleDrawSection
    ''' </summary>
    ''' <param name="sourceWindow"></param>
    ''' <param name="boreHoleProps"></param>
    ''' <remarks></remarks>
    Public Overridable Sub BoreHoleFillHoleSettings(ByVal sourceWindow As AWindow, ByRef boreHoleProps As BoreHoleDrawingProperties)
        If sourceWindow Is Nothing Then Exit Sub

        Dim LocksetBackset As Single
        Dim DeadBoltBackset As Single
        Dim LocksetDiameter As Single
        Dim DeadBoltDiameter As Single
        Dim LSHeight As Single
        Dim DBHeight As Single

        ' Every question group is scanned, so a backend name found in more than one group takes
        ' the last value. Unanswered values stay 0.
        For Each qg As QuestionGroup In sourceWindow.QuestionGroups
            For Each ques As Question In qg.Questions
                Select Case ques.BackendName
                    Case "Lockset Backset"
                        LocksetBackset = ques.CurrentFloatValue
                    Case "Lockset Height"
                        LSHeight = ques.CurrentFloatValue
                    Case "Lockset Diameter"
                        LocksetDiameter = ques.CurrentFloatValue
                    Case "Deadbolt Backset"
                        DeadBoltBackset = ques.CurrentFloatValue
                    Case "Deadbolt Height"
                        DBHeight = ques.CurrentFloatValue
                    Case "Deadbolt Diameter"
                        DeadBoltDiameter = ques.CurrentFloatValue
                End Select
            Next
        Next

        Dim bh As BoreHole
        Dim bPass As Boolean
        ' The same answers apply to every panel of the window, so each panel can get both a
        ' lockset and a deadbolt hole.
        For Each panel As BoreHolePanelSettings In boreHoleProps.PanelSettings
            'Lockset Hole
            bh = New BoreHole
            bPass = True

            ' Backset is measured from the edge opposite the hinge. For a left hinge with StartX
            ' 0, Width 36 and backset 2.375, the centre is at 33.625. A right hinge puts it at
            ' StartX plus the backset.
            If LocksetBackset > 0 Then
                Select Case panel.HingeSide
                    Case HingeSides.Left
                        bh.LeftSideToCenterDistance = panel.StartX + panel.Width - LocksetBackset
                    Case HingeSides.Right
                        bh.LeftSideToCenterDistance = panel.StartX + LocksetBackset
                    Case HingeSides.NotSet
                        bPass = False
                End Select
            Else
                bPass = False
            End If

            ' A hole is kept only with a positive backset, a set hinge side and a positive height.
            ' The diameter alone never drops it.
            If bPass = True AndAlso LSHeight > 0 Then
                bh.SillToCenterDistance = LSHeight
            Else
                bPass = False
            End If
            If LocksetDiameter > 0 Then
                bh.BoreDiameter = LocksetDiameter
            Else
                ' A zero or negative diameter answer falls back to 2.125.
                bh.BoreDiameter = 2.125
            End If
            If bPass = True Then
                panel.BoreHoles.Add(bh)
            End If

            'Deadbolt Hole
            bh = New BoreHole
            bPass = True

            If DeadBoltBackset > 0 Then
                Select Case panel.HingeSide
                    Case HingeSides.Left
                        bh.LeftSideToCenterDistance = panel.StartX + panel.Width - DeadBoltBackset
                    Case HingeSides.Right
                        bh.LeftSideToCenterDistance = panel.StartX + DeadBoltBackset
                    Case Else
                        bPass = False
                End Select
            Else
                bPass = False
            End If

            If bPass = True AndAlso DBHeight > 0 Then
                bh.SillToCenterDistance = DBHeight
            Else
                bPass = False
            End If
            If DeadBoltDiameter > 0 Then
                bh.BoreDiameter = DeadBoltDiameter
            Else
                bh.BoreDiameter = 2.125
            End If
            If bPass = True Then
                panel.BoreHoles.Add(bh)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the bore holes drive down from BoreHoleDrawSection after all data is gathered
    ''' </summary>
    ''' <param name="sourceWindow"></param>
    ''' <param name="boreHoleProps"></param>
    ''' <remarks></remarks>
    Private Sub BoreHoleDrawIt(ByVal sourceWindow As AWindow, ByRef boreHoleProps As BoreHoleDrawingProperties)
        Dim oPC As PrimeContainer
        oPC = sourceWindow.oPC

        Dim boreHoleLayer As New LayerContainer

        boreHoleLayer.sLayerName = boreHoleProps.LayerName

        For Each panel As BoreHolePanelSettings In boreHoleProps.PanelSettings
            ' A panel draws holes only when DrawBoreHoles is set and at least one hole passed the
            ' checks.
            If panel.BoreHoles.Count > 0 AndAlso panel.DrawBoreHoles Then
                For Each bh As BoreHole In panel.BoreHoles
                    Dim boreHoleRegion As New DrawRegion
                    boreHoleRegion.Fill = bh.FillColor
                    boreHoleRegion.LineColor = bh.LineColor

                    ' Each hole is a full circle from 0 to 2π, centred at the backset and sill
                    ' height, with a radius of half the diameter. A diameter of 2.125 gives
                    ' 1.0625.
                    boreHoleRegion.AddArc(bh.LeftSideToCenterDistance, _
                                      bh.SillToCenterDistance, _
                                      bh.BoreDiameter / 2, _
                                      0, _
                                      (Math.PI * 2))
                    boreHoleLayer.AddPrime(boreHoleRegion)
                Next
            End If
        Next

        ' The layer is added and ordered only when it holds primes, so a window without holes gets
        ' no Bore Holes layer.
        If boreHoleLayer.oPrimes.Count > 0 Then
            oPC.AddLayer(boreHoleLayer)
            SetDrawingLayerOrder(boreHoleLayer, sourceWindow)
        End If
    End Sub

    ''' <summary>
    ''' Gets valid product types that can Draw Bore Holes
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function BoreHoleGetValidProductTypes() As List(Of ProductTypes)
        Dim products As New List(Of ProductTypes)
        products.AddRange(Me.GetValidProductTypesForDoorDetail)
        products.AddRange(Me.GetValidProductTypesForSideliteDetail)

        Return products
    End Function

    ''' <summary>
    ''' Draws a MullionLockStile Section for a multi panel product
    ''' </summary>
    ''' <param name="oCommon"></param>
    ''' <remarks></remarks>
    Private Sub DrawMultiPanelTopDownSection(ByVal oCommon As MIREVELCommon)
        Dim multiPanelTopDownSettings As New TopDownDrawingMultiPanelSettings()
        GetTopDownDrawingInfo(oCommon, multiPanelTopDownSettings)

        ' Multi-panel drawing is skipped when no panels were found.
        If multiPanelTopDownSettings.PanelCount > 0 Then
            DrawMultiPanelTopDown(oCommon, multiPanelTopDownSettings)
        End If
    End Sub

#End Region


#End Region

End Class
