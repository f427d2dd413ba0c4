Imports System
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interfaces
Imports ZALDETIA.Interfaces.QuotingDataInterfaces
Imports ZALDETIA.RenderControl
Imports System.Reflection
Imports System.Windows.Forms
Imports ZALDETIA.ProductModel.Interfaces
Imports ZALDETIA.WindowsControls
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ZALDETIA.UserControls
Imports ZALDETIA.LanguageControls
Imports ZALDETIA.CommonLibrary.BrandingInfo
Imports ZALDETIA.Interfaces.HardwareInterfaces
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.ProductModel.QuestionVisibilityManagement
Imports ZALDETIA.ProductModel.LoadQuestions
Imports ZALDETIA.ProductModel.LayoutOptimization
Imports ZALDETIA.ProductModel.CustomDimensions
Imports ZALDETIA.CommonLibrary.LanguageInfo
Imports System.Drawing

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits WeltaRia.VSAPKLibrary

#Region "Helpers"

    ''' <summary>
    ''' Reads number wide and high from the layout questions and checks the minimum for each
    ''' configuration. Values are saved to the windowset only after every check passes, so a
    ''' thrown PK error leaves them unchanged.
    ''' </summary>
    Private Sub SetNumberWideAndHigh(ByVal windowset As AWindowset)


        Dim int_NumberHigh As Integer
        Dim int_NumberWide As Integer = 1
        ' These are filled only for corner units. For every other configuration they stay 0
        ' and are never checked.
        Dim flt_NumberWidePerSide As Integer = 0
        Dim flt_NumberWidePerSideOriginal As Integer = 0

        'Get Number Wide
        If windowset.ProductConfiguration <> ProductConfigurations.CornerUnit Then
            int_NumberWide = GetWideHighFromLayoutQuestion(windowset, StandardLayoutQuestionTypes.Wide)
        Else
            int_NumberWide = GetWideFromCornerUnitLayoutQuestion(windowset, flt_NumberWidePerSide, flt_NumberWidePerSideOriginal)
        End If
        'Get Number High
        int_NumberHigh = GetWideHighFromLayoutQuestion(windowset, StandardLayoutQuestionTypes.High)
        'Validate Number Wide
        Select Case windowset.ProductConfiguration

            Case ProductConfigurations.Bay
                If int_NumberWide < 3 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide is less than the required minimum for the product configuration ", _
                    "(Min ", 3.ToString, ")"))
                End If

            Case ProductConfigurations.Bow
                If int_NumberWide < 4 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide is less than the required minimum for the product configuration ", _
                    "(Min ", 4.ToString, ")"))
                End If

            Case ProductConfigurations.GardenWindow
                If int_NumberWide < 4 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide is less than the required minimum for the product configuration ", _
                    "(Min ", 4.ToString, ")"))
                End If
            Case ProductConfigurations.Bank
                If int_NumberWide < 2 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide is less than the required minimum for the product configuration ", _
                    "(Min ", 2.ToString, ")"))
                End If
            Case ProductConfigurations.Boank
                If int_NumberWide < 3 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide is less than the required minimum for the product configuration ", _
                    "(Min ", 3.ToString, ")"))
                End If
            Case ProductConfigurations.SkyWallUnit
                Dim intSkyWallTransomCount As Integer = SkywallUnit.TransomCount(windowset)
                If int_NumberWide <> intSkyWallTransomCount AndAlso intSkyWallTransomCount <> 1 Then 'Skywall transom count = 1 when landscape skywall is selected vs. non landscape where transoms = door select
                    Throw SharedLibrary.GenerateStandardPKError("Specified Sky Wall Transom Count is invalid for the product configuration " & _
                    "(Sky Wall Transom Count must = 1 or the current number wide)")
                End If
            Case ProductConfigurations.CornerUnit
                ' Both the per-side count and its original value must be at least 1.
                If flt_NumberWidePerSide < 1 OrElse flt_NumberWidePerSideOriginal < 1 Then
                    Throw SharedLibrary.GenerateStandardPKError(String.Concat("Specified number wide per side is less than the required minimum for the product configuration ", _
                    "(Min ", 1.ToString, " per side)"))
                End If
        End Select
        'Save updated High and Wide Values
        windowset.NumberWide = int_NumberWide
        windowset.NumberHigh = int_NumberHigh
        'Adjustments for Garden Window
        Select Case windowset.ProductConfiguration
            Case ProductConfigurations.GardenWindow
                ' The minimum checked above applies to the total before transoms are taken
                ' off. A layout answer of 5 with 1 transom passes the minimum of 4 and saves
                ' NumberWide 4. NumberHigh is then forced to 2: row 0 holds the main windows
                ' and row 1 the transoms.
                windowset.NumberWide -= SharedLibrary.BayBowGWHelpers.GetGardenWindowTransomCount(windowset)
                windowset.NumberHigh = 2
        End Select
    End Sub

    ''' <summary>
    ''' Adds a single window to the windowset at the specified position.
    ''' </summary>
    ''' <param name="windowset">The windowset.</param>
    ''' <param name="grid">The row and column to add the window to.</param>
    ''' <param name="wid">The id to use for lookup the window.  If negative, use the 
    ''' series and type to determine the best design match.  If negative and series 
    ''' and types are empty, do nothing.</param>
    ''' <param name="seriesInfo"></param>
    ''' <param name="productType"></param>
    ''' <param name="shapeInfo">The shape information.</param>
    ''' <param name="productConfiguration"></param>
    ''' <returns>A pointer to the newly created window.</returns>
    ''' <remarks></remarks>
    Private Function AddWindowToGrid(ByVal windowset As AWindowset, ByVal grid() As GridPosition, ByVal wid As Integer, ByVal seriesInfo As ForecastedWindowSeriesInformation, _
    ByVal productType As ProductTypes, ByVal shapeInfo As ForecastedWindowShapeInformation, ByVal productConfiguration As ProductConfigurations) As AWindow
        Dim newWindow As AWindow = Nothing

        ' A non-negative id loads that exact window and ignores series, type and shape.
        ' AddWindowsToGrid passes the same mapped id for every cell.
        If wid >= 0 Then
            'so we have a valid id, lets create the window
            newWindow = DataAccess.GetWindow(wid)
            'Add window to grid
            windowset.WindowsGrid.AddWindow(grid, newWindow)
        ElseIf Len(seriesInfo) > 0 Then 'Dont open the big window if we don't know what to look up
            Dim shapeID As Integer = shapeInfo.Shape

            If productType <> ProductTypes.None Then
                ' A shape of 0 counts as no shape and throws.
                If shapeID Then
                    'Look up the best design match and create the window
                    Dim wtc As New WindowTemplateCombo(seriesInfo.ID, productType, shapeID, windowset.BaseProductType, productConfiguration)
                    ' The breakout list is worked out from the first combo. The combo is then
                    ' rebuilt with that list, so this order must stay.
                    Dim utlSubUnitTypesToBreakout As New List(Of SubUnitTypes)
                    utlSubUnitTypesToBreakout = GetSubUnitTypesToBreakout(windowset, wtc)
                    wtc = New WindowTemplateCombo(wtc, utlSubUnitTypesToBreakout)
                    newWindow = DataAccess.GetWindow(1, windowset, wtc)
                    'Add window to grid
                    windowset.WindowsGrid.AddWindow(grid, newWindow)
                Else
                    Throw SharedLibrary.GenerateStandardPKError("No shape specified for template lookup.")
                End If
            Else
                '- unsuccessful lookup of this window is sufficient reason
                '- to throw exception now -- problem will only escalate if
                '- not caught super early
                Throw SharedLibrary.GenerateStandardPKError("No product type specified for template lookup.")
            End If
        Else
            '- unsuccessful lookup of this window is sufficient reason
            '- to throw exception now -- problem will only escalate if
            '- not caught super early
            Throw SharedLibrary.GenerateStandardPKError("No series specified for template lookup.")
        End If

        ' A missing window throws, so this function never returns Nothing.
        If Not IsNothing(newWindow) Then

            'Set facing following window lookup or clone operation because it
            '- will receive a default value of the composite facing's value
            '- (for mullon units) intead of the window's actual facing
            newWindow.Facing = shapeInfo.Facing
            ' Logging and mull linking use only the first grid position.
            StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges>  Facing for window at Row " & grid(0).Row & _
            ", Column " & grid(0).Column & " set to " & newWindow.Facing.ToString)


            'Change window location following window lookup or clone operation
            '- because it will receive a default value of Left
            newWindow.WindowLocation = shapeInfo.Location
            StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges>  Window Location for window at Row " & grid(0).Row & _
            ", Column " & grid(0).Column & " set to " & newWindow.WindowLocation.ToString)


            ' Mull links are made only when the windowset has at least one mull.
            If windowset.mulls.Count Then
                'Create mull connections
                If Not IsNothing(windowset.Look) OrElse UseEdsAdpDoorWithTransom(windowset) Then
                    'Don't add the mulls here. We handle the mulls differently for legacy designs and for windows with transoms. 
                    'Transom windows already have the mulls added. See 'UseMullsForLegacyDesigns' to see how we handle for legacy designs.
                    'Bug #1372
                Else
                    Select Case windowset.ProductConfiguration
                        Case ProductConfigurations.StackUnit
                            SetStackWindowMulls(newWindow, windowset, grid(0).Column, grid(0).Row)
                        Case ProductConfigurations.SkyWallUnit
                            'PDTS #1128 - v.6.0
                            'PDTS #1134 - v.6.2
                            SkywallUnit.SetWindowMulls(newWindow, windowset, grid(0).Column, grid(0).Row)
                        Case Else
                            Dim lstMulls As MullList = windowset.mulls.FilterByOrientation(MullOrientations.Vertical)

                            'Garden Windows don't have "real" mulled windows -- they do have Transom Groups
                            'Use RightMulls instead of LeftMulls
                            Dim Scaler As Integer = (windowset.NumberWide - 1) * grid(0).Row + grid(0).Column 'Index of Right mull around the call to AddWindowToGrid
                            Dim LeftScaler As Integer = Scaler - 1 'Index of Left mull around the call to AddWindowToGrid
                            ' Column 0 is tested first, so a window in column 0 always takes
                            ' this branch.
                            If grid(0).Column = 0 Then
                                'Left-most window, only has Right mull
                                newWindow.RightMull = lstMulls.Item(Scaler)
                                ' Links are two-way. The window points to the mull and the
                                ' mull lists the window, so both sides must be set together.
                                lstMulls.Item(Scaler).LeftWindows.Add(newWindow)
                            ElseIf grid(0).Column = windowset.NumberWide - 1 Then
                                'Right-most window, only has Left mull
                                newWindow.LeftMull = lstMulls.Item(LeftScaler)
                                lstMulls.Item(LeftScaler).RightWindows.Add(newWindow)
                            Else
                                'Interior window, has both Left and Right Mulls
                                newWindow.LeftMull = lstMulls.Item(LeftScaler)
                                lstMulls.Item(LeftScaler).RightWindows.Add(newWindow)
                                newWindow.RightMull = lstMulls.Item(Scaler)
                                lstMulls.Item(Scaler).LeftWindows.Add(newWindow)
                            End If
                    End Select
                End If
            End If
            ' Runs for every new window, after facing, location and mull links are set.
            CreateInitialSubUnits(windowset, newWindow)
        Else
            Throw SharedLibrary.GenerateStandardPKError("Window object does not exist.  Most likely due to uncaught exception during window loading.")
        End If

        Return newWindow

    End Function
#End Region

#Region "New Window Defaulting"


    ''' <summary>
    ''' mull1 is the right or top mull and mull2 the left or bottom one. The orientation comes
    ''' from mull1 when present, otherwise from mull2, and is applied to both mulls.
    ''' </summary>
    Private Sub AssignMullsToWindow(ByVal sourceWindow As AWindow, ByVal mull1 As Mull, ByVal mull2 As Mull)

        Dim mullOrientation As MullOrientations

        If Not IsNothing(mull1) Then
            mullOrientation = mull1.MullOrientation
        ElseIf Not IsNothing(mull2) Then
            mullOrientation = mull2.MullOrientation
        End If

        Select Case mullOrientation
            Case MullOrientations.Vertical
                If Not IsNothing(mull1) Then
                    ' AddUnique keeps repeated calls from adding the same link twice.
                    sourceWindow.RightMulls.AddUnique(mull1)
                    mull1.LeftWindows.AddUnique(sourceWindow)
                End If
                If Not IsNothing(mull2) Then
                    sourceWindow.LeftMulls.AddUnique(mull2)
                    mull2.RightWindows.AddUnique(sourceWindow)
                End If
            Case MullOrientations.Horizontal
                If Not IsNothing(mull1) Then
                    sourceWindow.TopMulls.AddUnique(mull1)
                    mull1.BottomWindows.AddUnique(sourceWindow)
                End If
                If Not IsNothing(mull2) Then
                    sourceWindow.BottomMulls.AddUnique(mull2)
                    mull2.TopWindows.AddUnique(sourceWindow)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Breaks out Windows on the windowset by returning a collection of DesignInfo items that
    ''' create the smallest windows that best completes the windowset given what is already present on the windowset.
    ''' </summary>
    ''' <param name="sourceWindowset">The windowset.</param>
    ''' <remarks>
    ''' Windows are added from left to right, then from bottom to top.  In cases where a
    ''' window exists, upper space is preferred over lower space, then left then right space.
    ''' </remarks>
    Private Sub AddWindowsToGrid(ByVal sourceWindowset As AWindowset)
        'GW Enhancements
        Dim windowSeriesForecasts(,) As ForecastedWindowSeriesInformation
        Dim windowProductTypeForecasts(,) As ProductTypes
        Dim shapeForecasts(,) As ForecastedWindowShapeInformation
        Dim intWID As Integer
        Dim i, j, l, k, m, n As Integer

        windowSeriesForecasts = GetAllWindowSeriesForecasts(sourceWindowset)
        windowProductTypeForecasts = GetAllWindowProductTypeForecasts(sourceWindowset)
        shapeForecasts = GetAllWindowShapeForecasts(sourceWindowset)
        intWID = GetMappedWID(sourceWindowset)

        Select Case sourceWindowset.ProductConfiguration
            Case ProductConfigurations.GardenWindow
                For i = 0 To sourceWindowset.NumberHigh - 1 'Each Row
                    For j = 0 To sourceWindowset.NumberWide - 1 'Each Col
                        ' Row 0 always gets every main window. Higher rows get a window only
                        ' in the first columns, up to the transom count.
                        If i > 0 Then
                            'If we are not on a main window, then use the number of transom from layout question to create transoms
                            If j < SharedLibrary.BayBowGWHelpers.GetGardenWindowTransomCount(sourceWindowset) Then
                                AddWindowToGrid(sourceWindowset, New GridPosition() {New GridPosition(i, j)}, intWID, windowSeriesForecasts(i, j), windowProductTypeForecasts(i, j), _
                                    shapeForecasts(i, j), sourceWindowset.ProductConfiguration)
                            End If
                        Else
                            'If we are on a main window, then add them in regardless
                            AddWindowToGrid(sourceWindowset, New GridPosition() {New GridPosition(i, j)}, intWID, windowSeriesForecasts(i, j), windowProductTypeForecasts(i, j), _
                                shapeForecasts(i, j), sourceWindowset.ProductConfiguration)
                        End If

                    Next 'Next Column (j)
                Next 'Next Row (i)
            Case ProductConfigurations.SkyWallUnit
                ' With Count equal to NumberWide, the last row is full.
                Dim Count As Integer = SkywallUnit.TransomCount(sourceWindowset)
                Dim NumDrawn As Integer = 0
                Dim Draw As Boolean = False
                For i = 0 To sourceWindowset.NumberHigh - 1
                    For j = 0 To sourceWindowset.NumberWide - 1
                        Draw = False
                        If i = sourceWindowset.NumberHigh - 1 Then
                            ' Only the last row is limited. NumDrawn counts only cells in that
                            ' row, so only its first Count columns get windows. With 2 high, 3
                            ' wide and Count 1, row 0 gets three windows and row 1 gets only
                            ' column 0.
                            Draw = NumDrawn < Count
                            NumDrawn += 1
                        Else
                            Draw = True
                        End If

                        If Draw = True Then
                            AddWindowToGrid(sourceWindowset, New GridPosition() {New GridPosition(i, j)}, intWID, windowSeriesForecasts(i, j), windowProductTypeForecasts(i, j), _
                            shapeForecasts(i, j), sourceWindowset.ProductConfiguration)
                        End If
                    Next
                Next
            Case Else
                For j = 0 To sourceWindowset.NumberWide - 1
                    For i = 0 To sourceWindowset.NumberHigh - 1
                        AddWindowToGrid(sourceWindowset, New GridPosition() {New GridPosition(i, j)}, intWID, windowSeriesForecasts(i, j), windowProductTypeForecasts(i, j), _
                            shapeForecasts(i, j), sourceWindowset.ProductConfiguration)
                    Next
                Next
        End Select
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' This event is useful for windowsets.  It runs late in the Layout Script Execution
    ''' pipeline.
    ''' </summary>
    ''' <param name="windowset">The windowset that the PK script has just finished applying changes to.</param>
    Public Overridable Sub AfterWindowSetApplyLayoutChanges(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowSetApplyLayoutChanges>")
    End Sub

    ''' <summary>
    ''' This event runs before any PK scripting has occurred for the windowset.  The designated
    ''' script for PK.WindowSet.BeforeLayoutQuestions is executed.
    ''' Once OOTB scripting for this event has executed, this function will be run.
    ''' </summary>
    ''' <param name="parameters">Parameter object for the event.</param>
    ''' <remarks>
    ''' <para>Use this sub to add additional scripting functionality that is at the level of this windowset, otherwise there is no difference from PK.WindowSet.BeforeLayoutQuestions.</para>
    ''' </remarks>
    Public Overridable Sub FromProductListSelectionsBeforeLayoutQuestions(ByVal parameters As WeltaRia.FromProductListSelectionsParameters)

    End Sub

    ''' <summary>
    ''' This method will run after the PK script executed in PK.WindowSet.FromProductListSelectionsBeforeLayoutQuestions.
    ''' </summary>
    ''' <param name="parameters">The parameters object.</param>
    ''' <remarks></remarks>
    Public Sub FromProductListSelectionsAfterProductSelection(ByVal parameters As FromProductListSelectionsParameters)
        ' The tile is applied before the answers.
        ApplyProductListTile(parameters)
        ApplyProductListAnswers(parameters)
    End Sub

    Protected Overridable Sub ApplyProductListTile(ByVal parameters As FromProductListSelectionsParameters)
        ' While this constant stays Nothing, neither tile block below runs. An override must
        ' supply a question backend name to apply tiles.
        Const TileQuestionBackendName As String = Nothing

        'Handle Product List Tile
        If TileQuestionBackendName IsNot Nothing AndAlso parameters.WindowSet.ProductListSelections.ProductListTileDisplayName IsNot Nothing Then
            For Each Window As AWindow In parameters.WindowSet.Windows
                Dim TileQuestion As Question = Window.QuestionGroups.FindQuestion(TileQuestionBackendName)
                If TileQuestion IsNot Nothing Then
                    TileQuestion.SetCurrentStringValueAndAnsweredBy(parameters.WindowSet.ProductListSelections.ProductListTileDisplayName, AnsweredBy.ProductList)
                End If
            Next
        End If
        If TileQuestionBackendName IsNot Nothing AndAlso parameters.WindowSet.ProductListSelections.ProductListTileBackendName IsNot Nothing Then
            'Windows could have different tiles!
            Dim appliedValues As Boolean = False
            For Each Window As AWindow In parameters.WindowSet.Windows
                Dim TileQuestion As Question = Window.QuestionGroups.FindQuestion(TileQuestionBackendName)
                If TileQuestion IsNot Nothing Then
                    Window.TrackQuestionChange(TileQuestion, parameters.WindowSet.ProductListSelections.ProductListTileBackendName, AnsweredBy.ProductList)
                    appliedValues = True
                End If
            Next
            ' FillWindowsWrap runs once, and only if at least one window had the tile
            ' question.
            If appliedValues Then
                parameters.WindowSet.FillWindowsWrap()
            End If
        End If
    End Sub

    Protected Overridable Sub ApplyProductListAnswers(ByVal parameters As FromProductListSelectionsParameters)
        If Not parameters.WindowSet.ProductListSelections Is Nothing Then

            ' A list with no selected answers leaves the windowset untouched.
            If parameters.WindowSet.ProductListSelections.SelectedAnswers Is Nothing Then
                Exit Sub
            End If

            'OOTB Collection that holds all possible DoorModels.Preset, so the call to DoorModels.PresetsHelper.ProcessAllPresets copies it before modifying.
            Dim ApplicableProductListAnswers As New DoorModels.PresetList()

            'Setup 
            For Each SelectedAnswer As ProductListSelectedAnswer In parameters.WindowSet.ProductListSelections.SelectedAnswers
                'Check for a duplicate question. A duplicate is unlikely to happen, but we want to handle it if it ever did. We only want to answer a question once. Even if different answers, we only want to answer once.
                'Bug 1011
                If Not parameters.WindowSet.ProductListSelections.SelectedAnswers.Any(Function(x) x.QuestionBackendName = SelectedAnswer.QuestionBackendName AndAlso (Not x Is SelectedAnswer AndAlso x.AnswerBackendName <> SelectedAnswer.AnswerBackendName)) Then
                    'Only apply the answer.
                    Dim AnswerPreset As New DoorModels.Preset()
                    AnswerPreset.Level = DoorModels.PresetQuestionLevels.Window
                    AnswerPreset.AnswerValue = SelectedAnswer.AnswerBackendName
                    AnswerPreset.QuestionBackendName = SelectedAnswer.QuestionBackendName
                    AnswerPreset.IsCommonQuestion = True
                    ApplicableProductListAnswers.Add(AnswerPreset)

                    ' Each answer is also added at visualization level, built from the
                    ' window-level preset.
                    Dim VisualPreset As New DoorModels.Preset(AnswerPreset)
                    VisualPreset.Level = DoorModels.PresetQuestionLevels.Visualization
                    ApplicableProductListAnswers.Add(VisualPreset)
                End If
            Next

            ' ProcessAllPresets is skipped when no answer passed the duplicate check.
            If ApplicableProductListAnswers.Count <> 0 Then
                'There are applicable answers to apply here that were selected
                'Initialize the processing settings
                Dim PresetProcessingSettings As New DoorModels.PresetProcessingSettings()
                PresetProcessingSettings.Actions = DoorModels.PresetProcessingActions.AnswerQuestions
                PresetProcessingSettings.AnsweredBy = AnsweredBy.ProductList

                'This will answer the questions.
                DoorModels.PresetsHelper.ProcessAllPresets(ApplicableProductListAnswers, PresetProcessingSettings, parameters.WindowSet)

            End If
        End If
    End Sub

    Public Overridable Sub GrilleAppInitialize(ByVal SourceGrilleApp As WeltaRia.AGrilleApp)
        StatusLogging.WriteSimpleLogMessage("<GrilleAppInitialize>")
        ' Defaulting runs before validation, so defaulted answers are validated too.
        GrilleAppDefaulting(SourceGrilleApp)
        SharedLibrary.QnAHelpers.ValidateAllQuestions(SourceGrilleApp)
    End Sub

    Public Overridable Function ModifyBrandList(ByVal lBrands As ZALDETIA.CommonLibrary.Brands.BrandList) As ZALDETIA.CommonLibrary.Brands.BrandList
        Return lBrands
    End Function

    ''' <summary>
    ''' This function is triggered when a Unit receives a TakeoffData transaction. 
    ''' It is called after the PK script on PK.AWindowSet.OpenTakeoff.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FromTakeoffBeforeGenerateUnit(ByVal Parameters As WeltaRia.FromTakeoffBeforeGenerateUnitParameters)

    End Sub

#Region "SendQuote support"
    Public Overridable Sub FromTouchQuoteFilterWindowsets(ByVal inputParams As WeltaRia.FromTouchQuoteFilterWindowsetsParameters)
        ' Without filters, TargetWindowsets is left as it came in.
        If Not inputParams.PKAttributeFilters Is Nothing AndAlso inputParams.PKAttributeFilters.Count > 0 Then
            'Need to determine how to base filtering of Windowsets on their
            'attributes. Can be entirely different per PK Source.
            inputParams.TargetWindowsets = DataAccess.GetWindowSetIDsForPKAttributeRecords(inputParams.PKAttributeFilters)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' This function is triggered when a Unit receives a TakeoffData transaction. 
    ''' It is called after the PK script on PK.AWindowSet.OpenTakeoff.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FromTakeoffBeforeLayoutQuestions(ByVal Parameters As FromTakeoffBeforeLayoutQuestionsParameters)
        For Each TakeoffDatum As UnitTakeoffData In Parameters.TakeoffData

            Select Case TakeoffDatum.Name
                Case "NumberWide"
                    Dim intNumberWide As Integer = Convert.ToInt32(TakeoffDatum.NumericValue)

                    'See if there is a corresponding answer for the layout question
                    For Each Que As Question In Parameters.WindowSet.LayoutQuestions
                        ' Only the first NumberWide layout question is examined. The Exit For
                        ' statements below end the search even when no answer matches.
                        If Que.LayoutQuestionType = LayoutQuestionTypes.NumberWide Then
                            If Que.Answers Is Nothing Then
                                Exit For
                            End If
                            'PDTS bug #466
                            For Each Ans As Answer In Que.Answers
                                If Ans.FloatValue = intNumberWide Then
                                    ' A hidden answer is not applied. AppliedNumberWide is
                                    ' still set when the matching answer was already current.
                                    If Not Que.CurrentAnswer Is Ans AndAlso Ans.Visible Then
                                        Parameters.WindowSet.TrackLayoutQuestionChange(Que, Ans, AnsweredBy.Program)
                                    End If
                                    If Que.CurrentAnswer.FloatValue = intNumberWide Then
                                        Parameters.AppliedNumberWide = True
                                    End If
                                    ' Only the first answer with a matching value is used.
                                    Exit For
                                End If
                            Next
                            'Finished with Number Wide
                            Exit For
                        End If
                    Next

            End Select
        Next
    End Sub

    'PDTS #425 - v.6.0
    '====================================================================================================
    ' PK.Windowset.BeforeStackingRulesDisplayed
    '====================================================================================================
    Public Overridable Sub BeforeStackingRulesDisplayed2(ByVal Params As BeforeStackingRulesDisplayedParameters)
        If Not Params.LowerWindowset Is Nothing Then
            'The LowerWindowset is the base windowset for match lower. This event figures out whether match lower is enabled
            'sets the default stacking type if match lower is available, and sets the new windowset's number wide
            'equal to the base windowset's if necessary.

            'Start with match lower disabled if there's less than two wide.
            If Params.LowerWindowset.NumberWide < 2 Then
                Params.EnableMatchLowerStacking = False
                GoTo EarlyExit
            End If

            Select Case Params.NewWindowSet.Shape
                Case WindowTypes.Single, _
                WindowTypes.SingleBow, _
                WindowTypes.SingleStorm, _
                WindowTypes.SingleBowStorm, _
                WindowTypes.SingleWithGarage, _
                WindowTypes.SingleRound, _
                WindowTypes.SingleGarage, _
                WindowTypes.SingleSpecialShape
                    'continue...
                Case Else
                    'these shapes are not supported for match lower...
                    Params.EnableMatchLowerStacking = False
                    GoTo EarlyExit
            End Select

            Dim numberWide As Integer = Params.LowerWindowset.NumberWide
            Dim xCoords As New List(Of Single)
            Dim windowWidths As New List(Of Single)
            Dim mullWidths As New List(Of Single)
            Dim xSymmetry As Boolean = False


            For Each window As WeltaRia.AWindow In Params.LowerWindowset.Windows
                xCoords.Add(window.StartX)
                windowWidths.Add(window.Width)
            Next

            For Each mull As Mull In Params.LowerWindowset.Mulls
                mullWidths.Add(mull.Width)
            Next

            'PDTS 1502
            xSymmetry = True
            ' Element x is compared with its mirror from the end, in the order of the Windows
            ' collection. Widths 30, 24, 30 are symmetric, while 30, 24, 28 are not. Mull
            ' widths get the same test below.
            For x As Integer = 0 To windowWidths.Count - 1
                If Not windowWidths(x) = windowWidths(windowWidths.Count - 1 - x) Then
                    xSymmetry = False
                End If
            Next 'Next x coordinate (x)
            For m As Integer = 0 To mullWidths.Count - 1
                If Not mullWidths(m) = mullWidths(mullWidths.Count - 1 - m) Then
                    xSymmetry = False
                End If
            Next 'Next mull (m)
            ' This check can only turn match lower off and never turns it on.
            If xSymmetry = False Then
                Params.EnableMatchLowerStacking = False
            End If
        End If

EarlyExit:
        'Fix illegal settings
        If Not Params.EnableMatchLowerStacking And Params.StackingType = StackingTypes.Lower Then
            Params.StackingType = StackingTypes.Auto
        End If
        If Params.StackingType = StackingTypes.Auto And Params.EnableMatchLowerStacking Then
            Params.StackingType = StackingTypes.Lower
        End If

        If Params.StackingType = StackingTypes.Lower Then
            'Adjust new windowset's wide to match upper windowset's wide
            Dim upperWidth As Integer = -1
            ' The width comes from LowerWindowset first and from UpperWindowset only when
            ' there is no lower one. A value of -1 means neither exists, and nothing is
            ' answered.
            If Not IsNothing(Params.LowerWindowset) Then
                upperWidth = Params.LowerWindowset.NumberWide
            ElseIf Not IsNothing(Params.UpperWindowset) Then
                upperWidth = Params.UpperWindowset.NumberWide
            End If

            If upperWidth > 0 AndAlso upperWidth <> Params.NewWindowSet.NumberWide Then
                'Answer  "Number Wide" question in the new windowset
                Dim uw As Single = upperWidth
                Dim que As Question = Params.NewWindowSet.LayoutQuestions("Number Wide")
                ' If "Number Wide" is visible but has no visible answer equal to the width,
                ' nothing changes, and "Custom Number Wide" is not tried.
                If Not que Is Nothing AndAlso que.Visible Then
                    For Each ans As Answer In que.Answers
                        If ans.Visible And ans.FloatValue = uw Then
                            Params.NewWindowSet.TrackLayoutQuestionChange(que, ans, AnsweredBy.Program)
                            ' AnsweredBy is set again after tracking, so the question always
                            ' reads as answered by the program.
                            que.AnsweredBy = AnsweredBy.Program
                        End If
                    Next
                Else
                    que = Params.NewWindowSet.LayoutQuestions("Custom Number Wide")
                    If Not que Is Nothing AndAlso que.Visible Then
                        Params.NewWindowSet.TrackLayoutQuestionChange(que, uw, AnsweredBy.Program)
                        que.AnsweredBy = AnsweredBy.Program
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This function is triggered during the stacking of windowsets. 
    ''' It is called before a window is stacked.
    ''' </summary>
    ''' <returns>A Boolean indicating whether the stack should be cancelled</returns>
    ''' <remarks>Returning false will cancel the stack</remarks>
    Public Overridable Function BeforeApplyStackingPoints(ByVal Params As BeforeApplyStackingPointsParameters) As Boolean
        'Make sure that number wide is valid for the current unit
        'if not then cancel the stack. It would be better to clean this up
        'based off of shape / number wide connection...

        '     -1 because the stack points collection is based upon 0 as a start point
        'PDTS 1419
        Dim numberWide As Single = Params.StackingPoints.Count - 1

        'Get the number wide question
        Dim que As Question = Params.UpperWindowset.LayoutQuestions("Number Wide")

        'Does it exist?
        If Not (que Is Nothing) Then
            Dim validAns As Boolean = False

            'Check the existing answers to the question, finding the answer whose value is equal to the current number wide (minus 1)
            For Each ans As Answer In que.Answers

                ' Hidden answers do not count as valid, even when their value matches.
                If ans.Visible And ans.FloatValue = numberWide Then
                    validAns = True
                    Exit For
                End If

            Next

            'Cancel the stacking if we do not have a valid number wide
            If Not validAns Then
                Params.CancelMessage = String.Format(DataAccess.GetStandardPKMessageTranslation(501, "This unit does not support a {0} of {1}"), que.DisplayName, numberWide.ToString())
                ' Returning False cancels the stack and shows CancelMessage. The text uses
                ' message 501, falling back to the literal given.
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' This event executes just before stacking takes effect
    ''' </summary>
    ''' <param name="existingCommon">The existing Common object about to be attached to the Windowset</param>
    ''' <param name="newWS">The Windowset that is being created from the stacking operation</param>
    ''' <remarks></remarks>
    Public Overridable Sub StackingScriptBeforeLayout(ByVal existingCommon As WeltaRia.MIREVELCommon, ByVal newWS As AWindowset)
        'Bug #1022
        For Each Que As Question In newWS.LayoutQuestions
            ' Only visible, unlocked, multiple choice questions are touched. A blank current
            ' answer is hidden before ValidateCurrentAnswer runs, so the revalidation sees it
            ' as not visible.
            If Que.IsMultiChoice AndAlso Que.Visible AndAlso Not Que.Locked Then
                Dim CurAns As Answer = Que.CurrentAnswer
                If CurAns IsNot Nothing AndAlso CurAns.IsBlankAnswer Then
                    CurAns.Visible = False
                    Que.ValidateCurrentAnswer()
                End If
            End If
        Next
    End Sub

    Public Overridable Sub GetBuildMoreInfo(ByVal Params As BuildMoreParameters)

    End Sub

#End Region

End Class
