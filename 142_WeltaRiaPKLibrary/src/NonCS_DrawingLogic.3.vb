Imports System.Runtime.InteropServices
Imports WeltaRia
Imports WeltaRia.CommonProductMethodsAndEnums
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl.Screen
Imports DorroTo.RenderControl
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Media
Imports System.Windows.Media.Media3D
Partial Public Class NonCS_DrawingLogic : Inherits VSAPKLibrary

    Private Sub CommonDrawMePrivate(ByVal SourceCommon As MIREVELCommon)
        ' Primes are cleared before the draw check, so a common that is not drawn keeps no primes
        ' from an earlier draw.
        SourceCommon.oPC.ClearPrimes()

        If Not ShouldCommonBeDrawn(SourceCommon) Then
            Exit Sub
        End If

        If SourceCommon.WindowSets.Count > 0 Then
            For Each ws As AWindowset In SourceCommon.WindowSets
                Select Case ws.ProductConfiguration
                    Case ProductConfigurations.BayWindow, ProductConfigurations.BowWindow
                        DrawAngledUnitTopDownView(SourceCommon)
                        ' The top-down view is drawn once per common, even when several windowsets
                        ' are angled.
                        Exit For

                    Case ProductConfigurations.FixedTrapezoid
                        DrawAngledUnitTopDownView(SourceCommon)
                        Exit For
                End Select
            Next
        End If

        If SkywallUnit.HasSkyWall(SourceCommon) Then
            Dim skywallSettings As New SkywallUnit.BaseProperties
            GetSkyWallDrawingSettings(SourceCommon, skywallSettings)
            If skywallSettings.DrawElevationView Then
                SkywallUnit.CommonDrawMePrivate(SourceCommon, skywallSettings)
            End If
        End If

        For Each sourceUnit As Window In SourceCommon.Windows
            ' Grille bar layers are set to draw order 300 only after the unit's layers are forced
            ' to base, so the grille order is the last one written.
            ForceAllLayersToBase(sourceUnit)
            If Not IsNothing(sourceUnit.Grillepattern) Then
                For Each grld As GrilleBar In sourceUnit.Grillepattern.GrilleBars
                    For Each currPH As LayerContainer In grld.oPC.oLayers
                        currPH.DrawOrder = 300
                    Next
                Next
            End If
        Next

        ' The multi-panel top-down section is drawn after everything else for the common.
        If MultiPanelTopDownSectionShouldDraw(SourceCommon) Then
            DrawMultiPanelTopDownSection(SourceCommon)
        End If

    End Sub

    Private Sub DrawEdsFrames(ByVal common As MIREVELCommon, ByVal drawingSection As DrawingSection)
        ' First Collect all the frames that are applicable to the common that we are drawing

        Dim frameList As New List(Of EdsFrameAdp)()

        For Each ws As AWindowset In common.WindowSets
            Dim eds As EdsSystemAdp = TryCast(ws.ADP, EdsSystemAdp)
            If eds IsNot Nothing Then
                ' Union drops a frame that appears in both the door and transom lists. Exit For
                ' below adds each frame once, however many of its units belong to this common.
                For Each frame As EdsFrameAdp In eds.DoorFrameAdps.Union(eds.TransomFrameAdps)
                    For Each unit As AEdsAdp In frame.Units
                        If unit.AssignedWindow IsNot Nothing AndAlso common.Windows.Contains(unit.AssignedWindow) Then
                            frameList.Add(frame)
                            Exit For
                        End If
                    Next
                Next
            End If
        Next

        If frameList.Count <> 0 Then
            ' One V1 frame is enough to keep the container off top order. VX and any other version
            ' leave it on top.
            Dim allLayersAreDrawnOnTop As Boolean = True ' until we find a case where they aren't
            Dim frameContainer As PrimeContainer = common.GetPC(drawingSection)
            If frameContainer IsNot Nothing Then
                For Each frame As EdsFrameAdp In frameList
                    For Each frameLayer As LayerContainer In frame.DrawMeLayers(Nothing)
                        frameContainer.AddLayer(frameLayer)
                    Next
                    Select Case frame.FrameDrawingVersion
                        Case EdsFrameAdp.FrameDrawingVersions.V1
                            allLayersAreDrawnOnTop = False
                        Case EdsFrameAdp.FrameDrawingVersions.VX
                            ' we are also assuming that if a new drawing version is added
                            ' that the layer need to be drawn underneath the product
                    End Select
                Next
                ' With no matching frames this is never reached, and TopOrder keeps its previous
                ' value.
                If allLayersAreDrawnOnTop Then
                    frameContainer.TopOrder = True
                End If
            End If
        End If
    End Sub

    Private Sub DrawEdsBrickmould(ByVal wrapping As MIREVELWrapping, ByVal drawingSection As DrawingSection)
        If wrapping Is Nothing Then
            Exit Sub
        End If

        Dim frameContainer As PrimeContainer = wrapping.GetPC(drawingSection)

        If frameContainer IsNot Nothing Then
            For Each ws As AWindowset In wrapping.WindowSets
                Dim eds As EdsSystemAdp = TryCast(ws.ADP, EdsSystemAdp)
                If eds IsNot Nothing Then
                    For Each brickMouldLayer As LayerContainer In eds.DrawMeLayers(Nothing)
                        frameContainer.AddLayer(brickMouldLayer)
                    Next
                    ' TopOrder is set only when at least one windowset carries an EDS system.
                    frameContainer.TopOrder = True
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Key method returning True if the the multipanel door method of drawing should be used and
    ''' 3d requested (true) or normal topdown drawing (false)
    ''' </summary>
    ''' <param name="sourceCommon"></param>
    ''' <returns></returns>
    ''' <remarks>This is a virtual method that may be overridden in a specific DLL as required.</remarks>
    Public Overridable Function MultiPanelTopDownSectionShouldDraw(ByVal sourceCommon As MIREVELCommon) As Boolean
        ' Only the first window is checked. It must be a MultiPanelDoor with cached drawing info
        ' named "MultiPanelDoor"; without a cache entry this returns False.
        If (sourceCommon.Windows.Count > 0) AndAlso (sourceCommon.Windows(0).ProductType = ProductTypes.MultiPanelDoor) Then
            Dim drawingInfo As New DrawingInformation
            If TryGetDrawingInfoCache(sourceCommon.Windows(0), drawingInfo) Then
                Return (drawingInfo.ParametricName = "MultiPanelDoor")
            End If
        End If
        Return False
    End Function


    Public Sub WrappingDrawMe(ByVal SourceWrap As MIREVELWrapping)
        IndexedWrappingDrawMe(SourceWrap, 0)
    End Sub

    Public Overridable Sub IndexedWrappingDrawMe(ByVal SourceWrap As MIREVELWrapping, ByVal DrawSection As Integer)
        Select Case DrawSection
            ' Sections 100, 101 and 10000 and above draw neither dimensions nor image regions.
            ' WrappingDrawMe always uses section 0.
            Case 100, 101, Is >= 10000
                ' Not drawing in this section

            Case Else
                DrawStandardWindowDimensions(SourceWrap)
                DrawImageRegions(SourceWrap)
        End Select

    End Sub

    Public Overridable Sub DrawImageRegions(ByVal SourceWrap As MIREVELWrapping)
    End Sub

    Public Overridable Sub GetImageRegionDrawingInformation(ByVal SourceCommon As MIREVELCommon, ByRef DrawingInfo As DrawingInformation)
        'Set the parametric name for drawing in the dll
        DrawingInfo.ParametricName = "ImageRegion"

        'Get the unit for the image region. This unit will be used to populate parameters from.
        'Remember that changes in a parameter list will be applied only to the first unit in the list.
        'All other units will have the changes propagated to them.
        Dim DrawingUnit As AWindow = GetUnitForImageRegionParameters(SourceCommon)
        ' ParametricName is set even when there is no unit, but parameters are read only from the
        ' first unit, at index 0.
        If Not DrawingUnit Is Nothing Then
            GetParameters(DrawingUnit, DrawingInfo, 0)
        End If

    End Sub

    Public Overridable Function GetUnitForImageRegionParameters(ByVal SourceCommon As MIREVELCommon) As AWindow
        ' Return the first unit
        Dim SelectedUnit As AWindow = Nothing

        If SourceCommon Is Nothing Then
            Return Nothing
        End If

        If SourceCommon.Windows.Count > 0 Then
            SelectedUnit = SourceCommon.Windows.Item(0)
        End If

        Return SelectedUnit
    End Function

    Public Overridable Sub DrawVisualization(ByVal window As AWindow, ByVal drawSection As DrawingSection)

        ' Declare DrawingInformation structure
        Dim DrawingInfo As New DrawingInformation
        Dim assignedWindowsetCache As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' Clear all primes and drawing backgrounds of the current unit
        window.GetPC(drawSection).ClearPrimes()

        DrawingInfo.Shape = window.WindowType

        ' first check to see if we can draw this unit
        DrawingInfo.DrawUnit = ValidForDrawing(window)

        ' if all info cannot be gathered, then do NOT try to draw
        If DrawingInfo.DrawUnit = True Then

            ' Get the product type 
            DrawingInfo.ProductType = GetDrawingProductType(window)

            ' declare a overall glasslist
            DrawingInfo.FinalGlassList = New GlassList

            ' retrieving the width (number of units) of every single window in this assembly
            GetUnitWide(window, DrawingInfo)
            ' for unit wide ( (number of units in window)
            ' named CurrentUnitWidth here as a reminder that
            ' it is used as the index for unitParams 
            ' which gets set in GetDrawingInformation
            ' CurrentUnitProcessing increments by 1 for each
            ' iteration of the loop
            For currentUnitWidth As Integer = 1 To DrawingInfo.UnitWide

                ' get physical unit number for glasslist
                ' Examples
                ' CurrentUnitNumber = 1
                DrawingInfo.CurrentUnitProcessing = currentUnitWidth

                ' Get Drawing Info (parameters) based on the detail section currently being processed
                GetDrawingInformationForDetailDrawing(window, DrawingInfo, drawSection.DetailsDrawingsID)
                ' Diagnostic Report on Drawing Information
                StatusLogging.WriteSimpleLogMessage( _
                        "<DrawVisualization>  Drawing information loaded.", _
                        SharedLibrary.StatusReportingHelpers.GenerateDetailedDrawingInfoReport(DrawingInfo))


                ' The indexer adds or replaces the entry for the current unit. If UnitWide is
                ' below 1 the loop never runs and nothing is drawn.
                If DrawingInfo.UnitParameters Is Nothing Then
                    DrawingInfo.UnitParameters = New Dictionary(Of Integer, ParametricParameterList)
                End If

                ' add the parameters to the dictionary
                DrawingInfo.UnitParameters(DrawingInfo.CurrentUnitProcessing) = DrawingInfo.Parameters

                ' draw unit if needed
                If DrawingInfo.DrawUnit Then
                    DrawUnit3D(window, drawSection, DrawingInfo)
                End If

            Next ' unit wide


        End If ' can draw

    End Sub

    Public Overridable Sub OldDrawingLogic(ByVal window As AWindow, ByVal drawMeNumber As Integer)

        ' Declare DrawingInformation structure
        Dim DrawingInfo As New DrawingInformation
        Dim assignedWindowsetCache As Dictionary(Of String, GrilleData) = New Dictionary(Of String, GrilleData)
        ' Garden window placement runs on the parent windowset before the primes are cleared and
        ' the unit is drawn.
        If window.ProductConfiguration = ProductConfigurations.GardenWindow Then
            GardenWindowPlacementAndSettingRoutine(window.ParentWindowset)
        End If
        ' Clear all primes and drawing backgrounds of the current unit
        ClearAllPrimes(window)

        DrawingInfo.Shape = window.WindowType

        ' first check to see if we can draw this unit
        DrawingInfo.DrawUnit = ValidForDrawing(window)

        ' if all info cannot be gathered, then do NOT try to draw
        If DrawingInfo.DrawUnit = True Then

            ' Get the product type such as Mod 16 or Radius, etc.
            DrawingInfo.ProductType = GetDrawingProductType(window)

            ' declare a overall glasslist
            DrawingInfo.FinalGlassList = New GlassList

            ' retrieving the width (number of units) of every single window in this assembly
            GetUnitWide(window, DrawingInfo)
            ' DeleteGlass starts True, and -1 in both IDs means nothing was captured. The loop
            ' below fills these from the window before its glass list is replaced.
            DrawingInfo.DeleteGlass = True
            DrawingInfo.GrilleAppID = -1
            DrawingInfo.GrillePatternID = -1

            ' for unit wide ( (number of units in window)
            For currentUnitWidth As Integer = 1 To DrawingInfo.UnitWide

                ' get physical unit number for glasslist
                ' Examples
                ' CurrentUnitNumber = 1
                DrawingInfo.CurrentUnitProcessing = currentUnitWidth

                ' Get Drawing Info (parameters)
                GetDrawingInformation(window, DrawingInfo)

                ' Once any unit's current glass list already has the expected glass count,
                ' DeleteGlass stays False for the rest of the loop. The grille answers and pattern
                ' are then left as they are, and the glass list is not rebuilt.
                If DrawingInfo.CurrentUnitGlassList.Count = DrawingInfo.GlassCount Then
                    DrawingInfo.DeleteGlass = False
                End If

                If DrawingInfo.DeleteGlass Then
                    If Not window.Grilleapp Is Nothing Then
                        DrawingInfo.GrilleAppID = window.Grilleapp.GAI
                        ' The cache is cleared for every unit that still deletes glass, so only
                        ' the answers read from the last such unit are restored after the loop.
                        assignedWindowsetCache.Clear()

                        If Not window Is Nothing AndAlso _
                           Not window.Grilleapp Is Nothing Then
                            For count As Integer = 0 To window.Grilleapp.Questions.Count - 1
                                Dim currentQuestion As Question = window.Grilleapp.Questions(count)
                                If Not currentQuestion Is Nothing Then
                                    Dim grilleDataCache As GrilleData = New GrilleData
                                    Select Case currentQuestion.QuestionType
                                        ' if it is a float type question, attempt to set the float value
                                        Case QuestionTypes.FloatType
                                            grilleDataCache.Data = currentQuestion.CurrentFloatValue.ToString(Globalization.CultureInfo.InvariantCulture)
                                            'if it is a string type question, attempt to set the string value
                                        Case QuestionTypes.StringType
                                            grilleDataCache.Data = CStr(currentQuestion.CurrentStringValue)
                                            ' if it is a table/list type question, find the answer designated by the backend name and get the details
                                        Case QuestionTypes.ListType, QuestionTypes.TableType
                                            If Not currentQuestion.CurrentAnswer Is Nothing Then
                                                grilleDataCache.Data = (currentQuestion.CurrentAnswerBackendName)
                                            End If
                                    End Select
                                    grilleDataCache.AnsweredByValue = currentQuestion.AnsweredBy
                                    grilleDataCache.Visible = currentQuestion.Visible

                                    ' cache data
                                    assignedWindowsetCache.Add(currentQuestion.BackendName, grilleDataCache)
                                End If
                            Next
                        End If
                    End If
                    If Not window.Grillepattern Is Nothing Then
                        DrawingInfo.GrillePatternID = window.Grillepattern.GPI
                    End If
                    DrawingInfo.CurrentUnitGlassList = New GlassList
                End If

                ' again a diagnostic check.
                StatusLogging.WriteSimpleLogMessage( _
                        "<BeforeWindowDrawMe>  Drawing information loaded.", _
                        SharedLibrary.StatusReportingHelpers.GenerateDetailedDrawingInfoReport(DrawingInfo))

                ' draw unit if needed
                If DrawingInfo.DrawUnit Then
                    DrawUnit(window, DrawingInfo)
                End If

                ' The drawing info is cached only when CacheDrawingInfo allows it, by default only
                ' for "MultiPanelDoor". MultiPanelTopDownSectionShouldDraw depends on this cache.
                If CacheDrawingInfo(DrawingInfo, window) Then
                    SetWindowDrawingInfoCache(window, DrawingInfo)
                End If

                ' add the parameters to the dictionary
                ' a dictionary of parameters by unit is done in case different units in the window have different parameters
                If IsNothing(DrawingInfo.UnitParameters) Then
                    DrawingInfo.UnitParameters = New Dictionary(Of Integer, ParametricParameterList)
                End If


                ' Parameters are kept per unit index, 1 to UnitWide; a rerun for the same index
                ' overwrites its entry.
                If DrawingInfo.UnitParameters.ContainsKey(DrawingInfo.CurrentUnitProcessing) Then
                    DrawingInfo.UnitParameters(DrawingInfo.CurrentUnitProcessing) = DrawingInfo.Parameters
                Else
                    DrawingInfo.UnitParameters.Add(DrawingInfo.CurrentUnitProcessing, DrawingInfo.Parameters)
                End If

            Next ' unit wide

            ' The window's glass is replaced by the combined list before the grille app and
            ' pattern are rebuilt, so the restored pattern sees the new glass.
            window.glass = DrawingInfo.FinalGlassList
            If DrawingInfo.DeleteGlass Then
                ' GrilleAppID keeps its -1 start value when no grille app was present, so nothing
                ' is restored in that case.
                If DrawingInfo.GrilleAppID >= 0 Then
                    ' A fresh grille app is fetched by the saved ID and initialized, which resets
                    ' its answers. The cached answers are written back below.
                    window.Grilleapp = window.GetGrilleApp(DrawingInfo.GrilleAppID)
                    window.Grilleapp.Initialize()

                    For count As Integer = 0 To window.Grilleapp.Questions.Count - 1
                        Dim currentQuestion As Question = window.Grilleapp.Questions(count)
                        If Not currentQuestion Is Nothing Then
                            Dim currentAnswer As String
                            Dim currentAnsweredBy As AnsweredBy
                            Dim currentAnswerFloat As Single
                            Select Case currentQuestion.QuestionType
                                Case QuestionTypes.FloatType
                                    If assignedWindowsetCache.ContainsKey(currentQuestion.BackendName) Then
                                        currentAnswer = assignedWindowsetCache.Item(currentQuestion.BackendName).Data
                                        currentAnsweredBy = assignedWindowsetCache.Item(currentQuestion.BackendName).AnsweredByValue
                                        ' Float answers travel as text through the cache. If
                                        ' parsing fails, the question keeps the value Initialize
                                        ' gave it.
                                        If (Single.TryParse(currentAnswer, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, currentAnswerFloat)) Then
                                            currentQuestion.SetCurrentFloatValueAndAnsweredBy(currentAnswerFloat, currentAnsweredBy)
                                        End If
                                    End If
                                Case QuestionTypes.StringType
                                    If assignedWindowsetCache.ContainsKey(currentQuestion.BackendName) Then
                                        currentQuestion.SetCurrentStringValueAndAnsweredBy(assignedWindowsetCache.Item(currentQuestion.BackendName).Data, assignedWindowsetCache.Item(currentQuestion.BackendName).AnsweredByValue)
                                    End If
                                Case QuestionTypes.ListType, QuestionTypes.TableType
                                    If assignedWindowsetCache.ContainsKey(currentQuestion.BackendName) Then
                                        currentAnswer = assignedWindowsetCache.Item(currentQuestion.BackendName).Data
                                        If Not currentAnswer Is Nothing AndAlso Not currentQuestion.Answers(currentAnswer) Is Nothing Then
                                            currentQuestion.SetCurrentAnswerAndAnsweredBy(currentQuestion.Answers.Item(currentAnswer), assignedWindowsetCache.Item(currentQuestion.BackendName).AnsweredByValue)
                                        End If
                                    End If
                            End Select
                            ' Visibility is restored for every cached question, whatever its type,
                            ' even when its answer could not be set.
                            If assignedWindowsetCache.ContainsKey(currentQuestion.BackendName) Then
                                currentQuestion.Visible = assignedWindowsetCache.Item(currentQuestion.BackendName).Visible
                            End If
                        End If
                    Next
                End If

                ' The pattern is rebuilt only when the window has glass and a grille app. Without
                ' a grille app the saved pattern ID is not used.
                If DrawingInfo.GrillePatternID >= 0 Then
                    If window.glass.Count > 0 Then
                        ' there is one and only one glass
                        If Not window.Grilleapp Is Nothing Then
                            ' there is a grille app
                            window.Grillepattern = window.GetGrillePattern(DrawingInfo.GrillePatternID)
                            window.Grillepattern.Initialize()
                            ' The pattern is given the same list object the window now holds as
                            ' its glass.
                            window.Grillepattern.glass = DrawingInfo.FinalGlassList
                            window.Grillepattern.DrawMe()
                        End If

                    End If

                End If
            End If
        End If ' can draw

        AddTemperedLabels(window)
        ' For a non-fixed window with exactly one glass, that glass always takes the window's
        ' shape, and its facing when the glass is not fixed and the window's facing is assigned.
        If window.WindowType <> WindowTypes.Fixed Then
            If window.glass.Count = 1 Then
                For Each UnitGlass As Glass In window.glass
                    If UnitGlass.GlassShape <> window.Shape Then
                        UnitGlass.GlassShape = window.Shape
                    End If
                    If UnitGlass.GlassShape <> WindowTypes.Fixed And Not window.Facing = FacingTypes.Unassigned Then
                        UnitGlass.GlassFacing = window.Facing
                    End If
                Next
            End If

        End If

        For Each UnitGlass As Glass In window.glass
            ' Glass without a shape falls back to the window's shape, except back glass, which is
            ' forced to Fixed.
            If UnitGlass.GlassShape = WindowTypes.Unassigned Then
                UnitGlass.GlassShape = window.Shape
                Dim currentLocation As GlassLocations = GetStandardGlassLocation(window, UnitGlass)
                If currentLocation = GlassLocations.BackGlass Then
                    UnitGlass.GlassShape = WindowTypes.Fixed
                End If
            End If

            If UnitGlass.GlassFacing = FacingTypes.Unassigned Then
                If Not UnitGlass.GlassShape = WindowTypes.Fixed Then
                    If Not window.Facing = FacingTypes.Unassigned Then
                        UnitGlass.GlassFacing = window.Facing
                    End If
                End If
            End If

            Select Case CType(window.ProductType, ProductTypes)

                ' For these product types every non-fixed glass takes the window's facing, even
                ' Unassigned. This overrides the facing set above.
                Case ProductTypes.GiantArch, ProductTypes.RadiusHead

                    Select Case UnitGlass.GlassShape
                        Case WindowTypes.Fixed

                        Case Else
                            UnitGlass.GlassFacing = window.Facing
                    End Select

            End Select

        Next

        ' Layer order is set last, after every glass shape and facing is final.
        For Each drawingLayer As LayerContainer In window.oPC.oLayers
            SetDrawingLayerOrder(drawingLayer, window)
        Next
    End Sub


    Public Overridable Function CacheDrawingInfo(ByVal drawingInfo As DrawingInformation, ByVal unit As AWindow) As Boolean

        Return (drawingInfo.ParametricName = "MultiPanelDoor")

    End Function

    ''' <summary>
    ''' common method for drawing the standard sash lines for single lite, backslider patio, hinged patio etc.
    ''' </summary>
    ''' <param name="sourceWindow"></param>
    ''' <remarks>
    ''' created specifically for detail drawings today but intended to be used in the elevation drawing once studied.
    ''' </remarks>
    Public Overridable Sub DrawingSashLines(ByVal sourceWindow As AWindow, ByVal drawingInfo As DrawingInformation)
        Dim MainWindow As AWindow = GetMainWindow(sourceWindow)
        ' A window without positive width and height gets no sash lines.
        If Not MainWindow.Width > 0 Then
            Exit Sub
        End If
        If Not MainWindow.Height > 0 Then
            Exit Sub
        End If
        ' The sash parameters are read once per instance, from the first call's parameters. Later
        ' calls reuse them even if their parameters differ. Keys are stored in lower case, but the
        ' name match itself is case-sensitive.
        If m_sashDrawingParameters Is Nothing Then
            m_sashDrawingParameters = New Dictionary(Of String, Single)(drawingInfo.Parameters.Count)
            For Each param As ParametricParameter In drawingInfo.Parameters
                If param.Name.Contains("Glass to Sash") Then
                    m_sashDrawingParameters(param.Name.ToLower) = param.FloatValue
                End If
            Next
        End If
        ' The empty dictionary is kept, so once no "Glass to Sash" parameter is found, every later
        ' call on this instance exits here.
        If m_sashDrawingParameters.Count <= 0 Then
            Exit Sub
        End If
        For Each glassUnit As Glass In drawingInfo.FinalGlassList
            Dim sashOffsets As OffsetSettings = GetSashOffsetsFromParameters(MainWindow, glassUnit, m_sashDrawingParameters, drawingInfo, sourceWindow.SubUnitName)
            ' Glass whose offsets come back empty is skipped and the next glass is tried.
            If sashOffsets = OffsetSettings.EmptyOffsetSettings Then
            Else

                Dim unitSash As AAdvacnedDrawingParametric = AAdvacnedDrawingParametric.GenerateFromGlass(glassUnit).GenerateOffsetShape(sashOffsets)
                unitSash.DrawingSettings.LayerName = "Sash"
                Dim targetLayer As LayerContainer = GetLayerByName(MainWindow.oPC.oLayers, "Inside Of Frame")
                Dim layersOfSash As ArrayList = unitSash.DrawMeLayers(Nothing)
                If Not layersOfSash Is Nothing AndAlso layersOfSash.Count > 0 AndAlso Not layersOfSash(0) Is Nothing Then

                    ' When the sash produced a first layer, the "Inside Of Frame" layer is
                    ' removed. The sash layer is added only if it holds primes.
                    If Not targetLayer Is Nothing Then
                        MainWindow.oPC.oLayers.Remove(targetLayer)
                    End If
                    Dim sashLayer As LayerContainer = TryCast(layersOfSash(0), LayerContainer)
                    If sashLayer IsNot Nothing Then
                        If sashLayer.oPrimes IsNot Nothing AndAlso sashLayer.oPrimes.Count > 0 Then
                            MainWindow.oPC.AddLayer(sashLayer)
                        End If
                    End If
                    Exit Sub
                End If
                ' Only the first glass with usable offsets is used, whether or not it produced a
                ' layer.
                Exit For
            End If

        Next
    End Sub

End Class
