' Forwards the host application's events for grilles, wrapping, initial setup, mulling, rooms and
' window sets to handler classes in separate PK libraries, each picked by a library ID and class
' name and called by a function name string through RunPKLibraryClassFunction. Most overrides that
' also call the base run MyBase first, so the handler sees and can adjust the base result;
' CalcRoomLimitations runs the handler before the base, and many overrides call only the handler.
' Functions return whatever the handler returns, converted to the declared return type, so a
' handler that returns Nothing yields Nothing, False or zero to the caller. The handler name
' usually matches the overriding method, but overloads and a few others use distinct strings.
Imports System.Reflection
Imports ZALDETIA.CommonLibrary.Brands
Imports WeltaRia.Data


Partial Public Class Library
    Inherits VSALibrary

#Region " Constants "

#End Region

#Region " Grille Questions "

    Public Sub GrilleAppQuestionChangeLogic(ByVal oGA As AGrilleApp, ByVal changedquestion As Question, ByVal origquestion As Question)
        ' The argument array is sized from this method's own parameter count through reflection,
        ' so it holds three slots; adding a parameter to the signature grows the array, and the
        ' slots below must be filled to match.
        Dim oParams() As ParameterInfo = MethodBase.GetCurrentMethod.GetParameters()
        Dim functionParams(oParams.Length - 1) As Object
        ' Handlers receive the arguments as changed question, original question, grille app, which
        ' is not the order of this method's parameters, so the library function must expect that
        ' order.
        functionParams(0) = changedquestion
        functionParams(1) = origquestion
        functionParams(2) = oGA
        ' The Before handler runs first and gets the same array object the After handler will get.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, _
            PKLib_QuestionFilteringLibraryClassName, _
            "BeforeGrilleAppQuestionChangeLogic", _
            functionParams)
        ' The slots are refilled because the Before handler holds a reference to the array and may
        ' have replaced its entries; resetting them makes the After handler see the original three
        ' arguments.
        functionParams(0) = changedquestion
        functionParams(1) = origquestion
        functionParams(2) = oGA
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, _
            PKLib_QuestionFilteringLibraryClassName, _
            "AfterGrilleAppQuestionChangeLogic", _
            functionParams)
    End Sub


#End Region

    ''' <summary>
    ''' Runs the Before and After standard number handlers with the pattern and glass index, reusing
    ''' one two-slot array for both calls.
    ''' </summary>
    Public Function GetGrillePatternStandardNum(ByVal SourceGP As AGrillePattern, ByVal GlassIndex As Integer) As Object
        Dim functionParams(1) As Object

        functionParams(0) = SourceGP
        functionParams(1) = GlassIndex
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "BeforeGetGrillePatternStandardNum", functionParams)

        ' Both slots are rewritten so that anything the Before handler stored in the shared array
        ' does not reach the After handler.
        functionParams(0) = SourceGP
        functionParams(1) = GlassIndex
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "AfterGetGrillePatternStandardNum", functionParams)

        'The return value is not used to modify the standard number like most other functions this has been copied from,
        'so always return true to meet the function return code requirement.
        Return True

    End Function

#Region " Sashless Question "

    Public Sub BeforeWrappingQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal wrapping As VSAWrapping)

        Dim sMethodName As String
        Dim functionParams() As Object
        Dim oParams() As ParameterInfo


        ' The array length comes from this method's parameter count through reflection, three
        ' here, matching the three slots filled below.
        oParams = MethodBase.GetCurrentMethod.GetParameters()
        ReDim functionParams(oParams.Length - 1)
        ' The handler is looked up by this method's own name, so renaming the method changes which
        ' library function is called.
        sMethodName = MethodBase.GetCurrentMethod.Name

        functionParams(0) = NewQuestion
        functionParams(1) = OldQuestion
        functionParams(2) = wrapping
        ' Arguments are passed in new question, old question, wrapping order, matching the
        ' declared parameter order.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, sMethodName, _
                                  functionParams)

    End Sub

    Public Sub AfterWrappingQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal wrapping As VSAWrapping)

        Dim sMethodName As String
        Dim functionParams() As Object
        Dim oParams() As ParameterInfo


        oParams = MethodBase.GetCurrentMethod.GetParameters()
        ReDim functionParams(oParams.Length - 1)
        ' As in the Before method, the handler name is taken from the method name at run time, so
        ' this calls the library's AfterWrappingQuestionChangeLogic.
        sMethodName = MethodBase.GetCurrentMethod.Name

        functionParams(0) = NewQuestion
        functionParams(1) = OldQuestion
        functionParams(2) = wrapping
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, sMethodName, _
                                  functionParams)

    End Sub


#End Region

#Region "Initial Setup"

    Public Overrides Function ModifyBrandList(ByVal lBrands As ZALDETIA.CommonLibrary.Brands.BrandList) As ZALDETIA.CommonLibrary.Brands.BrandList
        ' The base list is built first and only that result reaches the handler; the original
        ' lBrands is not passed on.
        Dim modifiedBrands As ZALDETIA.CommonLibrary.Brands.BrandList = MyBase.ModifyBrandList(lBrands)
        ' The handler's return value is returned as it is, so if the handler returns Nothing the
        ' caller gets Nothing instead of the base list.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "ModifyBrandList", modifiedBrands)
    End Function

    Public Overrides Sub FromProductListSelectionsBeforeLayoutQuestions( _
        ByVal parameters As FromProductListSelectionsParameters)
        ' Base processing runs first so the handler can see and override what the base placed in
        ' the shared parameters object.
        MyBase.FromProductListSelectionsBeforeLayoutQuestions(parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, _
            "FromProductListSelectionsBeforeLayoutQuestions", _
            parameters)
    End Sub

    Public Overrides Sub FromProductListSelectionsAfterProductSelection( _
        ByVal parameters As FromProductListSelectionsParameters)
        ' Results travel back through the parameters object, because neither the base nor the
        ' handler result is returned here.
        MyBase.FromProductListSelectionsAfterProductSelection(parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, _
            "FromProductListSelectionsAfterProductSelection", _
            parameters)
    End Sub

    Public Overrides Sub FromTakeoffBeforeGenerateUnit( _
        ByVal Parameters As FromTakeoffBeforeGenerateUnitParameters)
        ' The handler sees the parameters after the base has worked on them.
        MyBase.FromTakeoffBeforeGenerateUnit(Parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, _
            "FromTakeoffBeforeGenerateUnit", _
            Parameters)
    End Sub

    Public Overrides Sub FromTakeoffBeforeLayoutQuestions( _
        ByVal Parameters As FromTakeoffBeforeLayoutQuestionsParameters)
        MyBase.FromTakeoffBeforeLayoutQuestions(Parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, _
            "FromTakeoffBeforeLayoutQuestions", _
            Parameters)
    End Sub

    Public Overrides Sub FromTakeoffAfterProductSelection( _
        ByVal Parameters As FromTakeoffAfterProductSelectionParameters)
        ' Unlike the other FromTakeoff and FromProductList hooks, this one goes to the dimension
        ' logic library instead of initial setup.
        MyBase.FromTakeoffAfterProductSelection(Parameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, _
            PKLib_DimensionLogicLibraryClassName, _
            "FromTakeoffAfterProductSelection", _
            Parameters)
    End Sub

    Public Overrides Function ModifyProductTree(ByVal tree As TreeNodeList, ByVal LowerWSID As Integer) As WeltaRia.Data.TreeNodeList
        ' No base call is made, so the tree returned is exactly what the handler returns, with
        ' LowerWSID passed as a second argument.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "ModifyProductTree", tree, LowerWSID)
    End Function

    Public Overrides Function ModifyWindowSetImagesList(ByVal wsImages As WindowSetImagesList, ByVal LowerWSID As Integer) As WeltaRia.Data.WindowSetImagesList
        ' Like ModifyProductTree, the handler alone decides the returned list and no base call is
        ' made.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "ModifyWindowSetImagesList", wsImages, LowerWSID)
    End Function

    Public Overrides Sub GetOverrideDimensionAnswerMapping(ByVal Parameters As OverrideMappingDimensionAnswerParameters)
        ' The base mapping is filled in first; the handler may then override entries on the same
        ' parameters object.
        MyBase.GetOverrideDimensionAnswerMapping(Parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, "GetOverrideDimensionAnswerMapping", Parameters)
    End Sub

    ''' <summary>
    ''' Maps the caller's library ID to the class name of that library, then calls the named
    ''' function there; an unknown ID calls nothing and returns Nothing.
    ''' </summary>
    Public Overrides Function RunCustomPKFunction(ByVal parameters As RunCustomPKFunctionParams) As Object
        Dim libraryID As Integer = parameters.LibraryID
        Dim ClassName As String = String.Empty
        Dim runFunc As Boolean = True
        ' Each case pairs an ID with its class name, so a new library needs its own case here or
        ' calls to it fall into Case Else.
        Select Case libraryID
            Case PKLib_InitialSetupLibraryID
                ClassName = PKLib_InitialSetupLibraryClassName
            Case PKLib_QuestionFilteringLibraryID
                ClassName = PKLib_QuestionFilteringLibraryClassName
            Case PKLib_DimensionLogicLibraryID
                ClassName = PKLib_DimensionLogicLibraryClassName
            Case PKLib_DrawingLogicLibraryID
                ClassName = PKLib_DrawingLogicLibraryClassName
            Case PKLib_LimitationsLibraryID
                ClassName = PKLib_LimitationsLibraryClassName
            Case PKLib_DescriptionLibraryID
                ClassName = PKLib_DescriptionLibraryClassName
            ' This ID is matched as a literal number rather than a named constant, and selects the
            ' pricing class name.
            Case 235
                ClassName = PKLib_PricingLibraryClassName
            Case PKLib_BillOfMaterialsLibraryID
                ClassName = PKLib_BillOfMaterialsLibraryClassName
            ' Also a literal ID, selecting the unit testing class name.
            Case 250
                ClassName = PKLib_UnitTestingLibraryClassName
            ' The custom shared functions library (035's CSSharedFunctions).
            Case PKLib_CustomSharedFunctionsLibraryID
                ClassName = PKLib_CustomSharedFunctionsLibraryClassName
            Case Else
                ' Clearing the flag skips the call, so an unmatched ID returns Nothing without
                ' raising an error.
                runFunc = False
        End Select
        If runFunc Then
            Return RunPKLibraryClassFunction(libraryID, _
                ClassName, _
                parameters.FunctionName, _
                CType(parameters.Parameters(), Object()))
        End If
        Return Nothing
    End Function

#End Region

    Public Overrides Sub GetNomenclatureSearchSettings(ByVal parameters As GetNomenclatureSearchSettingsParams)
        MyBase.GetNomenclatureSearchSettings(parameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
            PKLib_InitialSetupLibraryClassName, _
            "GetNomenclatureSearchSettings", _
            parameters)
    End Sub


#Region " 3D Window Image "

    ''' <summary>
    ''' The dictionary of image parameters comes straight from the drawing logic handler with no
    ''' base call.
    ''' </summary>
    Public Overrides Function Get3DImageParameters(ByVal param As Get3DImageParametersParam) As System.Collections.Generic.Dictionary(Of String, Object)
        Return RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
             "Get3DImageParameters", param)
    End Function
#End Region

#Region " [Unused] "

    Public Overrides Function ConstructLook(ByVal parameters As ConstructLookParameters) As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection)
        ' TryCast gives Nothing, not an exception, when the handler returns Nothing or an object
        ' of another type.
        Return TryCast(RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "ConstructLook", parameters), ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection))
    End Function

    Public Overrides Function ConstructBaseLook(ByVal parameters As ConstructBaseLookParameters) As ABaseLook
        ' As with ConstructLook, a wrong type or Nothing from the handler gives Nothing.
        Return TryCast(RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "ConstructBaseLook", parameters), ABaseLook)
    End Function

    Public Overrides Sub BeforeStackingRulesDisplayed2(ByVal Params As BeforeStackingRulesDisplayedParameters)
        ' Base display logic runs first, then the initial setup handler.
        MyBase.BeforeStackingRulesDisplayed2(Params)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "BeforeStackingRulesDisplayed2", Params)
    End Sub

    Public Overrides Function BeforeApplyStackingPoints(ByVal Params As BeforeApplyStackingPointsParameters) As Boolean
        ' The handler's result is converted to Boolean, so a Nothing result gives False.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "BeforeApplyStackingPoints", Params)
    End Function

    Public Overrides Sub StackingBeforeCopyQuestions(ByVal Params As StackingBeforeCopyQuestionsParameters)
        ' Only the question filtering handler runs here; no base call is made.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "StackingBeforeCopyQuestions", Params)
    End Sub

#End Region

#Region " Mulling "

    Public Overrides Sub GetMullingSiteSettings(ByVal Params As GenerateMullingSitesParameters)
        ' Settings are passed back through the Params object, since this is a Sub.
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "GetMullingSiteSettings", Params)
    End Sub

    Public Overrides Function GenerateMullingSites(ByVal Params As GenerateMullingSitesParameters) As MullingSiteList
        ' The site list comes straight from the dimension logic handler with no base call.
        Return RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "GenerateMullingSites", Params)
    End Function

    Public Overrides Sub MullCopyWindowsetSetup(ByVal Params As MullCopyWindowsetParameters)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "MullCopyWindowsetSetup", Params)
    End Sub

    Public Overrides Sub MullCopyWindowSetup(ByVal Params As MullCopyWindowParameters)
        ' The handler is the only step; it works on the shared Params object.
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "MullCopyWindowSetup", Params)
    End Sub

    Public Overrides Function CanMullAndCopyWindow(ByVal Params As CanWindowBeCopiedParameters) As Boolean
        ' A Nothing result converts to False, so mulling and copying is refused when the handler
        ' returns nothing.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "CanMullAndCopyWindow", Params)
    End Function

    Public Overrides Sub DrawXForWindowCopy(ByVal sourceWindow As AWindow)
        ' The base drawing runs first, then the drawing logic handler works on the same source
        ' window.
        MyBase.DrawXForWindowCopy(sourceWindow)
        RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
            "DrawXForWindowCopy", sourceWindow)
    End Sub

    Public Overrides Sub ClearXForWindowCopy(ByVal sourceWindows As WindowList)
        ' Base clearing runs before the handler, matching the order in DrawXForWindowCopy.
        MyBase.ClearXForWindowCopy(sourceWindows)
        RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
            "ClearXForWindowCopy", sourceWindows)
    End Sub

    Public Overrides Function EnableCopyAndMullSingleUnit(ByVal param As EnableCopyAndMullSingleUnitParams) As Boolean
        ' A Nothing from the handler converts to False.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "EnableCopyAndMullSingleUnit", param)
    End Function

    Public Overrides Sub GetWindowsetIDForCopyAndMullSingleUnit(ByVal param As GetWindowsetIDForCopyAndMullSingleUnitParams)
        MyBase.GetWindowsetIDForCopyAndMullSingleUnit(param)
        ' The base sets its window set ID in param first; the handler may replace it.
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "GetWindowsetIDForCopyAndMullSingleUnit", param)
    End Sub

#Region " Mull Question Logic "

    Public Overrides Sub InitializeMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        ' Arguments are passed as mull, window group, window set.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
            "InitializeMull", mull, wg, wset)
    End Sub

    Public Overrides Sub BeforeChangeMullType(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        ' The old mull comes before the new one in the handler's argument list.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
            "BeforeChangeMullType", OldMull, NewMull, wg, wset)
    End Sub

    Public Overrides Sub BeforeChangeMullOption(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
            "BeforeChangeMullOption", OldMull, NewMull, wg, wset)
    End Sub

    Public Overrides Sub BeforeChangeMullWidth(ByVal OldMull As Mull, ByVal NewMull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
            "BeforeChangeMullWidth", OldMull, NewMull, wg, wset)

    End Sub

    ''' <summary>
    ''' This overload and the next one share a method name, so each calls a differently named
    ''' handler, ending in WG for window groups and WS for window sets, to keep them apart in the
    ''' library.
    ''' </summary>
    Public Overrides Sub BeforeMullQuestionChange(ByVal windowgroup As AWindowGroup, ByVal mull As Mull, ByVal NewQuestion As ExtensibleMullQuestion, ByVal OldQuestion As ExtensibleMullQuestion)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
             "BeforeMullQuestionChangeWG", windowgroup, mull, NewQuestion, OldQuestion)
    End Sub

    Public Overrides Sub BeforeMullQuestionChange(ByVal windowset As AWindowset, ByVal mull As Mull, ByVal NewQuestion As ExtensibleMullQuestion, ByVal OldQuestion As ExtensibleMullQuestion)
        ' The window set overload; the handler gets the window set where the other overload passes
        ' a window group.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
             "BeforeMullQuestionChangeWS", windowset, mull, NewQuestion, OldQuestion)
    End Sub

#End Region

#End Region

#Region " Room Library Functions "

    Public Overrides Sub AfterRegenerateMulls(ByVal Params As AfterRegenerateMullsParameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "AfterRegenerateMulls", Params)
    End Sub

    Public Overrides Function BuildRoomWalls(ByVal room As ARoom) As Boolean
        ' The handler's result becomes the Boolean returned, with Nothing giving False.
        Return RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "BuildRoomWalls", room)
    End Function

    Public Overrides Sub BeforeRoomQuestionsDisplayed(ByVal room As ARoom)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "BeforeRoomQuestionsDisplayed", room)
    End Sub

    Public Overrides Sub BeforeRoomQuestionChange(ByVal Room As ARoom, ByVal NewQuestion As Question, ByVal OldQuestion As Question)
        ' Arguments are passed as room, new question, old question.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
        "BeforeRoomQuestionChange", Room, NewQuestion, OldQuestion)
    End Sub

    Public Overrides Sub AfterRoomQuestionChange(ByVal Room As ARoom, ByVal NewQuestion As Question, ByVal OldQuestion As Question)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
        "AfterRoomQuestionChange", Room, NewQuestion, OldQuestion)
    End Sub

    Public Overrides Function GetSunroomConfigurationLeadTimes(ByVal Room As ARoom, ByRef LeadTime As Integer, ByRef PurchasingLeadTime As Integer) As Boolean
        ' LeadTime and PurchasingLeadTime are passed to the handler as values in the argument list
        ' alongside the room.
        Return RunPKLibraryClassFunction(PKLib_DescriptionLibraryID, PKLib_DescriptionLibraryClassName, _
                                         "GetSunroomConfigurationLeadTimes", Room, LeadTime, PurchasingLeadTime)
    End Function

    Public Overrides Sub CalcRoomLimitations(ByVal room As ARoom)
        ' The limitations handler runs before the base, the reverse of the order used by most
        ' other overrides here.
        RunPKLibraryClassFunction(PKLib_LimitationsLibraryID, PKLib_LimitationsLibraryClassName, "CalcRoomLimitations", room)
        MyBase.CalcRoomLimitations(room)
    End Sub

    Public Overrides Sub BeforeSunroomCalculateBOM(ByVal TargetRoom As ARoom)
        ' The bill of materials handler runs with no base call; it is the only work done before
        ' the calculation.
        RunPKLibraryClassFunction(PKLib_BillOfMaterialsLibraryID, PKLib_BillOfMaterialsLibraryClassName, _
            "BeforeSunroomCalculateBOM", TargetRoom)
    End Sub

    Public Overrides Sub AfterSunroomCalculateBOM(ByVal TargetRoom As ARoom)
        RunPKLibraryClassFunction(PKLib_BillOfMaterialsLibraryID, PKLib_BillOfMaterialsLibraryClassName, _
            "AfterSunroomCalculateBOM", TargetRoom)
    End Sub

    Public Overrides Function GetAvailableRoomDrawings(ByVal Room As ARoom) As DrawingSectionList
        ' The list of drawing sections comes straight from the drawing logic handler.
        Return RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
            "GetAvailableRoomDrawings", Room)
    End Function

    Public Overrides Sub DrawRoom(ByVal Room As ARoom, ByVal DrawingSection As DrawingSection)
        RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
            "DrawRoom", Room, DrawingSection)
    End Sub

    Public Overrides Sub GetDimensionPreviewMinMaxValues(ByVal param As GetDimensionPreviewMinMaxValuesParameters)
        ' Minimum and maximum values are exchanged through the param object.
        RunPKLibraryClassFunction(PKLib_LimitationsLibraryID, PKLib_LimitationsLibraryClassName, "GetDimensionPreviewMinMaxValues", param)
    End Sub

#End Region

#Region " WindowSet Library Functions "

    Public Overrides Sub BeforeWindowSetInitialize(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "BeforeWindowSetInitialize", windowset)
    End Sub

    Public Overrides Sub AfterWindowSetInitialize(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "AfterWindowSetInitialize", windowset)
    End Sub

    Public Overrides Sub BeforeLayoutQuestionChange(ByVal windowset As AWindowset, ByVal question As Question, ByVal tempquestion As Question)
        ' The windowset, the question and the temporary question are passed in that order.
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "BeforeLayoutQuestionChange", windowset, question, tempquestion)
    End Sub

    Public Overrides Sub AfterLayoutQuestionChange(ByVal windowset As AWindowset, ByVal question As Question, ByVal tempquestion As Question)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "AfterLayoutQuestionChange", windowset, question, tempquestion)
    End Sub

    Public Overrides Sub BeforeWindowSetApplyLayoutChanges(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "BeforeWindowSetApplyLayoutChanges", windowset)
    End Sub

    Public Overrides Sub AfterWindowSetApplyLayoutChanges(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
            "AfterWindowSetApplyLayoutChanges", windowset)
    End Sub

    Public Overrides Sub BeforeWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, _
        ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        ' Dimension change hooks go to the dimension logic library, not initial setup like the
        ' layout hooks above.
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "BeforeWindowSetDimensionChangeLogic", NewDimension, OldDimension, windowset)
    End Sub

    Public Overrides Sub AfterWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, _
        ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "AfterWindowSetDimensionChangeLogic", NewDimension, OldDimension, windowset)
    End Sub

    Public Overrides Sub BeforeWindowSetFillWindows(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "BeforeWindowSetFillWindows", windowset)
    End Sub

    Public Overrides Sub AfterWindowSetFillWindows(ByVal windowset As AWindowset)
        ' The stack range is set before the handler runs, so the handler sees it and can change
        ' it; for StartX 0, EndY 60 and Width 36 the range is built from 0, 60, 36 and 60, with
        ' EndY given for both the second and fourth values.
        windowset.StackRange = New Range(windowset.StartX, windowset.EndY, windowset.Width, windowset.EndY)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "AfterWindowSetFillWindows", windowset)
    End Sub

    Public Overrides Sub BeforeWindowSetGrowSizeChanged(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "BeforeWindowSetGrowSizeChanged", windowset)
    End Sub

    Public Overrides Sub AfterWindowSetGrowSizeChanged(ByVal windowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
            "AfterWindowSetGrowSizeChanged", windowset)
    End Sub

    Public Overrides Function GetSizingDimensionOrder(ByVal WindowSet As AWindowset) As Integer
        ' The handler name ends in WindowSet, and a Nothing result converts to an order of zero.
        Return RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "GetSizingDimensionOrderWindowSet", WindowSet)
    End Function

    Public Overrides Sub DrawWindowset(ByVal SourceWindowset As AWindowset)
        RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, "DrawWindowset", SourceWindowset)
    End Sub

    Public Overrides Sub DrawWindowset(ByVal SourceWindowset As AWindowset, ByVal DrawSection As Integer)
        ' This overload calls a differently named handler, IndexedDrawWindowset, and passes the
        ' section number as a second argument, so the library can tell the two draw calls apart.
        RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, "IndexedDrawWindowset", SourceWindowset, DrawSection)
    End Sub

#End Region

End Class
