' Decides, for one window in a configuration, which questions and answer choices the user may see,
' from the answers already given, the product type, the series number and the frame width. A
' single rule method reads the window, window-set and wrap property bundles and runs a fixed
' series of tests. Each test either changes visibility on a question held in `winProps` or passes
' all four arguments unchanged to a sub-rule method named `WindowQuestionFiltering_R…`. It relies
' on members of `NonCS_WindowQuestionFiltering`: `CustomCondition` for a cached custom test and
' the `SeldaVexAppConfig` flag that turns history logging on. Every visibility change is recorded
' through `SharedLibrary.AddQAScriptHistory` while that flag is set.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs the filtering rules in source order against the current answers, changing visibility in
    ''' place on the question and group objects in `winProps`. Order matters because a later rule
    ''' can undo an earlier one. For example, "H2" on the slider handle height question is hidden
    ''' for non-internal views and then shown again for mortise locks further down. The method also
    ''' writes the cached custom-condition fields back into `winProps`. `wrapProps` is never read
    ''' here; it is only passed on to the sub-rules.
    ''' </summary>
    <JitInPKCachingAttribute> _
  Private Sub WindowQuestionFiltering_S24(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

    ' VB's `AndAlso` binds tighter than `OrElse`, so each line is its own clause, and the first
    ' line means "4-panel and series not 18". Worked case: a SlidingDoor2Panel in series 5 with
    ' frame width 96 matches the fourth clause. The same unit at width 94 does not match it,
    ' because 94 is not greater than 94.25.
    If winProps.iPType = ProductTypes.SlidingDoor4Panel AndAlso winProps.iSeriesID <> 18 _
       OrElse (winProps.iPType = ProductTypes.SlidingDoor3Panel AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
       OrElse (winProps.iPType = ProductTypes.SlidingDoor3Panel AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") _
       OrElse (winProps.iPType = ProductTypes.SlidingDoor2Panel AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue > 94.25) _
       OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance") _
       Then

      ' The question may be absent from this window's set, so each change is guarded by a null
      ' check. When the question is missing, nothing is changed and nothing is logged.
      If winProps.Q20_Hardware_LockType IsNot Nothing Then
        ' `Answers.SetVisible(False, text)` hides one answer choice, found by its display text,
        ' and leaves the rest of the question visible. The text must match the choice exactly for
        ' the call to take effect.
        winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ Regular Backplate")

        ' History is written only when the config flag is on, and only after the change has been
        ' made. Each entry carries the numeric id as given, the group, question and answer
        ' captions, and the action taken.
        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(65773, "Hardware", "Lock Type", "Standard w/ Regular Backplate", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This reads as (series 23 and the branding answer) or (series 21 and internal-only answer not
    ' "Yes"). A `<> "Yes"` test passes for any other value, including "Unanswered" and `Nothing`,
    ' because VB compares `Nothing` as an empty string.
    If winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" _
       OrElse winProps.iSeriesID = 21 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" _
       Then

      If winProps.Q20_Hardware_LockType IsNot Nothing Then
        winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Mortise Two Point")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(89113, "Hardware", "Lock Type", "Mortise Two Point", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' The same choice is hidden again by the rule at the frame-width test further down when its
    ' own condition holds. Hiding an answer twice leaves it hidden.
    If winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" Then

      If winProps.Q20_Hardware_LockType IsNot Nothing Then
        winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Prep for Mortise Handle 2 Pt")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(89114, "Hardware", "Lock Type", "Prep for Mortise Handle 2 Pt", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' The tests here and in the next block split on the cream-white colour answers. Worked case:
    ' base colour "Unanswered" with a non-cream aluminium colour fails both tests, so neither
    ' R82869 nor R82870 runs. A base colour of "Cream White #137" runs only R82870.
    If winProps.QV340_BaseColor_BaseColorAnswer <> "Cream White #137" AndAlso winProps.QV340_BaseColor_BaseColorAnswer <> "Unanswered" _
       AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R82869(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    If winProps.QV340_BaseColor_BaseColorAnswer = "Cream White #137" _
       OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R82870(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    ' Runs R81874 for series 19 or 24 only when the branding answer matches as well. Any other
    ' series skips it whatever the branding.
    If winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" _
       OrElse winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R81874(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    ' A mortise lock, either one-point or two-point, removes the knocked-down assembly choice from
    ' the assembly question.
    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       Then

      If winProps.Q259_UnitType_Assembly IsNot Nothing Then
        winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled)")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(79851, "Unit Type", "Assembly", "Knocked Down (Frame Assembled)", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This test and the two after it split the lock-type answer three ways. Mortise one or two
    ' point goes to R90248, "Lift & Slide Handle" goes to R79931, and every other value, including
    ' "Unanswered", goes to R69732. Each test reads the answer again at that moment.
    If winProps.QV324_Hardware_LockTypeAnswer <> "Mortise Two Point" _
       AndAlso winProps.QV324_Hardware_LockTypeAnswer <> "Mortise One Point" _
       AndAlso winProps.QV324_Hardware_LockTypeAnswer <> "Lift & Slide Handle" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R69732(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R90248(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    If winProps.QV324_Hardware_LockTypeAnswer = "Lift & Slide Handle" Then

      WindowQuestionFiltering_R79931(SourceWindow, wrapProps, winProps, wsProps)

    End If '(if condition is satisfied)

    ' This is a lazily cached custom test. On its first call for this `winProps`, it asks the base
    ' class's `CustomCondition` and stores the result. It then clears the not-set flag, so later
    ' calls in this method, and in any later run on the same `winProps`, return the stored value
    ' without asking again.
    Dim isClientSliderUSD2016 As Func(Of Boolean) = _
      Function()
        ' The flag must be cleared only after the result is stored. Otherwise a later call would
        ' read a default value that was never computed.
        If winProps.CFNotSet_IsClientSliderUSD2016 Then
          winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
          winProps.CFNotSet_IsClientSliderUSD2016 = False
        End If
        Return winProps.CF_IsClientSliderUSD2016
      End Function

    ' Six clauses, each requiring the internal-only answer to be exactly "No". The closure is
    ' called last in its clause, so the short-circuit `AndAlso` means the custom condition is
    ' evaluated only when the series and the internal-only answer already match. Worked case:
    ' series 2, "No", and a price-list override of "Slider USD 2016" matches the second clause
    ' even when the custom condition is false.
    If winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso isClientSliderUSD2016() _
       OrElse (winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso winProps.QV339_UnitType_PriceListOverrideAnswer = "Slider USD 2016") _
       OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso winProps.QV339_UnitType_PriceListOverrideAnswer = "Slider USD 2016") _
       OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso isClientSliderUSD2016()) _
       OrElse (winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso isClientSliderUSD2016()) _
       OrElse (winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso isClientSliderUSD2016()) _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R80170(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    ' This reads as "series not 5, 6 or 21, and lock type mortise one or two point". Series 5 with
    ' a mortise lock keeps the "Brushed Chrome" lock colour.
    If winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 6 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       OrElse winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 6 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       Then

      If winProps.Q328_Hardware_LockColor IsNot Nothing Then
        winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brushed Chrome")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(82011, "Hardware", "Lock Color", "Brushed Chrome", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' `IsNullOrEmpty` runs first so that `IndexOf` is never called on `Nothing`. The search is
    ' case-insensitive and matches anywhere in the text, so an interior colour such as "st-white"
    ' matches. "Color Match" is hidden again for mortise locks a few rules below.
    If Not String.IsNullOrEmpty(winProps.QV330_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV330_ColorFinish_InteriorColorAnswer.IndexOf("ST-", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then

      If winProps.Q328_Hardware_LockColor IsNot Nothing Then
        winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Color Match")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(74053, "Hardware", "Lock Color", "Color Match", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Three clauses, each pairing one series (19, 24 or 23) with the same branding answer. The
    ' next rule repeats only the first two, so series 23 reaches R81897 but not R87165.
    If winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.iSeriesID = 23 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" Then
      'if these are all met , go to function
      WindowQuestionFiltering_R81897(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    If winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" _
       OrElse winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" _
       Then

      WindowQuestionFiltering_R87165(SourceWindow, wrapProps, winProps, wsProps)

    End If '(if condition is satisfied)

    ' This test uses the "Standard" branding value, so for series 19 and 24 it cannot match when
    ' the previous rule did. At most one of R87165 and R87173 runs, judged on the branding value
    ' at each test.
    If winProps.iSeriesID = 19 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" OrElse winProps.iSeriesID = 24 AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" Then
      'if these are all met , go to function
      WindowQuestionFiltering_R87173(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    ' The four clauses cover series 19 or 24, each with mortise one or two point, all requiring an
    ' internal-only answer other than "Yes". Series 23 with a mortise lock does not reach R84583.
    If winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       OrElse winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       OrElse winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       OrElse winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       Then
      'if these are all met , go to function
      WindowQuestionFiltering_R84583(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" _
       Then

      If winProps.Q328_Hardware_LockColor IsNot Nothing Then
        winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Color Match")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(81376, "Hardware", "Lock Color", "Color Match", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' `Visible = True` shows the whole question, not just one choice. The custom lock colour
    ' question is only shown here; this method never hides it.
    If winProps.QV328_Hardware_LockColorAnswer = "Custom" Then

      If winProps.Q343_Hardware_CustomLockColor IsNot Nothing Then
        winProps.Q343_Hardware_CustomLockColor.Visible = True

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(13410, "Hardware", "Custom Lock Color", "", _
                            SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Only the two-point mortise lock reaches R66090, while the one-point lock does not.
    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" Then
      'if these are all met , go to function
      WindowQuestionFiltering_R66090(SourceWindow, wrapProps, winProps, wsProps)
    End If 'if condition is met

    ' Most clauses pair a mortise lock with one of the brass or door-colour lock colours. The two
    ' series-2 clauses ignore the lock entirely and reuse the cached custom condition and the
    ' price-list override. Worked case: series 2, internal-only "No", and override "Slider USD
    ' 2016" hides "No Key Lock" with any lock type.
    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Brass" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Brass PVD Finish" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Door Exterior Color / Brass Plated Interior" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Door Exterior Color / Brushed Chrome Interior" _
       OrElse winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso isClientSliderUSD2016() _
       OrElse winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso winProps.QV339_UnitType_PriceListOverrideAnswer = "Slider USD 2016" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Euro Brass Plated" _
       OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso winProps.QV328_Hardware_LockColorAnswer = "Euro Brass Plated" _
       Then

      If winProps.Q341_Hardware_KeyedOption IsNot Nothing Then
        winProps.Q341_Hardware_KeyedOption.Answers.SetVisible(False, "No Key Lock")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(66125, "Hardware", "Keyed Option", "No Key Lock", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Any keyed-alike answer other than "Keyed Alike", including "Unanswered", hides the whole
    ' "Keyed Alike with" question.
    If winProps.QV216_Hardware_KeyedAlikeAnswer <> "Keyed Alike" Then

      If winProps.Q344_Hardware_KeyedAlikewith IsNot Nothing Then
        winProps.Q344_Hardware_KeyedAlikewith.Visible = False

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(13924, "Hardware", "Keyed Alike with", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Three clauses, one for each of the 2-, 3- and 4-panel sliding types, each requiring the
    ' keyed option "With Keylock". The Keyed Alike question is shown as a whole.
    If winProps.iPType = ProductTypes.SlidingDoor2Panel AndAlso winProps.QV345_Hardware_KeyedOptionAnswer = "With Keylock" OrElse winProps.iPType = ProductTypes.SlidingDoor3Panel AndAlso winProps.QV345_Hardware_KeyedOptionAnswer = "With Keylock" OrElse winProps.iPType = ProductTypes.SlidingDoor4Panel AndAlso winProps.QV345_Hardware_KeyedOptionAnswer = "With Keylock" Then

      If winProps.Q216_Hardware_KeyedAlike IsNot Nothing Then
        winProps.Q216_Hardware_KeyedAlike.Visible = True

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(13990, "Hardware", "Keyed Alike", "", _
                            SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Here the internal-only answer must be exactly "No", unlike the `<> "Yes"` tests. An
    ' "Unanswered" internal-only value therefore keeps "None" visible on the security bar
    ' question.
    If winProps.QV104_UnitType_ProductBrandingAnswer = "Classic" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" _
       OrElse winProps.QV104_UnitType_ProductBrandingAnswer = "Omega" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" _
       Then

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "None")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(13751, "Hardware", "Security Bar", "None", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' The branding and exact-"No" test mirrors the previous rule but acts on the footlock
    ' question.
    If winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then

      If winProps.Q342_Hardware_Footlock IsNot Nothing Then
        winProps.Q342_Hardware_Footlock.Answers.SetVisible(False, "None")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(13752, "Hardware", "Footlock", "None", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' The condition is constant, so "Prepped for Footlock" is hidden on every call whenever the
    ' footlock question exists.
    If True Then

      If winProps.Q342_Hardware_Footlock IsNot Nothing Then
        winProps.Q342_Hardware_Footlock.Answers.SetVisible(False, "Prepped for Footlock")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(72792, "Hardware", "Footlock", "Prepped for Footlock", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

      If winProps.Q342_Hardware_Footlock IsNot Nothing Then
        winProps.Q342_Hardware_Footlock.Answers.SetVisible(False, "Footlock Black")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(90639, "Hardware", "Footlock", "Footlock Black", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' One condition hides two security bar choices. Each hide repeats its own null check and
    ' writes its own history entry.
    If winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "Prep for Security Bar")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(73087, "Hardware", "Security Bar", "Prep for Security Bar", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "Prep for Adjusted Security Bar")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(90620, "Hardware", "Security Bar", "Prep for Adjusted Security Bar", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This reads as (unit type not "Panel Only" and internal-only not "Yes") or (SlidingDoor2Panel
    ' with width over 94.25). Worked case: a "Panel Only" 2-panel unit with width 95 still matches
    ' through the second clause.
    If winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" _
       OrElse winProps.iPType = ProductTypes.SlidingDoor2Panel AndAlso winProps.DV95_FrameWidthValue > 94.25 _
       Then

      If winProps.Q20_Hardware_LockType IsNot Nothing Then
        winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Prep for Mortise Handle")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(73088, "Hardware", "Lock Type", "Prep for Mortise Handle", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q20_Hardware_LockType IsNot Nothing Then
        winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Prep for Mortise Handle 2 Pt")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(74049, "Hardware", "Lock Type", "Prep for Mortise Handle 2 Pt", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' For any internal-only answer but "Yes", two door-colour lock colours and both adjustable
    ' security bar colours are hidden. Each change is checked and logged separately.
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

      If winProps.Q328_Hardware_LockColor IsNot Nothing Then
        winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brass Plated Interior")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(69734, "Hardware", "Lock Color", "Door Exterior Color / Brass Plated Interior", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q328_Hardware_LockColor IsNot Nothing Then
        winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brushed Chrome Interior")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(69735, "Hardware", "Lock Color", "Door Exterior Color / Brushed Chrome Interior", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "Adjustable Security Bar White")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(90621, "Hardware", "Security Bar", "Adjustable Security Bar White", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Answers.SetVisible(False, "Adjustable Security Bar Black")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(90622, "Hardware", "Security Bar", "Adjustable Security Bar Black", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This test uses the window set's base product type, not the window's own. Its threshold is
    ' 94.125 rather than 94.25, so a width of 94.2 hides the whole security bar question here but
    ' fails the 94.25 tests above.
    If wsProps.iWSBasePType = ProductTypes.SlidingDoor2Panel AndAlso winProps.DV95_FrameWidthValue > 94.125 Then

      If winProps.Q346_Hardware_SecurityBar IsNot Nothing Then
        winProps.Q346_Hardware_SecurityBar.Visible = False

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(90035, "Hardware", "Security Bar", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This test is on the window set's product type. It hides the whole slider handle height
    ' question, while the answer-level rules below still change its choices.
    If wsProps.iWSPType = ProductTypes.MultiSlideDoor Then

      If winProps.Q347_Hardware_SliderHandleHeight IsNot Nothing Then
        winProps.Q347_Hardware_SliderHandleHeight.Visible = False

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(72437, "Hardware", "Slider Handle Height", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' Non-internal views lose the H1 and H2 height choices.
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then

      If winProps.Q347_Hardware_SliderHandleHeight IsNot Nothing Then
        winProps.Q347_Hardware_SliderHandleHeight.Answers.SetVisible(False, "H1")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(69036, "Hardware", "Slider Handle Height", "H1", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q347_Hardware_SliderHandleHeight IsNot Nothing Then
        winProps.Q347_Hardware_SliderHandleHeight.Answers.SetVisible(False, "H2")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(72215, "Hardware", "Slider Handle Height", "H2", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' This rule runs after the previous one, so for a mortise lock H2 ends up visible and H3
    ' hidden. Worked case: internal-only "No" with "Mortise One Point" hides H1 and H3 and leaves
    ' H2 shown. Moving this block above the previous one would leave H2 hidden.
    If winProps.QV324_Hardware_LockTypeAnswer = "Mortise One Point" OrElse winProps.QV324_Hardware_LockTypeAnswer = "Mortise Two Point" Then

      If winProps.Q347_Hardware_SliderHandleHeight IsNot Nothing Then
        winProps.Q347_Hardware_SliderHandleHeight.Answers.SetVisible(False, "H3")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(72214, "Hardware", "Slider Handle Height", "H3", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

      If winProps.Q347_Hardware_SliderHandleHeight IsNot Nothing Then
        ' `SetVisible(True, …)` restores a single choice, and the history entry is logged as a
        ' Show action.
        winProps.Q347_Hardware_SliderHandleHeight.Answers.SetVisible(True, "H2")

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(72216, "Hardware", "Slider Handle Height", "H2", _
                            SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' With the precedence rules this means: internal-only not "Yes", or base type not
    ' SlidingDoor2Panel, or series not 18, or a complete-door answer other than "Half Door (1 Set
    ' of Panel)" with screen configuration "Exterior Track" or "Unanswered". Worked case:
    ' internal-only "Yes", SlidingDoor2Panel, series 18 and a half door fails every clause, so the
    ' cut panel handle question keeps its visibility. The same unit with any other complete-door
    ' answer and "Exterior Track" hides it.
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" _
       OrElse winProps.iBasePType <> ProductTypes.SlidingDoor2Panel _
       OrElse winProps.iSeriesID <> 18 _
       OrElse winProps.QV265_Frame_CompleteDoorAnswer <> "Half Door (1 Set of Panel)" _
       AndAlso winProps.QV308_Screen_LumaScreenConfigurationAnswer = "Exterior Track" _
       OrElse winProps.QV265_Frame_CompleteDoorAnswer <> "Half Door (1 Set of Panel)" _
       AndAlso winProps.QV308_Screen_LumaScreenConfigurationAnswer = "Unanswered" _
       Then

      If winProps.Q348_Hardware_CutPanelHandle IsNot Nothing Then
        winProps.Q348_Hardware_CutPanelHandle.Visible = False

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(84212, "Hardware", "Cut Panel Handle", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

    ' The group is hidden when the series text is missing or does not contain "Entranceways",
    ' matched in any letter case. The nested test then also excludes entry doors and series 20.
    If String.IsNullOrEmpty(winProps.sSeries) OrElse winProps.sSeries.IndexOf("Entranceways", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then

      If winProps.iPType <> ProductTypes.EntryDoor AndAlso winProps.iSeriesID <> 20 Then

        If winProps.Group25_DoorPanel IsNot Nothing Then
          ' `HideAllQuestions` acts on the whole door panel group. The history entry has empty
          ' question and answer captions because no single question is named.
          winProps.Group25_DoorPanel.Questions.HideAllQuestions()

          If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
            SharedLibrary.AddQAScriptHistory(56006, "Door Panel", "", "", _
                              SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
          End If 'CanViewQAScriptHistory

        End If '(if Group exists)

      End If '(if condition is satisfied)

    End If '(if condition is satisfied)

    ' The listed types are 2- and 3-panel sliding, lift-and-slide, and multi-slide. A 4-panel
    ' sliding door keeps the sidelite panel group.
    If winProps.iPType = ProductTypes.SlidingDoor2Panel OrElse winProps.iPType = ProductTypes.SlidingDoor3Panel OrElse winProps.iPType = ProductTypes.LiftAndSlideDoor OrElse winProps.iPType = ProductTypes.MultiSlideDoor Then

      If winProps.Group23_SidelitePanel IsNot Nothing Then
        winProps.Group23_SidelitePanel.Questions.HideAllQuestions()

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(56015, "Sidelite Panel", "", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Group exists)

    End If '(if condition is satisfied)

    ' This reads as: security bar answer not "Security Bar", or (series not 19, base colour "White
    ' #141" and paint "No"), or (series 19, exterior aluminium colour "White #141" and paint
    ' "No"). Series 19 is tested on a different colour question from other series. Worked case:
    ' series 19 with base colour "White #141", paint "No", and a different aluminium colour keeps
    ' the security bar colour question visible when a security bar is chosen.
    If winProps.QV349_Hardware_SecurityBarAnswer <> "Security Bar" _
       OrElse winProps.iSeriesID <> 19 AndAlso winProps.QV340_BaseColor_BaseColorAnswer = "White #141" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "No" _
       OrElse winProps.iSeriesID = 19 AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" AndAlso winProps.QV325_ColorFinish_PaintAnswer = "No" _
       Then

      If winProps.Q350_ColorFinish_SecurityBarColor IsNot Nothing Then
        winProps.Q350_ColorFinish_SecurityBarColor.Visible = False

        If Me.SeldaVexAppConfig.CanViewQAScriptHistory Then
          SharedLibrary.AddQAScriptHistory(59943, "Color / Finish", "Security Bar Color", "", _
                            SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If 'CanViewQAScriptHistory

      End If '(if Q exists)

    End If '(if condition is satisfied)

  End Sub


End Class
