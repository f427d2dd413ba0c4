' Routes the host's hooks for windows, window groups, windowsets and mulls to separate PK library
' classes. Every method here calls RunPKLibraryClassFunction with a library ID, that library's
' class name, a method name given as a string literal, and the arguments packed into an Object
' array. The ID and class name pair picks the handling library: initial setup, unit testing,
' dimension logic, question filtering, drawing logic, bill of materials or description. Results
' come back untyped and each method converts them its own way, with CInt, CBool, CStr, ToString,
' CType or no explicit conversion. Several Before/After pairs bracket a host operation, and a few
' overrides run the MyBase behaviour before the library hook. The compiler does not check the
' string names, so they must match the library-side methods exactly.
Imports System
Imports System.Windows.Forms

Partial Public Class Library
    Inherits VSALibrary

#Region " PK Library Constants "

    ''Drawing -  Using DrawingLogic Library for now

#End Region

#Region "Initial Setup Libary Methods"

    Public Overrides Sub BeforeSyncWindowSetData(ByVal Params As SyncWindowSetDataParameters)
        ' Passes the whole parameters object and reads nothing back, so any effect the initial
        ' setup library has must go through Params or other shared state.
        Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "BeforeSyncWindowSetData", New Object() {Params})
    End Sub

    Public Overrides Sub AfterSyncWindowSetData(ByVal Params As SyncWindowSetDataParameters)
        ' Counterpart of BeforeSyncWindowSetData, routed to the same initial setup library with
        ' the same parameters type.
        Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "AfterSyncWindowSetData", New Object() {Params})
    End Sub

    Public Overrides Sub OverrideSeriesChangeMapping(ByVal args As OverrideSeriesChangeMappingParameters)
        ' Also routed to the initial setup library. Nothing is returned, so the args object is the
        ' only channel back to the caller.
        Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "OverrideSeriesChangeMapping", New Object() {args})
    End Sub
#End Region

#Region " UnitTesting Library Methods "

    ''' <summary>
    ''' This method always returns True, whatever the unit testing library does, because the
    ''' library's return value is discarded. The library cannot refuse dimension selection through
    ''' this result, and any effect it has must go through oParams.
    ''' </summary>
    Public Overrides Function SelectUnitTestDimensions(ByVal oParams As SelectUnitTestDimensionsParameters) As Boolean
        Me.RunPKLibraryClassFunction(PKLib_UnitTestingLibraryID, PKLib_UnitTestingLibraryClassName, _
                        "SelectUnitTestDimensions", _
                        New Object() {oParams})
        Return True
    End Function

#End Region

#Region " Dimension Logic Library Methods "

    Public Overrides Function GetCallSizeGrid(ByVal Params As GetCallSizeGridParameters) As AnswerGrid
        ' Only Params.Windowset is forwarded, not the whole parameters object, so the library
        ' method gets a windowset as its single argument. Its result is returned as the AnswerGrid
        ' with no explicit conversion, unlike the CInt, CBool and CStr calls used elsewhere here.
        Return Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID,
                                            PKLib_DimensionLogicLibraryClassName,
                                            "GetCallSizeGrid", _
                                            New Object() {Params.Windowset})
    End Function

    ''' <summary>
    ''' This sits in the dimension logic region, but question change hooks go to the question
    ''' filtering library; only the dimension change hooks below use the dimension logic library.
    ''' Arguments are sent as new question, old question, window, and the library method must take
    ''' them in that order.
    ''' </summary>
    Public Overrides Sub BeforeWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "BeforeWindowQuestionChangeLogic", _
                                     New Object() {NewQuestion, OldQuestion, window})
    End Sub

    ''' <summary>
    ''' Same routing and argument order as BeforeWindowQuestionChangeLogic, for the After side of a
    ''' question change.
    ''' </summary>
    Public Overrides Sub AfterWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "AfterWindowQuestionChangeLogic", _
                                     New Object() {NewQuestion, OldQuestion, window})
    End Sub

    ''' <summary>
    ''' Dimension change hooks go to the dimension logic library, with arguments ordered new
    ''' dimension, old dimension, window, mirroring the question hooks above.
    ''' </summary>
    Public Overrides Sub BeforeWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                     "BeforeWindowDimensionChangeLogic", _
                                     New Object() {NewDimension, OldDimension, window})
    End Sub

    ''' <summary>
    ''' After counterpart of BeforeWindowDimensionChangeLogic, with the same library and argument
    ''' order.
    ''' </summary>
    Public Overrides Sub AfterWindowDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                     "AfterWindowDimensionChangeLogic", _
                                     New Object() {NewDimension, OldDimension, window})
    End Sub

    Public Overrides Function BeforeWindowTransform(ByVal window As AWindow, ByRef NewTemplates As WindowTemplateCombo, ByVal OldTemplates As WindowTemplateCombo) As Boolean
        ' The array is held in a local so its second slot can be read back after the call.
        ' NewTemplates is ByRef, and this is the path by which a combo chosen by the library
        ' reaches the caller.
        Dim oParameters As Object() = New Object() {window, NewTemplates, OldTemplates}
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "BeforeWindowTransform", _
                                     oParameters)
        ' Copies whatever the library left in slot 1 back into the ByRef parameter. Example: if
        ' the library stores a different WindowTemplateCombo in args(1), the caller's NewTemplates
        ' now refers to that combo; if it leaves the slot alone, NewTemplates is reassigned the
        ' combo it already held. A slot holding a non-WindowTemplateCombo makes CType throw
        ' InvalidCastException, while Nothing passes through as Nothing.
        NewTemplates = CType(oParameters(1), WindowTemplateCombo)
        ' Always returns True regardless of the library, so this hook never cancels the transform
        ' through its return value.
        Return True
    End Function

    Public Overrides Sub AfterWindowTransform(ByVal window As AWindow, ByVal NewTemplates As WindowTemplateCombo, ByVal OldTemplates As WindowTemplateCombo)
        ' Unlike the Before hook, NewTemplates is ByVal here and nothing is read back from the
        ' array, so the library cannot swap the combo at this stage.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "AfterWindowTransform", _
                                     New Object() {window, NewTemplates, OldTemplates})

    End Sub

#End Region

#Region " Question Filtering Library Methods "

    Public Overrides Sub OverrideAnswerDisplayPropertiesWindowAnswer(ByVal param As OverrideAnswerDisplayPropertiesWindowAnswerParam)
        ' All answer display overrides go to the question filtering library and return nothing.
        ' Any display change the library makes has to be applied to the param object it receives.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "OverrideAnswerDisplayPropertiesWindowAnswer", _
                                     New Object() {param})
    End Sub

    Public Overrides Sub OverrideAnswerDisplayPropertiesWrappingAnswer(ByVal param As OverrideAnswerDisplayPropertiesWrappingAnswerParam)
        ' Same pattern for wrapping answers: param is the sole input and output channel.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "OverrideAnswerDisplayPropertiesWrappingAnswer", _
                                     New Object() {param})
    End Sub

    Public Overrides Sub OverrideAnswerDisplayPropertiesGrilleAppPattern(ByVal param As OverrideAnswerDisplayPropertiesGrilleAppPatternParam)
        ' Grille pattern variant of the same pass-through to the question filtering library.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "OverrideAnswerDisplayPropertiesGrilleAppPattern", _
                                     New Object() {param})
    End Sub

    Public Overrides Sub OverrideAnswerDisplayPropertiesGrilleAppAnswer(ByVal param As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam)
        ' Grille application answer variant of the same pass-through.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "OverrideAnswerDisplayPropertiesGrilleAppAnswer", _
                                     New Object() {param})
    End Sub

    Public Overrides Sub OverrideAnswerDisplayPropertiesTreeNodeAnswer(ByVal param As OverrideAnswerDisplayPropertiesTreeNodeAnswerParam)
        ' Tree node answer variant of the same pass-through.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "OverrideAnswerDisplayPropertiesTreeNodeAnswer", _
                                     New Object() {param})
    End Sub


#End Region

#Region " DrawingLogic Library Methods "


#Region " Drawing Group Methods "

    ''' <summary>
    ''' The library method is named SectionDrawWindowset, not DrawWindowset, so this string must
    ''' follow the library-side name. The windowset goes first and the DrawingSection second.
    ''' </summary>
    Public Overrides Sub DrawWindowset(ByVal SourceWindowset As AWindowset, ByVal ds As DrawingSection)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "SectionDrawWindowset", _
                                     New Object() {SourceWindowset, ds})
    End Sub

    ''' <summary>
    ''' Declared without Overrides, unlike most hooks here. The drawing logic library handles it
    ''' under the same name, with the window as the only argument.
    ''' </summary>
    Public Sub BeforeWindowDrawMe(ByVal Window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "BeforeWindowDrawMe", _
                                     New Object() {Window})
    End Sub

    ''' <summary>
    ''' Counterpart of BeforeWindowDrawMe, with the same library and single window argument.
    ''' </summary>
    Public Sub AfterWindowDrawMe(ByVal Window As AWindow)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "AfterWindowDrawMe", _
                                     New Object() {Window})
    End Sub

    ''' <summary>
    ''' The string reorders the words: IndexedBeforeWindowDrawMe here calls
    ''' BeforeIndexedWindowDrawMe in the library. The Integer DrawSection is boxed into the array
    ''' after the window.
    ''' </summary>
    Public Sub IndexedBeforeWindowDrawMe(ByVal Window As AWindow, ByVal DrawSection As Integer)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "BeforeIndexedWindowDrawMe", _
                                     New Object() {Window, DrawSection})
    End Sub

    ''' <summary>
    ''' Same reordering, mapping to AfterIndexedWindowDrawMe.
    ''' </summary>
    Public Sub IndexedAfterWindowDrawMe(ByVal Window As AWindow, ByVal DrawSection As Integer)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "AfterIndexedWindowDrawMe", _
                                     New Object() {Window, DrawSection})
    End Sub

    ''' <summary>
    ''' The sectioned variants take a DrawingSection object instead of an Integer index. They map to
    ''' BeforeSectionedWindowDrawMe, again with the word order changed.
    ''' </summary>
    Public Sub SectionedBeforeDrawWindow(ByVal SourceWindow As AWindow, ByVal ds As DrawingSection)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "BeforeSectionedWindowDrawMe", _
                                     New Object() {SourceWindow, ds})
    End Sub

    ''' <summary>
    ''' Maps to AfterSectionedWindowDrawMe, with the window first and the DrawingSection second.
    ''' </summary>
    Public Sub SectionedAfterDrawWindow(ByVal SourceWindow As AWindow, ByVal ds As DrawingSection)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "AfterSectionedWindowDrawMe", _
                                     New Object() {SourceWindow, ds})
    End Sub

    ''' <summary>
    ''' The three DrawGrilleBar overloads differ only in their last argument, which also picks the
    ''' library method. No section goes to DrawGrilleBar, an Integer to IndexedDrawGrilleBar, and a
    ''' DrawingSection to SectionedDrawGrilleBar. Example: DrawGrilleBar(bar, app, pat, 2) sends
    ''' {bar, app, pat, 2} to IndexedDrawGrilleBar.
    ''' </summary>
    Public Overrides Sub DrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "DrawGrilleBar", _
                                     New Object() {bar, app, pat})
    End Sub

    ''' <summary>
    ''' An Integer DrawSection selects the Indexed library method, with the index appended after
    ''' bar, app and pattern.
    ''' </summary>
    Public Overrides Sub DrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern, ByVal DrawSection As Integer)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "IndexedDrawGrilleBar", _
                                     New Object() {bar, app, pat, DrawSection})
    End Sub

    ''' <summary>
    ''' A DrawingSection object selects the Sectioned library method instead.
    ''' </summary>
    Public Overrides Sub DrawGrilleBar(ByVal bar As GrilleBar, ByVal app As AGrilleApp, ByVal pat As AGrillePattern, ByVal ds As DrawingSection)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "SectionedDrawGrilleBar", _
                                     New Object() {bar, app, pat, ds})
    End Sub

    ''' <summary>
    ''' DrawMull follows the same three-way split as DrawGrilleBar: DrawMull, IndexedDrawMull and
    ''' SectionedDrawMull. The mull, its window group and the windowset always come first, in that
    ''' order.
    ''' </summary>
    Public Overrides Sub DrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "DrawMull", _
                                     New Object() {mull, wg, wset})
    End Sub

    ''' <summary>
    ''' An Integer section index routes to IndexedDrawMull.
    ''' </summary>
    Public Overrides Sub DrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset, ByVal DrawSection As Integer)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "IndexedDrawMull", _
                                     New Object() {mull, wg, wset, DrawSection})
    End Sub

    ''' <summary>
    ''' A DrawingSection object routes to SectionedDrawMull.
    ''' </summary>
    Public Overrides Sub DrawMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset, ByVal ds As DrawingSection)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                     "SectionedDrawMull", _
                                     New Object() {mull, wg, wset, ds})
    End Sub

    Public Overrides Sub WindowAppliedImageChanged(ByVal SourceWindow As AWindow, ByVal e As AppliedImageChangedEventArgs)
        ' The base handler runs before the library hook, so the library acts on the window after
        ' the base class has handled the image change. Swapping these two lines would hand the
        ' library the state from before that handling.
        MyBase.WindowAppliedImageChanged(SourceWindow, e)
        ' Image change notifications go to the question filtering library, not the drawing logic
        ' library.
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "WindowAppliedImageChanged", _
                                     New Object() {SourceWindow, e})
    End Sub
    Public Overrides Sub WindowAppliedImagePathChanged(ByVal SourceWindow As AWindow, ByVal e As AppliedImagePathChangedEventArgs)
        ' Same base-then-library order as WindowAppliedImageChanged, here for a change of image
        ' path.
        MyBase.WindowAppliedImagePathChanged(SourceWindow, e)
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "WindowAppliedImagePathChanged", _
                                     New Object() {SourceWindow, e})

    End Sub

    Public Overrides Function GetAvailableDrawingSections(ByVal SourceWindow As AWindow) As DrawingSectionList
        ' The base method is still called, but its returned list is not kept. The value returned
        ' to the caller is whatever the library's GetDetailDrawings yields.
        MyBase.GetAvailableDrawingSections(SourceWindow)
        ' The library-side name is GetDetailDrawings, not GetAvailableDrawingSections. As in
        ' GetCallSizeGrid, the result is returned without explicit conversion to
        ' DrawingSectionList.
        Return Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                            "GetDetailDrawings", _
                                             New Object() {SourceWindow})
    End Function

    Public Overrides Sub FilterAvailableDrawings(ByVal SourceDrawings As DrawingSectionList)
        ' The base filter and then the library filter run on the same list reference, so anything
        ' the base step does to the list is already in place when the drawing logic library sees
        ' it.
        MyBase.FilterAvailableDrawings(SourceDrawings)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                             "FilterAvailableDrawings", _
                                             New Object() {SourceDrawings})
    End Sub

    Public Overrides Sub FilterAvailableDrawingsForWindowGroup(ByVal sourceDrawings As DrawingSectionList, ByVal windowGroup As AWindowGroup)
        ' Same base-then-library order for the window group variant, with the group passed second.
        MyBase.FilterAvailableDrawingsForWindowGroup(sourceDrawings, windowGroup)
        Me.RunPKLibraryClassFunction(PKLib_DrawingLogicLibraryID, PKLib_DrawingLogicLibraryClassName, _
                                             "FilterAvailableDrawingsForWindowGroup", _
                                             New Object() {sourceDrawings, windowGroup})
    End Sub

    Public Overrides Sub FilterQADifferencesList(ByVal allQADifferences As QADifferencesList)
        ' Base-then-library order again, this time on the QA differences list, and handled by the
        ' question filtering library.
        MyBase.FilterQADifferencesList(allQADifferences)
        Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                             "FilterQADifferencesList", _
                                             New Object() {allQADifferences})
    End Sub

#End Region

#Region " Window Drawing Display Methods "

#End Region

#Region " Mull Drawing Display Methods "

#End Region

#Region " Miscellaneous Drawing Display Methods "


#End Region

#Region " Check Constraint Methods "

#End Region

#End Region

#Region " Price File and SKU Building Library Methods "

#End Region

#Region " Windowgroup Logic Library Methods "

    ''' <summary>
    ''' This method is called before the logic in WindowLogic.SetGroupGrowSize is run.
    ''' </summary>
    ''' <param name="SourceWindowGroup">The Windowgroup whose GroupGrowSize property has changed.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub BeforeWindowGroupGrowSizeChanged(ByVal SourceWindowGroup As AWindowGroup)
        ' Routed to the dimension logic library with the window group as its only argument;
        ' nothing is read back.
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                        "BeforeWindowGroupGrowSizeChanged", _
                                        New Object() {SourceWindowGroup})
    End Sub

    ''' <summary>
    ''' This method is called after the logic in WindowLogic.SetGroupGrowSize is run.
    ''' </summary>
    ''' <param name="SourceWindowGroup">The Windowgroup whose GroupGrowSize property has changed.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub AfterWindowGroupGrowSizeChanged(ByVal SourceWindowGroup As AWindowGroup)
        ' Counterpart of BeforeWindowGroupGrowSizeChanged, with the same library and single
        ' argument.
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                        "AfterWindowGroupGrowSizeChanged", _
                                        New Object() {SourceWindowGroup})
    End Sub

    ''' <summary>
    ''' This method is used to determine whether the width or height should be used to size windows
    ''' first. The method should return 0 for height, 1 for width, or 2 for either.
    ''' </summary>
    ''' <param name="WindowGroup"></param>
    ''' <returns>Returns 0 for height, 1 for width, or 2 for either.</returns>
    ''' <remarks>
    ''' One example of usage of this method is if the customer wants to use the width of the window to 
    ''' determine which series of windows fit on a particular call configuration or series availability.
    ''' For example, in the case of an arch window, or an all-vinyl window, the width controls which windows
    ''' fit on which configurations or series availabilities, not the height.
    ''' </remarks>
    Public Overrides Function GetSizingDimensionOrder(ByVal WindowGroup As AWindowGroup) As Integer
        ' The library-side name is GetSizingDimensionOrderWindowGroup. CInt converts its result:
        ' Nothing becomes 0, which reads as height, and a non-numeric value throws
        ' InvalidCastException. There is no range check, so a value outside 0 to 2 reaches the
        ' caller unchanged.
        Return CInt(Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                        "GetSizingDimensionOrderWindowGroup", _
                                    New Object() {WindowGroup}))
    End Function

    Public Overrides Sub BeforeWindowGroupDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal SourceWindowGroup As AWindowGroup)
        ' Window group counterpart of the window dimension hooks, on the dimension logic library.
        ' Arguments are new dimension, old dimension, then the group.
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                     "BeforeWindowGroupDimensionChangeLogic", _
                                     New Object() {NewDimension, OldDimension, SourceWindowGroup})
    End Sub

    Public Overrides Sub AfterWindowGroupDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal SourceWindowGroup As AWindowGroup)
        ' After counterpart, with the same library and argument order.
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                     "AfterWindowGroupDimensionChangeLogic", _
                                     New Object() {NewDimension, OldDimension, SourceWindowGroup})
    End Sub


#Region " Visual Indicator Methods "

    ''' <summary>
    ''' This method is used to set the appearance properties of the visual indicators shown in 
    ''' WindowgroupPreview. These properties include font type, font color, background color, and
    ''' whether the indicator should wrap. (I.E. "Show Item Counts goes here.")
    ''' </summary>
    ''' <remarks>
    ''' This method only gets called once, and should contain property setting code for ALL
    ''' visual indicators
    ''' </remarks>
    Public Overrides Sub SetVisualIndicators(ByVal oAWindowGroup As AWindowGroup)
        ' Indicator appearance goes to the dimension logic library, not a drawing library. The
        ' window group is the only argument, so any settings have to be applied through that
        ' group.
        Me.RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, _
                                           "SetVisualIndicators", _
                                           New Object() {oAWindowGroup})
    End Sub

#End Region

#End Region

#Region " Bill of Materials Library Methods "

    Public Overrides Function GenerateStringForSKUHashCode(ByVal calculateSKUHashCodeParameters As CalculateSKUHashCodeParameters) As String
        ' CStr turns the bill of materials library's result into the string used for the SKU hash
        ' code. The parameters object is passed whole, as in the Before and After hash hooks
        ' below.
        Return CStr(Me.RunPKLibraryClassFunction(PKLib_BillOfMaterialsLibraryID, PKLib_BillOfMaterialsLibraryClassName, _
                                        "GenerateStringForSKUHashCode", _
                                        New Object() {calculateSKUHashCodeParameters}))
    End Function

    Public Overrides Sub BeforeCalculateSKUHashCode(ByVal Params As CalculateSKUHashCodeParameters)
        ' Uses the same parameters type as GenerateStringForSKUHashCode. Nothing is returned, so
        ' any effect goes through Params.
        Me.RunPKLibraryClassFunction(PKLib_BillOfMaterialsLibraryID, PKLib_BillOfMaterialsLibraryClassName, _
                                        "BeforeCalculateSKUHashCode", _
                                        New Object() {Params})
    End Sub

    Public Overrides Sub AfterCalculateSKUHashCode(ByVal Params As CalculateSKUHashCodeParameters)
        ' After counterpart on the bill of materials library, again passing Params whole.
        Me.RunPKLibraryClassFunction(PKLib_BillOfMaterialsLibraryID, PKLib_BillOfMaterialsLibraryClassName, _
                                 "AfterCalculateSKUHashCode", _
                                 New Object() {Params})
    End Sub

#End Region

#Region " Description Library Methods "

#Region " Windowgroup Methods "

    Public Overrides Sub GenerateWindowgroupDescription(ByVal parameters As GenerateWindowgroupDescriptionParams)
        ' Only parameters.SourceWindowgroup is forwarded, to a library method named
        ' GenerateDescriptionsFromWindowGroup. Nothing is assigned back to parameters, so any
        ' description the library builds must be stored through the window group or other state.
        Me.RunPKLibraryClassFunction(PKLib_DescriptionLibraryID, PKLib_DescriptionLibraryClassName, _
                                     "GenerateDescriptionsFromWindowGroup", _
                                     New Object() {parameters.SourceWindowgroup})
    End Sub

#End Region

#End Region

#Region " Initial Setup Methods "

    Public Overrides Sub BeforeRebuildWindowGroup(ByVal Params As BeforeRebuildWindowGroupParameters)
        ' Rebuild hooks go to the initial setup library. The Before and After sides take different
        ' parameter types.
        Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                     "BeforeRebuildWindowGroup", _
                                     New Object() {Params})
    End Sub

    Public Overrides Sub AfterRebuildWindowGroup(ByVal Params As AfterRebuildWindowGroupParameters)
        ' After counterpart, passing its own AfterRebuildWindowGroupParameters object whole.
        Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                     "AfterRebuildWindowGroup", _
                                     New Object() {Params})
    End Sub

#End Region

#Region " Question Filtering Methods "

    Public Overrides Function BeforeRunCustomLogicForAnswerSelection(ByVal parameters As BeforeRunCustomLogicForAnswerSelectionParameters) As Boolean
        ' Unlike BeforeWindowTransform and SelectUnitTestDimensions, this returns the library's
        ' own answer. CBool maps Nothing to False and throws InvalidCastException for a value it
        ' cannot convert.
        Return CBool(Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "BeforeRunCustomLogicForAnswerSelection", _
                                     New Object() {parameters}))
    End Function

    Public Overrides Function AfterRunCustomLogicForAnswerSelection(ByVal parameters As AfterRunCustomLogicForAnswerSelectionParameters) As Boolean
        ' Same CBool conversion and Nothing-to-False rule for the After side.
        Return CBool(Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, _
                                     "AfterRunCustomLogicForAnswerSelection", _
                                     New Object() {parameters}))
    End Function

#Region " Windowset Methods "

#End Region

#Region " Windowgroup Methods "

#End Region

#Region " Mull Methods "

#End Region

#End Region

#Region " Serialization Library Methods "

    Public Overrides Function GetWindowPKSerialization(ByVal window As AWindow, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' Serialization is routed to the initial setup library. The caller's XmlWriter and both
        ' flags are forwarded unchanged. ToString is called on the result, so a library returning
        ' Nothing raises NullReferenceException here rather than yielding an empty string.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "GetWindowPKSerialization", _
                                            New Object() {window, XmlWriter, ForStandard, ForHashCode}).ToString()
    End Function

    Public Overrides Function GetWindowsetPKSerialization(ByVal windowset As AWindowset, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' Windowset variant with the same argument layout and ToString conversion.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "GetWindowsetPKSerialization", _
                                            New Object() {windowset, XmlWriter, ForStandard, ForHashCode}).ToString()
    End Function

    Public Overrides Function GetWindowGroupPKSerialization(ByVal windowgroup As AWindowGroup, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' Window group variant with the same argument layout and ToString conversion.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "GetWindowGroupPKSerialization", _
                                            New Object() {windowgroup, XmlWriter, ForStandard, ForHashCode}).ToString()
    End Function

    Public Overrides Function GetMullPKSerialization(ByVal SourceMull As Mull, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' Mull variant with the same argument layout and ToString conversion.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "GetMullPKSerialization", _
                                            New Object() {SourceMull, XmlWriter, ForStandard, ForHashCode}).ToString()
    End Function

    Public Overrides Function LoadWindowPKSerialization(ByVal window As AWindow, ByVal windownode As System.Xml.XmlNode) As String
        ' On the load side, the library gets the target object and the XmlNode to read. Its result
        ' again goes through ToString, with the same failure on Nothing.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "LoadWindowPKSerialization", _
                                            New Object() {window, windownode}).ToString()
    End Function

    Public Overrides Function LoadWindowsetPKSerialization(ByVal windowset As AWindowset, ByVal windowsetnode As System.Xml.XmlNode) As String
        ' Windowset load variant, passing the windowset and its node.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "LoadWindowsetPKSerialization", _
                                            New Object() {windowset, windowsetnode}).ToString()
    End Function

    Public Overrides Function LoadWindowGroupPKSerialization(ByVal windowgroup As AWindowGroup, ByVal windowgroupnode As System.Xml.XmlNode) As String
        ' Window group load variant, passing the group and its node.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "LoadWindowGroupPKSerialization", _
                                            New Object() {windowgroup, windowgroupnode}).ToString()
    End Function

    Public Overrides Function LoadMullPKSerialization(ByVal SourceMull As Mull, ByVal MullNode As System.Xml.XmlNode) As String
        ' Mull load variant, passing the mull and its node.
        Return Me.RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, _
                                            "LoadMullPKSerialization", _
                                            New Object() {SourceMull, MullNode}).ToString()
    End Function

#Region " Window and Windowgroup Methods "

#End Region

#Region " Windowset Methods "

#End Region

#Region " Mull Methods "

#End Region

#Region " Project Manager Methods "

#End Region

#End Region

#Region " Attribute Dialog Methods "

    ''' <summary>
    ''' Assign values to Arbitrary Dimensions that are associated with other dimensions
    ''' </summary>
    ''' <param name="CurrentValue"></param>
    ''' <param name="SourceWindow"></param>
    ''' <param name="SourceDimension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetWindowDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindow As AWindow, ByVal SourceDimension As Dimension) As String
        ' All attribute value methods go to the question filtering library. The current value
        ' comes first, the source object second and the dimension or question third. The result is
        ' converted with ToString, so the library must not return Nothing.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowDimensionAttributeValue", _
                                   New Object() {CurrentValue, SourceWindow, SourceDimension}).ToString()
    End Function

    Public Overrides Function GetWindowQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindow As AWindow, ByVal SourceQuestion As Question) As String
        ' Question variant for a single window, with the same argument order.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowQuestionAttributeValue", _
                                   New Object() {CurrentValue, SourceWindow, SourceQuestion}).ToString()
    End Function

    Public Overrides Function GetWindowsetDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindowset As AWindowset, ByVal SourceDimension As Dimension) As String
        ' Windowset variant, passing the windowset in the source slot.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowsetDimensionAttributeValue", _
                                New Object() {CurrentValue, SourceWindowset, SourceDimension}).ToString()
    End Function

    Public Overrides Function GetWindowCommonDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindows As WindowList, ByVal SourceDimension As Dimension) As String
        ' Common-value variant, passing the whole WindowList in the source slot rather than one
        ' window.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowCommonDimensionAttributeValue", _
                              New Object() {CurrentValue, SourceWindows, SourceDimension}).ToString()
    End Function

    Public Overrides Function GetWindowCommonQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindows As WindowList, ByVal SourceQuestion As Question) As String
        ' Question counterpart of the common-value variant, again passing the WindowList.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowCommonQuestionAttributeValue", _
                                    New Object() {CurrentValue, SourceWindows, SourceQuestion}).ToString()
    End Function

    Public Overrides Function GetWrappingQuestionAttributeValue(ByVal CurrentValue As String, ByVal MulledGroupIndex As Integer, ByVal SourceQuestion As Question) As String
        ' The wrapping variant passes an Integer MulledGroupIndex where the others pass a source
        ' object.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWrappingQuestionAttributeValue", _
                         New Object() {CurrentValue, MulledGroupIndex, SourceQuestion}).ToString()
    End Function

    Public Overrides Function GetMullQuestionAttributeValue(ByVal CurrentValue As String, ByVal SourceMull As Mull, ByVal SourceQuestion As ExtensibleMullQuestion) As String
        ' The mull question variant takes an ExtensibleMullQuestion instead of a Question.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetMullQuestionAttributeValue", _
                                      New Object() {CurrentValue, SourceMull, SourceQuestion}).ToString()
    End Function

    Public Overrides Function GetWindowGroupDimensionAttributeValue(ByVal CurrentValue As String, ByVal SourceWindowGroup As AWindowGroup, ByVal SourceDimension As Dimension) As String
        ' Window group variant, with the group in the source slot and the dimension third.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowGroupDimensionAttributeValue", _
                               New Object() {CurrentValue, SourceWindowGroup, SourceDimension}).ToString()
    End Function

    Public Overrides Function GetMullValueAttributeValue(ByVal CurrentValue As String, ByVal SourceMull As Mull) As String
        ' Only two arguments are sent here, the current value and the mull, with no dimension or
        ' question.
        Return Me.RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetMullValueAttributeValue", _
                               New Object() {CurrentValue, SourceMull}).ToString()
    End Function

#End Region

End Class
