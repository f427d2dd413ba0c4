' Decides, for one window being configured, which questions and answer choices are shown, hidden
' or locked. It reads the window's series, product type, frame height, user role and earlier
' answers from winProps, and writes visibility and lock changes back to the question objects that
' winProps holds. Each rule is a condition followed by changes that skip any question that is
' Nothing. When the app config allows it, each change is also recorded in QA script history with a
' numeric rule id, the question group, question, answer and action. Some rules hand off to other
' WindowQuestionFiltering_R routines or to named CustomAction calls. Custom conditions are
' evaluated once and cached in winProps through CF_/CFNotSet_ flag pairs, and rules run top to
' bottom, so a later rule can undo an earlier change to the same question or answer.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs every rule in a fixed order against winProps. SourceWindow is used only to build the
    ''' parameter objects for custom conditions and actions, and is passed with wrapProps and
    ''' wsProps to the delegated rule routines. The method returns nothing, so its only effects are
    ''' the changes it makes to question objects and cached flags, plus history entries and custom
    ''' actions.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S25(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Scratch flag reused for three separate compound tests: the slider panel test here, the
        ' Group UPC test and the SetProductSKU test. Each later use overwrites it before reading
        ' it.
        Dim RValue As Boolean
        ' Worked cases: series 1 with "Exterior Only" sets RValue True. Series 1 with "Interior
        ' Only" leaves RValue False, but the second operand of the next test is True. Either way
        ' the same three Paint answers are hidden, and any other series skips the block.
        If winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior Only" Then
            RValue = True
        Else
            RValue = False
        End If
        If RValue OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Interior Only") Then

            ' Every answer change repeats the Nothing check because the Paint question may not
            ' exist for this window. The three hides are independent, so removing one leaves the
            ' others working.
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Interior")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' History is written only when CanViewQAScriptHistory is on. It records the
                    ' change but does not affect which answers end up visible.
                    SharedLibrary.AddQAScriptHistory(65136, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Exterior")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65137, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65138, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Series 18 delegates to a separate rule routine with the same four arguments; whatever it
        ' changes can still be overridden by the rules that follow.
        If winProps.iSeriesID = 18 Then
            WindowQuestionFiltering_R59917(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Lift-slide opening walls get their own rule routine, run after the series 18 routine
        ' when both apply.
        If winProps.iPType = ProductTypes.LiftSlideOpeningWall Then
            WindowQuestionFiltering_R59903(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Runs after the slider panel hides. For example, series 1 with "Exterior Only" and "Clear
        ' Anodized" ends with Exterior and Different visible again and Interior still hidden,
        ' unless the interior base color rule below shows it.
        If winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (A23)" OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Kaki (A-76)" OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" Then

            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Exterior")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59882, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Yes (Exterior and Interior Different)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59883, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Yes (Exterior and Interior Same)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59884, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Shows Different, Same and Interior for two interior base colors. The lock type rule that
        ' follows can hide three of these again, because it runs later.
        If winProps.QV335_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OrElse winProps.QV335_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" Then

            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Yes (Exterior and Interior Different)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59887, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Yes (Exterior and Interior Same)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59888, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(True, "Interior")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59889, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Runs after both show rules, so for series 4, 2 or 19 with this lock type, Interior, Same
        ' and Different end hidden even if a base color rule showed them; Exterior is left as it
        ' stands. The doubled quotes inside the literal are VB's escape for a single quote
        ' character in the compared text.
        If (winProps.iSeriesID = 4 AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") OrElse (winProps.iSeriesID = 2 AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") OrElse (winProps.iSeriesID = 19 AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") Then

            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Interior")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66570, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Same)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66571, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66572, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Strict comparison: a frame height of exactly 81.5 keeps the answer, while 81.6 hides it.
        ' The answer text is compared exactly as spelled.
        If winProps.DV16_FrameHeightValue > 81.5F Then

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Eclispe")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(64919, "Garden", "Door Model", "Eclispe", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Five alternatives, all requiring UserObject to be non-null with Manufacturer true. The
        ' null check comes first so AndAlso stops before Manufacturer is read. They cover a
        ' product type containing "Sliding" in any letter case, series 20, or a configured parent
        ' entry door with one of three commodity answers. Example: a manufacturer user with sPType
        ' "Patio Sliding Door" gets the SKU question shown and locked, so it can be seen but not
        ' edited.
        If (UserObject IsNot Nothing AndAlso (UserObject).Manufacturer AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (winProps.iSeriesID = 20 AndAlso UserObject IsNot Nothing AndAlso (UserObject).Manufacturer) OrElse (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured AndAlso UserObject IsNot Nothing AndAlso (UserObject).Manufacturer AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Economy") OrElse (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured AndAlso UserObject IsNot Nothing AndAlso (UserObject).Manufacturer AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON") OrElse (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured AndAlso UserObject IsNot Nothing AndAlso (UserObject).Manufacturer AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC") Then

            If winProps.Q355_UnitType_InternalProductSKU IsNot Nothing Then
                winProps.Q355_UnitType_InternalProductSKU.Visible = True
                winProps.Q355_UnitType_InternalProductSKU.Locked = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70215, "Unit Type", "Internal Product SKU", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' AndAlso binds tighter than OrElse, so this reads as (sliding AND manufacturer AND
        ' branding not "Standard") OR (series 20 AND manufacturer). Example: a sliding type with a
        ' manufacturer user and "Standard" branding gives False and falls through to the fallback
        ' test.
        RValue = ((Not String.IsNullOrEmpty(winProps.sPType)) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (UserObject IsNot Nothing AndAlso (UserObject).Manufacturer) AndAlso winProps.QV104_UnitType_ProductBrandingAnswer <> "Standard" OrElse (winProps.iSeriesID = 20 AndAlso (UserObject IsNot Nothing AndAlso (UserObject).Manufacturer))
        If Not RValue Then
            ' The fallback covers only manufacturer users whose product type is empty or lacks
            ' "sliding". A sliding product with "Standard" branding therefore stays False, and the
            ' custom condition is never evaluated for it.
            RValue = UserObject IsNot Nothing AndAlso (UserObject).Manufacturer AndAlso (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            If RValue Then
                ' The custom condition is computed at most once per winProps. Clearing the NotSet
                ' flag makes the SetProductSKU test below reuse the cached result instead of
                ' calling CustomCondition again.
                If winProps.CFNotSet_IsClientIDD1994 Then
                    winProps.CF_IsClientIDD1994 = CustomCondition("IsClientIDD1994", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientIDD1994 = False
                End If
                RValue = winProps.CF_IsClientIDD1994
            End If
        End If
        ' Group UPC is shown and locked only when the combined test above, including the cached
        ' custom condition, came out True.
        If RValue Then

            If winProps.Q356_UnitType_GroupUPC IsNot Nothing Then
                winProps.Q356_UnitType_GroupUPC.Visible = True
                winProps.Q356_UnitType_GroupUPC.Locked = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70234, "Unit Type", "Group UPC", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Same shape as the Group UPC test but without the manufacturer and branding requirements.
        ' Any sliding product type or series 20 triggers SetProductSKU whatever the user's role.
        RValue = ((Not String.IsNullOrEmpty(winProps.sPType)) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse winProps.iSeriesID = 20
        If Not RValue Then
            ' Reached only when the test above was False, so the product type is empty or lacks
            ' "sliding". The cached IsClientIDD1994 result then decides whether SetProductSKU
            ' runs.
            RValue = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If RValue Then
                If winProps.CFNotSet_IsClientIDD1994 Then
                    winProps.CF_IsClientIDD1994 = CustomCondition("IsClientIDD1994", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientIDD1994 = False
                End If
                RValue = winProps.CF_IsClientIDD1994
            End If
        End If
        If RValue Then

            ' Invoked by name through CustomAction with a parameter built from SourceWindow; its
            ' effect on the window is defined outside this routine.
            CustomAction("SetProductSKU", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Each parenthesised pair is a configured parent entry door, joined with AndAlso to one
        ' commodity answer. The three groups are combined with OrElse, so any of "Economy",
        ' "Commodity Stock Program ON" or "Commodity Stock Program QC" triggers the hinge encoding
        ' action.
        If (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured) AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" OrElse (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured) AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" OrElse (winProps.iPType = ProductTypes.ParentEntryDoor AndAlso winProps.iPConf = ProductConfigurations.Configured) AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then

            CustomAction("EncodeHingeConfigurationAsSmartCode", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Only series 1 windows whose screen option is "None" show the 2Plus2 Panel Setup
        ' question. It is explicitly unlocked so it can be answered.
        If winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID = 1 AndAlso winProps.QV304_Screen_ScreenOptionAnswer = "None" Then

            If winProps.Q357_Screen_2Plus2PanelSetup IsNot Nothing Then
                winProps.Q357_Screen_2Plus2PanelSetup.Visible = True
                winProps.Q357_Screen_2Plus2PanelSetup.Locked = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87158, "Screen", "2Plus2 Panel Setup", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Second cached custom condition, using the same evaluate-once pattern: the flag pair
        ' ensures CustomCondition runs at most once for this winProps.
        If winProps.CFNotSet_IsClientSliderUSD2016 Then
            winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsClientSliderUSD2016 = False
        End If
        If winProps.CF_IsClientSliderUSD2016 Then
            ' Client-specific slider rules run before the sliding door routine, so when both
            ' apply, the sliding door routine's changes come last.
            WindowQuestionFiltering_R79390(SourceWindow, wrapProps, winProps, wsProps)
        End If
        If winProps.iPType = ProductTypes.SlidingDoor Then
            WindowQuestionFiltering_R56116(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Any paint answer other than "Yes (Exterior and Interior Same)" hides Paint Color,
        ' including "Unanswered", "No" and an empty value.
        If winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)" Then

            If winProps.Q331_ColorFinish_PaintColor IsNot Nothing Then
                winProps.Q331_ColorFinish_PaintColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(8978, "Color / Finish", "Paint Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Series 1 hides this single Paint Color answer whatever the paint answer is, even when
        ' the question itself was left visible above.
        If winProps.iSeriesID = 1 Then

            If winProps.Q331_ColorFinish_PaintColor IsNot Nothing Then
                winProps.Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "S-17 Standard Matt Black")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88019, "Color / Finish", "Paint Color", "S-17 Standard Matt Black", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Hides Exterior Paint Color for Unanswered, No, Same or Interior. For Exterior, Different
        ' or any other value, this routine leaves the question unchanged.
        If winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" OrElse winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Interior" Then

            If winProps.Q246_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                winProps.Q246_ColorFinish_ExteriorPaintColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5807, "Color / Finish", "Exterior Paint Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Overlaps the rule above for "Same", so both fire and both history entries are recorded
        ' with their own ids. The resulting visibility is the same.
        If winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then

            If winProps.Q246_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                winProps.Q246_ColorFinish_ExteriorPaintColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(8962, "Color / Finish", "Exterior Paint Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Interior Paint Color is hidden for No, Unanswered, Same or Exterior. None of these
        ' overlap the Different and Interior answers that the next rule shows.
        If winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Exterior" Then

            If winProps.Q248_ColorFinish_InteriorPaintColor IsNot Nothing Then
                winProps.Q248_ColorFinish_InteriorPaintColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5837, "Color / Finish", "Interior Paint Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Tests iBasePType rather than iPType. For a base type of Window, Door, Hardware or
        ' lift-slide opening wall, a paint answer of Different or Interior shows and unlocks
        ' Interior Paint Color. Example: a door with "Interior" passes the sixth alternative.
        If (winProps.iBasePType = ProductTypes.Window AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") OrElse (winProps.iBasePType = ProductTypes.Door AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") OrElse (winProps.iBasePType = ProductTypes.Hardware AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") OrElse (winProps.iBasePType = ProductTypes.LiftSlideOpeningWall AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") OrElse (winProps.iBasePType = ProductTypes.Window AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Interior") OrElse (winProps.iBasePType = ProductTypes.Door AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Interior") OrElse (winProps.iBasePType = ProductTypes.Hardware AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Interior") OrElse (winProps.iBasePType = ProductTypes.LiftSlideOpeningWall AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Interior") Then

            If winProps.Q248_ColorFinish_InteriorPaintColor IsNot Nothing Then
                winProps.Q248_ColorFinish_InteriorPaintColor.Visible = True
                winProps.Q248_ColorFinish_InteriorPaintColor.Locked = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(12695, "Color / Finish", "Interior Paint Color", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any answer other than "Yes", including empty or "Unanswered", hides the five
        ' internal-only interior colors ST-01D to ST-05D.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-03D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84524, "Color / Finish", "Interior Color", "ST-03D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-02D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84526, "Color / Finish", "Interior Color", "ST-02D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-01D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84527, "Color / Finish", "Interior Color", "ST-01D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-05D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84525, "Color / Finish", "Interior Color", "ST-05D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "ST-04D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84523, "Color / Finish", "Interior Color", "ST-04D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Only an exact "Yes" shows ST-06D to ST-08D. With "Yes", ST-01D to ST-05D are not touched
        ' here and keep whatever visibility they already had.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then

            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(True, "ST-06D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76948, "Color / Finish", "Interior Color", "ST-06D", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(True, "ST-07D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76949, "Color / Finish", "Interior Color", "ST-07D", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(True, "ST-08D")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76950, "Color / Finish", "Interior Color", "ST-08D", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Three parallel rules follow, for "Color match", "Other Gentek Color" and "Reproduction
        ' of Color Match". Each shows the description question only when the paint answer is also
        ' "Same", and each logs its own history id.
        If winProps.QV331_ColorFinish_PaintColorAnswer = "Color match" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then

            If winProps.Q365_ColorFinish_ColorMatchDescription IsNot Nothing Then
                winProps.Q365_ColorFinish_ColorMatchDescription.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9207, "Color / Finish", "Color Match Description", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Same effect as the rule above for a different paint color answer; only one of the three
        ' can match at a time.
        If winProps.QV331_ColorFinish_PaintColorAnswer = "Other Gentek Color" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then

            If winProps.Q365_ColorFinish_ColorMatchDescription IsNot Nothing Then
                winProps.Q365_ColorFinish_ColorMatchDescription.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9209, "Color / Finish", "Color Match Description", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV331_ColorFinish_PaintColorAnswer = "Reproduction of Color Match" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then

            If winProps.Q365_ColorFinish_ColorMatchDescription IsNot Nothing Then
                winProps.Q365_ColorFinish_ColorMatchDescription.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9211, "Color / Finish", "Color Match Description", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Exterior Color is hidden for No, Unanswered or Same, matching the cases where Exterior
        ' Paint Color was hidden above, except for Interior.
        If winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" OrElse winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then

            If winProps.Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                winProps.Q329_ColorFinish_ExteriorColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5808, "Color / Finish", "Exterior Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' A second hide rule for Exterior Color, with its own history id. It covers an unanswered
        ' or multi-color exterior paint color, and a Butterfly product type with an "Interior"
        ' paint answer.
        If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Unanswered" OrElse winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" OrElse (winProps.iPType = ProductTypes.Butterfly AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Interior") Then

            If winProps.Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                winProps.Q329_ColorFinish_ExteriorColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5811, "Color / Finish", "Exterior Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

End Class
