' Builds drawing content for window products. DrawDetailDrawing fills a window's PC with layers
' from a drawing section's model or image. FilterAvailableDrawings and
' FilterAvailableDrawingsForWindowGroup merge, sort, number and prune the section list. GetPanels,
' GetPanelCount and GetPanelOperation turn a window and its subunits into per-panel settings,
' reading the operation from the "Operation / Venting" answer. The remaining helpers supply
' product-type lists, collect layers across the commons of a window group's mulled groups, and
' gather top-down settings before drawing them.
Imports DorroTo.RenderControl.Primes
Imports System.Drawing
Imports WeltaRia
Imports DorroTo.RenderControl.PPrimes
Imports System.Math
Imports ZALDETIA.SharedLibrary.DrawingHelpers
Imports DorroTo.RenderControl

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Draws only when SourceWindow is the first entry in the section's Windows list, so a section
    ''' shared by several windows is drawn once. The model is drawn first; if the section also has
    ''' an image, the second ClearPrimes discards the model layers and only the image remains.
    ''' </summary>
    Public Overridable Sub DrawDetailDrawing(ByVal SourceWindow As AWindow, _
                                                    ByVal SourceDrawing As DrawingSection)

        ' A Nothing or empty Windows list means no window owns the section, so nothing is drawn.
        If SourceDrawing.Windows IsNot Nothing AndAlso SourceDrawing.Windows.Count > 0 AndAlso _
            DirectCast(SourceDrawing.Windows(0), AWindow).Equals(SourceWindow) Then
            If SourceDrawing.TELDATORModel IsNot Nothing Then
                Dim TELDATORModel As AEDMLElement = DirectCast(SourceDrawing.TELDATORModel, AEDMLElement)
                ' Clearing first keeps a repeated call from stacking a second copy of the layers
                ' on top of the old ones.
                SourceWindow.GetPC(SourceDrawing).ClearPrimes()
                ' Recalculate runs before DrawMeLayers so the layers come from the recalculated
                ' model.
                TELDATORModel.Recalculate()
                For Each Layer As Object In TELDATORModel.DrawMeLayers()
                    SourceWindow.GetPC(SourceDrawing).AddLayer(Layer)
                Next
            End If
            If SourceDrawing.Image IsNot Nothing Then
                SourceWindow.GetPC(SourceDrawing).ClearPrimes()
                SourceWindow.GetPC(SourceDrawing).AddLayer(SourceDrawing.Image)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges sections that show the same thing into one section that carries all their windows. It
    ''' then sorts each section's windows, builds their display string, and numbers any unnumbered
    ''' sections.
    ''' </summary>
    Public Overridable Sub FilterAvailableDrawings(ByVal SourceDrawings As DrawingSectionList)


        'combines all views of the same drawing type (UN indicators)
        '------------------------------------------------------------


        Dim BaseNameIndex As New Generic.Dictionary(Of String, DrawingSection)

        ' Walking backward means Remove only shifts items that have already been visited. The
        ' section with the highest index becomes the keeper. For example, if sections 0, 1 and 2
        ' share a key, section 2 is kept and receives the windows of 1 and then 0.
        For Idx As Integer = SourceDrawings.Count - 1 To 0 Step -1 '.NET indexing is zero based so be carefull 
            Dim SourceDrawing As DrawingSection = SourceDrawings(Idx)

            If SourceDrawing.TELDATORModel IsNot Nothing Then
                Dim TELDATORElement As AEDMLElement = DirectCast(SourceDrawing.TELDATORModel, AEDMLElement)
                ' The key is the display name joined to the model's indicator, so "Head" with
                ' indicator "A" gives "HeadA". Model sections and image sections share one
                ' dictionary.
                If BaseNameIndex.ContainsKey(SourceDrawing.DisplayName & TELDATORElement.Indicator) Then
                    'combine
                    BaseNameIndex(SourceDrawing.DisplayName & TELDATORElement.Indicator).Windows.AddRange( _
                        SourceDrawing.Windows)
                    ' Remove takes the object, not the index. Because it is at or past the current
                    ' position, the next, lower index is unaffected.
                    SourceDrawings.Remove(SourceDrawing)
                Else
                    BaseNameIndex.Add(SourceDrawing.DisplayName & TELDATORElement.Indicator, SourceDrawing)
                End If
            End If
            ' Image sections use DisplayName joined to ImageName as their key, merged the same way
            ' as model sections.
            If SourceDrawing.Image IsNot Nothing Then
                If BaseNameIndex.ContainsKey(SourceDrawing.DisplayName & SourceDrawing.ImageName) Then
                    'combine
                    BaseNameIndex(SourceDrawing.DisplayName & SourceDrawing.ImageName).Windows.AddRange( _
                        SourceDrawing.Windows)
                    SourceDrawings.Remove(SourceDrawing)
                Else
                    BaseNameIndex.Add(SourceDrawing.DisplayName & SourceDrawing.ImageName, SourceDrawing)
                End If
            End If
        Next


        ' Only sections with content and at least one window get a display string. The Count > 0
        ' check keeps the Substring below from running on an empty string.
        For Each SourceDrawing As DrawingSection In SourceDrawings
            If (SourceDrawing.TELDATORModel IsNot Nothing Or SourceDrawing.Image IsNot Nothing) AndAlso _
                SourceDrawing.Windows IsNot Nothing AndAlso SourceDrawing.Windows.Count > 0 Then
                Dim WindowDisplayString As String = String.Empty
                ' The windows are copied, sorted with IMulledStartYXComparer and written back, so
                ' Windows itself is in sorted order. This decides which window DrawDetailDrawing
                ' treats as Windows(0).
                Dim MulledWindows As New ArrayList(SourceDrawing.Windows)
                MulledWindows.Sort(New IMulledStartYXComparer)
                SourceDrawing.Windows.Clear()
                SourceDrawing.Windows.AddRange(MulledWindows.ToArray)
                
                For Each WindowObject As AWindow In MulledWindows
                    WindowDisplayString &= WindowObject.VisualIndicator & ", "
                Next
                ' Drops the trailing ", ", so indicators "A" and "B" give "A, B, " and end as "A,
                ' B".
                SourceDrawing.WindowDisplayString = WindowDisplayString.Substring(0, WindowDisplayString.Length - 2)
            End If
        Next

        'speed the drawing number checks when inserting detail drawings.
        For Idx As Integer = 0 To SourceDrawings.Count - 1
            ' Zero marks an unnumbered section. Such a section gets 10000 plus its final index, so
            ' the section at index 2 becomes 10002.
            If SourceDrawings(Idx).DrawMeNumber = 0 Then
                SourceDrawings(Idx).DrawMeNumber = Idx + 10000
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keeps a 3D detail drawing only when the number of sections sharing its DetailsDrawingsID
    ''' equals the total window count of the group. It then resolves the PrimaryOnLineItem flags.
    ''' </summary>
    Public Overridable Sub FilterAvailableDrawingsForWindowGroup(ByVal SourceDrawings As DrawingSectionList, _
            ByVal WindowGroup As AWindowGroup)
        Dim Idx As Integer
        Dim WindowCount As Integer = 0
        ' Counts windows across every window set, so two sets of 2 and 1 windows give 3.
        For Each WindowSet As AWindowset In WindowGroup.WindowSets
            WindowCount += WindowSet.Windows.Count
        Next
        Idx = 0
        While Idx < SourceDrawings.Count
            If SourceDrawings.Item(Idx).Is3D Then
                Dim SameDetailDrawingCount As Integer = 1
                ' The inner scan runs backward over indexes above Idx. RemoveAt therefore never
                ' shifts an index still to be checked, nor Idx itself. Only the first section of
                ' each ID survives, holding the count.
                For Idx2 As Integer = (SourceDrawings.Count - 1) To Idx + 1 Step -1
                    If SourceDrawings(Idx2).Is3D AndAlso _
                            SourceDrawings.Item(Idx2).DetailsDrawingsID = SourceDrawings.Item(Idx).DetailsDrawingsID Then
                        SameDetailDrawingCount += 1
                        SourceDrawings.RemoveAt(Idx2)
                    End If
                Next
                ' With 3 windows and three sections of the same ID, the count is 3 and the first
                ' is kept. With only two such sections, the duplicate is already gone and the
                ' first is dropped too.
                If SameDetailDrawingCount <> WindowCount Then
                    'then you don't have the same number of detailed drawings in the window group as the 
                    'window count
                    SourceDrawings.RemoveAt(Idx)
                    ' Undoes the Idx += 1 below, so the item that moved into this slot is examined
                    ' next.
                    Idx -= 1
                End If
            End If
            Idx += 1
        End While
        Dim LastSourceDrawing As DrawingSection = Nothing
        Dim ParentIsPrimary As Boolean = False
        ' LastSourceDrawing ends as the last section whose DrawMeNumber is 0. Among numbered
        ' sections, only the first with PrimaryOnLineItem keeps it; every later one is cleared.
        For Each SourceDrawing As DrawingSection In SourceDrawings
            If SourceDrawing.DrawMeNumber = 0 Then
                LastSourceDrawing = SourceDrawing
            Else
                If SourceDrawing.PrimaryOnLineItem Then
                    If ParentIsPrimary = True Then
                        'this is only possible for the parent case. if a parent is already set to true, then
                        'don't use this drawing
                        SourceDrawing.PrimaryOnLineItem = False
                    Else 'PrimaryOnLineItem = True So This Drawing Would Be The Primary
                        'no parent yet found so this drawing becomes the parent
                        ParentIsPrimary = True
                    End If
                End If
            End If
        Next
        ' If a numbered section stayed primary, the last unnumbered section gives up its primary
        ' flag.
        If ParentIsPrimary = True AndAlso LastSourceDrawing IsNot Nothing Then
            'if a case is primary then all of the normal parent detail drawings need to be
            'OFF
            LastSourceDrawing.PrimaryOnLineItem = False
        End If
    End Sub

    'called by the dll by string name.
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetParametricNameConditionParam) As Boolean
        Return False 'FALSE means that no custom function was called to get the parametric name value
    End Function
    ''' <summary>
    ''' The CustomCondition overloads differ only by parameter type. Each base version reports that
    ''' nothing was handled, so a derived class overrides just the ones it supports.
    ''' </summary>
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetParametersConditionParam) As Boolean
        Return False 'FALSE means that no custom function was called to get the primary text value
    End Function
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetDetailDrawingsConditionParam) As Boolean
        Return False 'FALSE means that no custom function was called to get the primary text value
    End Function
    Protected Overridable Function CustomValue(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetParametricNameValueParam) As String
        Return String.Empty
    End Function
    ''' <summary>
    ''' Visual Basic cannot overload on return type alone. The String result for
    ''' CustomGetParametersValueParam therefore uses a separate name from the Single version below.
    ''' </summary>
    Protected Overridable Function CustomValueString(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetParametersValueParam) As String
        Return String.Empty
    End Function
    Protected Overridable Function CustomValue(ByVal FunctionName As String, _
                                            ByVal Params As CustomGetParametersValueParam) As Single
        Return 0.0F
    End Function

    ''' <summary>
    ''' Only line segments add to the region, in list order. Other segment types are skipped, and an
    ''' empty list returns an empty region.
    ''' </summary>
    Private Function CreateRectangleRegion(ByVal rectangleSegList As SegmentList) As DrawRegion
        Dim drawRect As New DrawRegion
        For Each line As ISegment In rectangleSegList
            If line.SegmentType = SegmentTypes.Line Then
                Dim lineSeg As LineSegment = CType(line, LineSegment)
                drawRect.AddLine(lineSeg.StartX, lineSeg.StartY, lineSeg.EndX, lineSeg.EndY)
            End If
        Next
        Return drawRect
    End Function

    'Custom Panel
    Private Function GetPanels(ByVal sourceWindow As AWindow) As List(Of PanelDrawingSettings)
        ' Recursive: settings for this window come first, then those of each subunit depth-first,
        ' so the result follows the subunit tree.
        Dim retVal As New List(Of PanelDrawingSettings)
        Dim idx As Integer

        ' A panel subunit gives one setting. Its operation is read from the nearest ancestor whose
        ' SubUnitType is NotSpecified.
        Select Case sourceWindow.SubUnitType
            Case SubUnitTypes.Panel, SubUnitTypes.MovablePanel
                Dim panel As New PanelDrawingSettings(sourceWindow)
                Dim moveOperator As AWindow = sourceWindow
                While moveOperator.SubUnitType <> SubUnitTypes.NotSpecified OrElse moveOperator Is Nothing
                    moveOperator = moveOperator.ParentWindow
                End While
                'get the position
                Dim parentWindow As AWindow = sourceWindow.ParentWindow
                ' idx is the panel's position among the parent's SubUnits and picks which
                ' dash-separated answer token applies. A panel that is the second subunit gets idx
                ' 1. It stays 0 when there is no parent.
                idx = 0
                If parentWindow IsNot Nothing Then
                    For idx = 0 To parentWindow.SubUnits.Count - 1
                        If CType(parentWindow.SubUnits(idx), AWindow) Is sourceWindow Then Exit For
                        If idx = parentWindow.SubUnits.Count - 1 Then idx = -1
                    Next
                End If
                GetPanelOperation(moveOperator, idx, panel)
                retVal.Add(panel)
            Case SubUnitTypes.NotSpecified
                ' A plain window with no panel subunits anywhere below it is split into
                ' GetPanelCount equal panels.
                If GetSlabOrPanelSuCount(sourceWindow) <= 0 Then 'if 0 then no movable panels
                    Dim startX As Single = sourceWindow.StartX 'hack to "push" x position out
                    For idx = 0 To GetPanelCount(sourceWindow) - 1
                        Dim panel As New PanelDrawingSettings(sourceWindow, idx, GetPanelCount(sourceWindow))
                        ' Panels are laid side by side. Each starts where the last ended, so for a
                        ' window at StartX 0 whose panels each get Width 30, they start at 0 and
                        ' then 30.
                        panel.StartX = startX
                        startX += panel.Width 'hack to "push" x position out
                        GetPanelOperation(sourceWindow, idx, panel)
                        retVal.Add(panel)
                    Next
                End If
        End Select

        ' Subunits are visited whatever this window's type, so nested panels are still found.
        For Each Window As AWindow In sourceWindow.SubUnits
            retVal.AddRange(GetPanels(Window))
        Next
        Return retVal
    End Function
    ''' <summary>
    ''' Counts this window and all its descendants whose type is Panel or MovablePanel. A window
    ''' with two panel subunits returns 2, and GetPanels then treats it as already divided.
    ''' </summary>
    Private Function GetSlabOrPanelSuCount(ByVal sourceWindow As AWindow) As Integer
        Dim ttl As Integer = 0
        Select Case sourceWindow.SubUnitType
            Case SubUnitTypes.Panel, SubUnitTypes.MovablePanel
                ttl += 1
        End Select
        For Each Window As AWindow In sourceWindow.SubUnits
            ttl += GetSlabOrPanelSuCount(Window)
        Next
        Return ttl
    End Function

    ''' <summary>
    ''' Reads the enum name of ProductType, testing Double, Triple and Quad in that order.
    ''' ProGuardOutswingDoubleSaddle_FlatMullion returns 2,
    ''' ProGuardClosureTripleSaddle_FrontFlatMullion returns 3, and any name without these words
    ''' returns 1.
    ''' </summary>
    Public Overridable Function GetPanelCount(ByVal sourceWindow As AWindow) As Integer
        Select Case True
            Case sourceWindow.ProductType.ToString.Contains("Double") : Return 2
            Case sourceWindow.ProductType.ToString.Contains("Triple") : Return 3
            Case sourceWindow.ProductType.ToString.Contains("Quad") : Return 4
            Case Else : Return 1
        End Select
    End Function
    Public Overridable Sub GetPanelOperation(ByVal sourceWindow As AWindow, _
                                        ByVal panelIndex As Integer, _
                                        ByRef panelInfo As PanelDrawingSettings)
        ' A negative index means the panel's position is unknown, so panelInfo is left as
        ' constructed.
        If panelIndex < 0 Then Exit Sub
        Dim runner As AWindow = sourceWindow

        While runner.SubUnitType <> SubUnitTypes.NotSpecified OrElse runner Is Nothing
            runner = runner.ParentWindow
        End While

        ' Any missing group, question or answer leaves panelInfo unchanged.
        If runner IsNot Nothing Then
            'Fix for closet doors
            Dim qGrp As QuestionGroup = runner.QuestionGroups("Unit Type")
            If qGrp IsNot Nothing Then
                Dim quest As Question = qGrp.Questions("Operation / Venting")
                If quest IsNot Nothing AndAlso quest.CurrentAnswerBackendName IsNot Nothing Then
                    Dim runningstring As String = quest.CurrentAnswerBackendName
                    ' The answer holds one token per panel joined by "-". For "XL-O-XR", panel 2
                    ' reads "XR" and becomes operating with a right hinge.
                    Dim singleAns() As String = runningstring.Split(New Char() {CChar("-")})
                    ' An answer with fewer tokens than panelIndex + 1, or a token not listed
                    ' below, leaves the panel's settings unchanged.
                    If singleAns.Length > panelIndex Then
                        Select Case singleAns(panelIndex)
                            Case "O", "Fixed"
                                'fixed panel
                                panelInfo.Operating = False
                            Case "XL", "Left"
                                panelInfo.Operating = True
                                panelInfo.HingeSide = HingeSides.Left
                            Case "XR", "Right"
                                panelInfo.Operating = True
                                panelInfo.HingeSide = HingeSides.Right
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

#Region "Begin CSDS Method Section. Add new CSDS in alphabetical order (A44...)"

#End Region

#Region " Drawing CSDS Methods used by more than one CSDS"

    'private "availability" method used by more than one drawing method.
    Private Function GetValidProductTypesForDoorDetail() As List(Of WeltaRia.ProductTypes)
        ' A fresh list is built on every call, so a caller that changes its copy affects no other
        ' caller.
        Dim retVal As New List(Of ProductTypes)
        retVal.Add(ProductTypes.ProGuardClosure)
        retVal.Add(ProductTypes.ProGuardOutswing)
        retVal.Add(ProductTypes.ProGuardInswing)
        retVal.Add(ProductTypes.ProGuardFrenchSwing)
        retVal.Add(ProductTypes.ProGuardSlidingDoor)
        retVal.Add(ProductTypes.ProGuardPatio)
        retVal.Add(ProductTypes.ProGuardClosureDoubleSaddle_VerticalMullion)
        retVal.Add(ProductTypes.ProGuardClosureDoubleSaddle_FlatMullion)
        retVal.Add(ProductTypes.ProGuardOutswingDoubleSaddle_VerticalMullion)
        retVal.Add(ProductTypes.ProGuardOutswingDoubleSaddle_FlatMullion)
        retVal.Add(ProductTypes.ProGuardClosureTripleSaddle_FrontVerticalMullion)
        retVal.Add(ProductTypes.ProGuardClosureTripleSaddle_FrontFlatMullion)
        retVal.Add(ProductTypes.ProGuardOutswingTripleSaddle_FlatMullion)
        retVal.Add(ProductTypes.ProGuardOutswingTripleSaddle_VerticalMullion)
        retVal.Add(ProductTypes.ProGuardSuperSlider)
        retVal.Add(ProductTypes.ProGuardSuperSliderDoubleSaddle)
        retVal.Add(ProductTypes.ProGuardOutswingSashClosure)
        retVal.Add(ProductTypes.ProGuardOutswingSashClosureDouble_VerticalMullion)
        retVal.Add(ProductTypes.ProGuardOutswingSashClosureDouble_FlatMullion)
        retVal.Add(ProductTypes.ProGuardOutswingSashInswing)
        retVal.Add(ProductTypes.ProGuardOutswingSashInswingDouble_VerticalMullion)
        retVal.Add(ProductTypes.ProGuardOutswingSashInswingDouble_FlatMullion)
        retVal.Add(ProductTypes.ProGuardFoldingPatioDoor)
        retVal.Add(ProductTypes.ProGuardSashSlider)
        retVal.Add(ProductTypes.ProGuardSashSliderDoubleSaddle)
        retVal.Add(ProductTypes.ProGuardSashSwingDoor)
        retVal.Add(ProductTypes.ProGuardSashSwingDoorDoubleSaddle)
        retVal.Add(ProductTypes.ProGuardFixedPanelDoor)
        retVal.Add(ProductTypes.ProGuardFoldingAtticDoor)
        retVal.Add(ProductTypes.WoodDoorOutswing)
        retVal.Add(ProductTypes.WoodDoorInswing)
        retVal.Add(ProductTypes.WoodDoorOutswingDoubleSaddle)
        retVal.Add(ProductTypes.WoodDoorInswingDoubleSaddle)
        retVal.Add(ProductTypes.WoodDoorSlider)
        retVal.Add(ProductTypes.WoodDoorSliderDoubleSaddle)
        retVal.Add(ProductTypes.ProGuardSlidingScreenDoor)
        retVal.Add(ProductTypes.ProGuardSideLiteSwing)
        Return retVal
    End Function

    'private "availability" method used by more than one drawing method.
    Private Function GetValidProductTypesForSideliteDetail() As List(Of WeltaRia.ProductTypes)
        'added IMS21737 A29 disable extra sidelite drawings
        Dim retVal As New List(Of ProductTypes)
        ' Built new on each call like the door list. These types select sidelite detail drawings
        ' rather than door detail drawings.
        retVal.Add(ProductTypes.ProGuardSideLiteOutswing)
        retVal.Add(ProductTypes.ProGuardSideLiteInswing)
        retVal.Add(ProductTypes.ProGuardFixed)
        retVal.Add(ProductTypes.ProGuardCasement_XO_OX_XOX)
        retVal.Add(ProductTypes.ProGuardCasement_OXO)
        retVal.Add(ProductTypes.ProGuardVertical_Slider)
        retVal.Add(ProductTypes.ProGuardVertical_Slider_V2)
        retVal.Add(ProductTypes.ProGuardHopper)
        retVal.Add(ProductTypes.ProGuardInswingBasementWindowInswing)
        retVal.Add(ProductTypes.ProGuardInswingBasementWindowSlider)
        Return retVal
    End Function
    'private "getlayer" method used by more than one drawing method
    Private Function GetAllLayersByName(ByVal sourceCommon As MIREVELCommon, ByVal layerName As String) As List(Of LayerContainer)
        ' Collects every layer container from the PC of each common in the source's window group.
        ' The shared helper then does the name matching on that flat list.
        Dim retVal As New List(Of LayerContainer)
        For Each common As MIREVELCommon In GetAllMWGCommons(sourceCommon)
            For Each layerCon As LayerContainer In common.oPC.oLayers
                retVal.Add(layerCon)
            Next
        Next
        Return SharedLibrary.DrawingHelpers.GetAllLayersByName(retVal, layerName)
    End Function
    Private Function IsLastCommon(ByVal sourceCommon As MIREVELCommon) As Boolean
        ' Only the first window set's parent group is consulted.
        If sourceCommon IsNot Nothing AndAlso sourceCommon.WindowSets(0) IsNot Nothing Then
            Dim windowgroup As AWindowGroup = sourceCommon.WindowSets(0).ParentWindowGroup
            If windowgroup IsNot Nothing AndAlso windowgroup.mullWindowGroups.Count > 0 Then
                ' Compares by reference, so it is True only when sourceCommon is the very object
                ' held by the last mulled group. An empty group returns False.
                Return windowgroup.mullWindowGroups(windowgroup.mullWindowGroups.Count - 1).CommonDLL Is sourceCommon
            End If
        End If
        Return False
    End Function
    Private Function GetAllMWGCommons(ByVal sourceWindowGroup As AWindowGroup) As CommonList
        Dim retval As New CommonList
        ' A Nothing group gives an empty list. Mulled groups without a CommonDLL are skipped, and
        ' the rest keep their mulled-group order.
        If sourceWindowGroup IsNot Nothing Then
            For Each MulledWindowgroup As AMullWindowGroup In sourceWindowGroup.mullWindowGroups
                If MulledWindowgroup.CommonDLL IsNot Nothing Then
                    retval.Add(MulledWindowgroup.CommonDLL)
                End If
            Next
        End If
        Return retval
    End Function
    Private Function GetAllMWGCommons(ByVal sourceCommon As MIREVELCommon) As CommonList
        Dim retval As New CommonList
        ' With no window sets or no parent group, an empty list is returned, so GetAllLayersByName
        ' then receives no layers.
        If sourceCommon.WindowSets.Count > 0 AndAlso sourceCommon.WindowSets(0).ParentWindowGroup IsNot Nothing Then
            retval.AddRange(GetAllMWGCommons(sourceCommon.WindowSets(0).ParentWindowGroup))
        End If
        Return retval
    End Function

#End Region

#Region "Drawing CSDS Methods used by one CSDS only"

    ''' <summary>
    ''' Fills the settings first and draws only if at least one panel was collected. A common with
    ''' no qualifying window therefore draws nothing.
    ''' </summary>
    Public Overridable Sub TopDownDrawSection(ByVal common As VSACommon)
        Dim drawInfo As New TopDownDrawingSettings
        TopDownGetDrawingInfo(common, drawInfo)
        If drawInfo.PanelSettings.Count > 0 Then
            TopDownDrawIt(common, drawInfo)
        End If
    End Sub

    Public Overridable Sub TopDownGetDrawingInfo(ByVal sourceCommon As MIREVELCommon, ByRef topDownDrawingInfo As TopDownDrawingSettings)
        ' The image names and layer name are fixed for every top-down drawing, set before any
        ' panel data is added.
        topDownDrawingInfo.ImageSetting.InteriorImageName = "Top Down Person.jpg"
        topDownDrawingInfo.ImageSetting.ExteriorImageName = "WelcomeMat.jpg"
        topDownDrawingInfo.LayerName = "Top Down View"
        ' The valid-type list is fetched once, not per window.
        Dim validProductTypes As List(Of ProductTypes) = TopDownValidProductTypes()
        For Each Window As AWindow In sourceCommon.Windows
            ' Only windows of a listed product type whose StartY is exactly 0.0 add panel
            ' settings; any other StartY value is skipped.
            If validProductTypes.Contains(Window.ProductType) AndAlso Window.StartY = 0.0F Then
                TopDownFillPanelInfo(Window, topDownDrawingInfo)
            End If
        Next
    End Sub

#End Region
End Class
