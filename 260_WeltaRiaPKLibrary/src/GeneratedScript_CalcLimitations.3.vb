' Adds rule-based calculation limitations for one window to the limitation list held by the common
' object, after the base class has applied its own. The override wraps the window and its parent
' wrapping, grille application, window set and window group in per-level info objects. It runs six
' staged rule groups with them, then evaluates a long series of rule conditions built from
' question answers, visibility checks, numeric identifiers and custom conditions. Each matching
' rule either creates a limitation inline or hands the same info objects to a dedicated rule
' method, and several of those go through AddLanguageLimitations to pick English and French
' messages. Custom conditions are computed at most once per window info object through paired
' CFNotSet_/CF_ fields, so the order of the rules decides where each is first computed.
Option Explicit On

Imports System.Math
Imports WeltaRia.PKBase
Imports ZALDETIA.PK125.PK_CommonFunctions
Imports ZALDETIA.PK125.RevisitedPropertyDefinitions.PropValueAssignment
Imports ZALDETIA.PK125.CalcLimitinfo.CalcLimitInfo

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    ''' <summary>
    ''' Builds the rule context for one window and applies every rule in a fixed order. It returns
    ''' nothing; its only output is what it appends to SourceCommon.LimitationErrors.
    ''' </summary>
    <JitInPKCaching()>
    Protected Overrides Sub ApplyRuleBasedLimitations(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal SourceWindow As WeltaRia.AWindow)

        ' The base implementation runs first and gets the arguments before any null check, so it
        ' still sees them when this override then exits early.
        MyBase.ApplyRuleBasedLimitations(SourceCommon, SourceWindow)

        ' Without a common object there is no limitation list to add to, so none of the rules
        ' below can run.
        If (SourceCommon Is Nothing) Then Exit Sub
        ' Every level is reached from the window, so a missing window ends the method before any
        ' info object is built.
        If (SourceWindow Is Nothing) Then Exit Sub

        Dim WindowObject As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim Grilleapp As WeltaRia.AGrilleApp = Nothing
        Dim Windowset As WeltaRia.AWindowset = Nothing
        Dim WindowGroup As WeltaRia.AWindowGroup = Nothing

        ' The parent wrapping and the grille application are read straight from the window and may
        ' be Nothing; they go to their info constructors unchanged.
        Wrapping = WindowObject.ParentWrapping
        Grilleapp = WindowObject.Grilleapp
        Windowset = WindowObject.ParentWindowset
        ' The window group is reachable only through the window set, so when the window has no
        ' parent set, WindowGroup stays Nothing.
        If (Windowset IsNot Nothing) Then
            WindowGroup = Windowset.ParentWindowGroup
        End If

        ' There is one info object per level. All five go together to every staged and per-rule
        ' method, so those methods share the same snapshot and the same cached custom-condition
        ' results.
        Dim GAI_levelObj_lim As GrilleAppInfo_LIM = New GrilleAppInfo_LIM(Grilleapp)
        Dim WI_levelObj_lim As WindowInfo_LIM
        Dim WRAP_levelObj_lim As WrapInfo_LIM = New WrapInfo_LIM(Wrapping)
        ' A new window info object is built on each call, so its CFNotSet_ flags start fresh for
        ' each window and cached conditions never carry over from an earlier window.
        WI_levelObj_lim = New WindowInfo_LIM(WindowObject)
        Dim WS_levelObj_lim As WindowSetInfo_LIM = New WindowSetInfo_LIM(Windowset)
        Dim WG_levelObj_lim As WindowGroupInfo_LIM = New WindowGroupInfo_LIM(WindowGroup)

        ' As written, this flag is set to True and never changed, so the six staged groups always
        ' run before the individual rules below.
        Dim isPerformancePath As Boolean = True

        ' Reused by every inline rule; each assignment creates a new limitation before it is
        ' checked against the list.
        Dim myLimitation As Limitations

		If (isPerformancePath = True) Then

			' The stages run in sequence on the same info objects. Any custom condition that one
			' of them has computed is already cached when later rules read it.
			ApplyRuleBasedLimitations_S1(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		    ApplyRuleBasedLimitations_S2(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		    ApplyRuleBasedLimitations_S3(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		    ApplyRuleBasedLimitations_S4(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		    ApplyRuleBasedLimitations_S5(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		    ApplyRuleBasedLimitations_S6(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
		End If

        'R72587_Conditions
        If (WI_levelObj_lim.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView)) Then
            ' IsEnglish is computed lazily: CustomCondition runs only the first time a rule needs
            ' it for this window. Clearing the NotSet flag after the value is stored is what lets
            ' later rules reuse CF_IsEnglish instead of calling CustomCondition again.
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                ' The condition gets the group, wrapping, set and window objects; any of them
                ' except the window may be Nothing here.
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' This is Information level only. When IsEnglish does not hold, this rule adds nothing
            ' for the panel answer.
            If (WI_levelObj_lim.CF_IsEnglish) Then
                'R72587 - English
                myLimitation = CreateLimitation(GetRuleMessage_71756, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView)
                ' The question recorded as source is the same question that triggered the rule.
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView)
                ' The limitation is appended only if the list does not already report containing
                ' it, so an entry that compares equal is not added twice.
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If
            
        End If

        'R72588_Conditions
        If (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType)) Then
            ' R72589 below uses the same lock-type test. The two rules split on IsEnglish and
            ' IsFrench, so a window can get both messages, one, or neither.
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            If (WI_levelObj_lim.CF_IsEnglish) Then
                'R72588 - English
                myLimitation = CreateLimitation(GetRuleMessage_72104, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView)
                ' Both the panel-view question and the lock-type question are recorded as sources.
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView, WI_levelObj_lim.Q96_Hardware_LockType)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R72589_Conditions
        If (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType)) Then
            ' IsFrench has its own cache flag, separate from IsEnglish.
            If WI_levelObj_lim.CFNotSet_IsFrench Then
                WI_levelObj_lim.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsFrench = False
            End If
            If (WI_levelObj_lim.CF_IsFrench) Then
                'R72589 - French
                myLimitation = CreateLimitation(GetRuleMessage_72105, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView)
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q108_UnitType_OperatingPanelExteriorView, WI_levelObj_lim.Q96_Hardware_LockType)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R73382_Conditions
        Dim R73382_condition As Boolean
        ' R73382 holds when a visible assembly answer equals the knocked-down string and a visible
        ' lock type equals either mortise answer.
        R73382_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
        If (R73382_condition) Then
            ' This line is reached only when the one-point lock test passed. A false result falls
            ' through to the second branch.
            R73382_condition = (WI_levelObj_lim.QV107_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)" AndAlso IsVisible(WI_levelObj_lim.Q107_UnitType_Assembly))
        End If
        ' The second branch tests assembly first and then the two-point lock. The combined result
        ' is (one point AND assembly) OR (assembly AND two point).
        If (R73382_condition = False) Then
            R73382_condition = (WI_levelObj_lim.QV107_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)" AndAlso IsVisible(WI_levelObj_lim.Q107_UnitType_Assembly))
            If (R73382_condition) Then
                R73382_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
            End If
        End If
        If (R73382_condition) Then
            ' The rule's own method gets the full context and decides what to add.
            ApplyRuleBasedLimitations_R73382(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R90586_Conditions
        If (Not String.IsNullOrEmpty(WI_levelObj_lim.sPType) AndAlso WI_levelObj_lim.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ' IsNullOrEmpty guards the case-insensitive IndexOf, so any sPType containing
            ' "Sliding" in any casing qualifies, for example "Left SLIDING". ISUSACUSTOMER is
            ' computed only for those windows.
            If WI_levelObj_lim.CFNotSet_ISUSACUSTOMER Then
                WI_levelObj_lim.CF_ISUSACUSTOMER = CustomCondition("ISUSACUSTOMER", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_ISUSACUSTOMER = False
            End If
            If (WI_levelObj_lim.CF_ISUSACUSTOMER) Then
                ApplyRuleBasedLimitations_R90586(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
            End If

        End If

        'R90042_Conditions
        Dim R90042_condition As Boolean
        ' R90042 needs series 23, a visible door-model answer equal to the tested string, a
        ' visible lift-and-slide lock and IsEnglish, with the call height being either of two
        ' answers. This first branch tests the first call-height answer.
        R90042_condition = (WI_levelObj_lim.iSeriesID = 23 AndAlso WI_levelObj_lim.DV109_CallHeightAnswer = "6-1081" AndAlso IsVisible(WI_levelObj_lim.D109_CallHeight))
        If (R90042_condition) Then
            R90042_condition = (WI_levelObj_lim.QV102_Garden_DoorModelAnswer = "Eclispe" AndAlso IsVisible(WI_levelObj_lim.Q102_Garden_DoorModel))
        End If
        If (R90042_condition) Then
            R90042_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
        End If
        If (R90042_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' The condition takes the cached IsEnglish value. A non-English window therefore falls
            ' into the second branch, which fails at the same IsEnglish test.
            R90042_condition = WI_levelObj_lim.CF_IsEnglish
        End If
        ' The second branch repeats the same tests; only the call-height answer differs.
        If (R90042_condition = False) Then
            R90042_condition = (WI_levelObj_lim.iSeriesID = 23 AndAlso WI_levelObj_lim.DV109_CallHeightAnswer = "81 1/281.5" AndAlso IsVisible(WI_levelObj_lim.D109_CallHeight))
            If (R90042_condition) Then
                R90042_condition = (WI_levelObj_lim.QV102_Garden_DoorModelAnswer = "Eclispe" AndAlso IsVisible(WI_levelObj_lim.Q102_Garden_DoorModel))
            End If
            If (R90042_condition) Then
                R90042_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
            End If
            If (R90042_condition) Then
                If WI_levelObj_lim.CFNotSet_IsEnglish Then
                    WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsEnglish = False
                End If
                R90042_condition = WI_levelObj_lim.CF_IsEnglish
            End If
        End If
        If (R90042_condition) Then
            ' Error level. The lock-type question is the limitation source, and the door-model
            ' question is recorded with it.
            myLimitation = CreateLimitation(GetRuleMessage_90045, WeltaRia.LimitationLevels.Error, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q96_Hardware_LockType)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q96_Hardware_LockType, WI_levelObj_lim.Q102_Garden_DoorModel)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If

        'R90044_Conditions
        Dim R90044_condition As Boolean
        ' R90044 repeats R90042's tests exactly but needs IsEnglish to be false, so a window gets
        ' at most one of the two Error messages.
        R90044_condition = (WI_levelObj_lim.iSeriesID = 23 AndAlso WI_levelObj_lim.DV109_CallHeightAnswer = "6-1081" AndAlso IsVisible(WI_levelObj_lim.D109_CallHeight))
        If (R90044_condition) Then
            R90044_condition = (WI_levelObj_lim.QV102_Garden_DoorModelAnswer = "Eclispe" AndAlso IsVisible(WI_levelObj_lim.Q102_Garden_DoorModel))
        End If
        If (R90044_condition) Then
            R90044_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
        End If
        If (R90044_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' The value is negated here. A window where IsEnglish is true drops to the second
            ' branch, which then fails at the same negation.
            R90044_condition = (WI_levelObj_lim.CF_IsEnglish = False)
        End If
        If (R90044_condition = False) Then
            R90044_condition = (WI_levelObj_lim.iSeriesID = 23 AndAlso WI_levelObj_lim.DV109_CallHeightAnswer = "81 1/281.5" AndAlso IsVisible(WI_levelObj_lim.D109_CallHeight))
            If (R90044_condition) Then
                R90044_condition = (WI_levelObj_lim.QV102_Garden_DoorModelAnswer = "Eclispe" AndAlso IsVisible(WI_levelObj_lim.Q102_Garden_DoorModel))
            End If
            If (R90044_condition) Then
                R90044_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(WI_levelObj_lim.Q96_Hardware_LockType))
            End If
            If (R90044_condition) Then
                If WI_levelObj_lim.CFNotSet_IsEnglish Then
                    WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsEnglish = False
                End If
                R90044_condition = (WI_levelObj_lim.CF_IsEnglish = False)
            End If
        End If
        If (R90044_condition) Then
            ' The level, source and recorded questions match R90042; only the message differs.
            myLimitation = CreateLimitation(GetRuleMessage_90047, WeltaRia.LimitationLevels.Error, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q96_Hardware_LockType)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q96_Hardware_LockType, WI_levelObj_lim.Q102_Garden_DoorModel)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If

        'R58518_Conditions
        If (WS_levelObj_lim.iWSPType = 24 OrElse WS_levelObj_lim.iWSPType = 25 OrElse WS_levelObj_lim.iWSPType = 26 OrElse WS_levelObj_lim.iWSPType = 27) Then
            ' R58518 depends only on the window set's type, which must be one of the four values
            ' 24 to 27.
            ApplyRuleBasedLimitations_R58518(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R58514_Conditions
        If (WI_levelObj_lim.iSeriesID = 1) Then
            ' R58514 here and R58511 below are chosen by series identifier alone; no question
            ' answer is tested.
            ApplyRuleBasedLimitations_R58514(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R58511_Conditions
        If (WI_levelObj_lim.iSeriesID = 18) Then
            ApplyRuleBasedLimitations_R58511(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R89801_Conditions
        Dim R89801_condition As Boolean
        ' R89801 needs iPType 1, plus a visible transom-frame answer and a visible exterior-frame
        ' answer, each equal to its tested string.
        R89801_condition = (WI_levelObj_lim.iPType = 1 AndAlso WI_levelObj_lim.QV110_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(WI_levelObj_lim.Q110_Frame_TransomFrameMaterial))
        If (R89801_condition) Then
            R89801_condition = (WI_levelObj_lim.QV21_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(WI_levelObj_lim.Q21_Frame_ExteriorFrameMaterial))
        End If
        If (R89801_condition) Then
            ApplyRuleBasedLimitations_R89801(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R66716_Conditions
        Dim R66716_condition As Boolean
        ' R66716 needs iPType 1 and a visible glass-family answer that is neither "Unanswered" nor
        ' "No Glass". The width check itself is in ApplyRuleBasedLimitations_R66716.
        R66716_condition = (WI_levelObj_lim.iPType = 1 AndAlso WI_levelObj_lim.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered" AndAlso IsVisible(WI_levelObj_lim.Q10_DoorPanel_DoorGlassFamily))
        If (R66716_condition) Then
            R66716_condition = (WI_levelObj_lim.QV10_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" AndAlso IsVisible(WI_levelObj_lim.Q10_DoorPanel_DoorGlassFamily))
        End If
        If (R66716_condition) Then
            ApplyRuleBasedLimitations_R66716(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R62822_Conditions
        Dim R62822_condition As Boolean
        ' R62822 tests the window's own iPType, while R62823 below tests the window set's
        ' iWSPType. Both also need a visible "Transom" venting answer and iGPI 10.
        R62822_condition = (WI_levelObj_lim.iPType = 1 AndAlso WI_levelObj_lim.QV65_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(WI_levelObj_lim.Q65_UnitType_OperationVenting))
        If (R62822_condition) Then
            R62822_condition = (WI_levelObj_lim.iGPI = 10)
        End If
        If (R62822_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' English windows get 62822. The limitation type is TransomRelated, and its source is
            ' the window's grille pattern rather than a question.
            If (WI_levelObj_lim.CF_IsEnglish) Then
                'R62822 - English
                myLimitation = CreateLimitation(GetRuleMessage_62822, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.TransomRelated, WI_levelObj_lim.oWindow.Grillepattern)
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q65_UnitType_OperationVenting)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R62823_Conditions
        Dim R62823_condition As Boolean
        R62823_condition = (WI_levelObj_lim.QV65_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(WI_levelObj_lim.Q65_UnitType_OperationVenting))
        If (R62823_condition) Then
            ' The window set must be of type 1, and the window's pattern identifier must be 10.
            R62823_condition = (WS_levelObj_lim.iWSPType = 1 AndAlso WI_levelObj_lim.iGPI = 10)
        End If
        If (R62823_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' This test is the negation of R62822's language test, so no window gets both 62822
            ' and 62823.
            If (WI_levelObj_lim.CF_IsEnglish = False) Then
                myLimitation = CreateLimitation(GetRuleMessage_62823, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.TransomRelated, WI_levelObj_lim.oWindow.Grillepattern)
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q65_UnitType_OperationVenting)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R73874_Conditions
        Dim R73874_condition As Boolean
        ' R73874 and R90249 both need iGPI 5 and differ only in the visible division-type answer,
        ' "Custom" or "None", so at most one of them applies.
        R73874_condition = (WI_levelObj_lim.QV111_GPQA_GrilleDivisionTypeAnswer = "Custom" AndAlso IsVisible(WI_levelObj_lim.Q111_GPQA_GrilleDivisionType))
        If (R73874_condition) Then
            R73874_condition = (WI_levelObj_lim.iGPI = 5)
        End If
        If (R73874_condition) Then
            ' The messages for this rule come through AddLanguageLimitations, so both language
            ' conditions are checked there.
            ApplyRuleBasedLimitations_R73874(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R90249_Conditions
        Dim R90249_condition As Boolean
        R90249_condition = (WI_levelObj_lim.iGPI = 5)
        If (R90249_condition) Then
            R90249_condition = (WI_levelObj_lim.QV111_GPQA_GrilleDivisionTypeAnswer = "None" AndAlso IsVisible(WI_levelObj_lim.Q111_GPQA_GrilleDivisionType))
        End If
        If (R90249_condition) Then
            ApplyRuleBasedLimitations_R90249(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R90594_Conditions
        Dim R90594_condition As Boolean
        ' R90594 holds for grille application 7 with any iGPI other than 100. For example, iGAI 7
        ' with iGPI 1 or 5 passes, while iGAI 7 with iGPI 100 does not.
        R90594_condition = (GAI_levelObj_lim.iGAI = 7 AndAlso WI_levelObj_lim.iGPI <> 100)
        If (R90594_condition = False) Then
            R90594_condition = (GAI_levelObj_lim.iGAI = 7 AndAlso WI_levelObj_lim.iGPI = 1)
        End If
        If (R90594_condition) Then
            ' The per-rule method still checks the grid counts before it adds anything.
            ApplyRuleBasedLimitations_R90594(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R74302_Conditions
        If (WI_levelObj_lim.iPType = 83) Then
            ' R74302 is chosen by iPType 83 alone.
            ApplyRuleBasedLimitations_R74302(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R79792_Conditions
        Dim R79792_condition As Boolean
        ' R79792 needs series 16, a visible base-color answer other than the tested one, a visible
        ' paint answer, and all of IsEnglish, IsToplitePresent and IsThisASeries1. This first
        ' branch covers paint "No"; the second covers paint "Interior".
        R79792_condition = (WI_levelObj_lim.iSeriesID = 16 AndAlso WI_levelObj_lim.QV88_BaseColor_BaseColorAnswer <> "Cream White #137" AndAlso IsVisible(WI_levelObj_lim.Q88_BaseColor_BaseColor))
        If (R79792_condition) Then
            R79792_condition = (WI_levelObj_lim.QV16_ColorFinish_PaintAnswer = "No" AndAlso IsVisible(WI_levelObj_lim.Q16_ColorFinish_Paint))
        End If
        If (R79792_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            R79792_condition = WI_levelObj_lim.CF_IsEnglish
        End If
        If (R79792_condition) Then
            If WI_levelObj_lim.CFNotSet_IsToplitePresent Then
                WI_levelObj_lim.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsToplitePresent = False
            End If
            ' Custom conditions are checked in order and only while the rule still holds, so
            ' IsToplitePresent is computed only for windows that passed every earlier test.
            R79792_condition = WI_levelObj_lim.CF_IsToplitePresent
        End If
        If (R79792_condition) Then
            If WI_levelObj_lim.CFNotSet_IsThisASeries1 Then
                WI_levelObj_lim.CF_IsThisASeries1 = CustomCondition("IsThisASeries1", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsThisASeries1 = False
            End If
            R79792_condition = WI_levelObj_lim.CF_IsThisASeries1
        End If
        ' If the first branch failed for any reason, including a custom condition, the second
        ' branch runs everything again with the "Interior" paint answer. Because of the cache, no
        ' custom condition is computed twice.
        If (R79792_condition = False) Then
            R79792_condition = (WI_levelObj_lim.iSeriesID = 16 AndAlso WI_levelObj_lim.QV88_BaseColor_BaseColorAnswer <> "Cream White #137" AndAlso IsVisible(WI_levelObj_lim.Q88_BaseColor_BaseColor))
            If (R79792_condition) Then
                R79792_condition = (WI_levelObj_lim.QV16_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(WI_levelObj_lim.Q16_ColorFinish_Paint))
            End If
            If (R79792_condition) Then
                If WI_levelObj_lim.CFNotSet_IsEnglish Then
                    WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsEnglish = False
                End If
                R79792_condition = WI_levelObj_lim.CF_IsEnglish
            End If
            If (R79792_condition) Then
                If WI_levelObj_lim.CFNotSet_IsToplitePresent Then
                    WI_levelObj_lim.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsToplitePresent = False
                End If
                R79792_condition = WI_levelObj_lim.CF_IsToplitePresent
            End If
            If (R79792_condition) Then
                If WI_levelObj_lim.CFNotSet_IsThisASeries1 Then
                    WI_levelObj_lim.CF_IsThisASeries1 = CustomCondition("IsThisASeries1", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsThisASeries1 = False
                End If
                R79792_condition = WI_levelObj_lim.CF_IsThisASeries1
            End If
        End If
        If (R79792_condition) Then
            ' Error level, with the base-color question as source and the paint question recorded
            ' with it.
            myLimitation = CreateLimitation(GetRuleMessage_79792, WeltaRia.LimitationLevels.Error, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q88_BaseColor_BaseColor)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q88_BaseColor_BaseColor, WI_levelObj_lim.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If

        'R79793_Conditions
        Dim R79793_condition As Boolean
        ' R79793 mirrors R79792 with IsEnglish negated, so the two Error messages never both apply
        ' to one window.
        R79793_condition = (WI_levelObj_lim.iSeriesID = 16 AndAlso WI_levelObj_lim.QV88_BaseColor_BaseColorAnswer <> "Cream White #137" AndAlso IsVisible(WI_levelObj_lim.Q88_BaseColor_BaseColor))
        If (R79793_condition) Then
            R79793_condition = (WI_levelObj_lim.QV16_ColorFinish_PaintAnswer = "No" AndAlso IsVisible(WI_levelObj_lim.Q16_ColorFinish_Paint))
        End If
        If (R79793_condition) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
            ' A false IsEnglish passes here, but the toplite and series conditions must still
            ' hold.
            R79793_condition = (WI_levelObj_lim.CF_IsEnglish = False)
        End If
        If (R79793_condition) Then
            If WI_levelObj_lim.CFNotSet_IsToplitePresent Then
                WI_levelObj_lim.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsToplitePresent = False
            End If
            R79793_condition = WI_levelObj_lim.CF_IsToplitePresent
        End If
        If (R79793_condition) Then
            If WI_levelObj_lim.CFNotSet_IsThisASeries1 Then
                WI_levelObj_lim.CF_IsThisASeries1 = CustomCondition("IsThisASeries1", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsThisASeries1 = False
            End If
            R79793_condition = WI_levelObj_lim.CF_IsThisASeries1
        End If
        ' The second branch covers the "Interior" paint answer with the same negated language
        ' test.
        If (R79793_condition = False) Then
            R79793_condition = (WI_levelObj_lim.iSeriesID = 16 AndAlso WI_levelObj_lim.QV88_BaseColor_BaseColorAnswer <> "Cream White #137" AndAlso IsVisible(WI_levelObj_lim.Q88_BaseColor_BaseColor))
            If (R79793_condition) Then
                R79793_condition = (WI_levelObj_lim.QV16_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(WI_levelObj_lim.Q16_ColorFinish_Paint))
            End If
            If (R79793_condition) Then
                If WI_levelObj_lim.CFNotSet_IsEnglish Then
                    WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsEnglish = False
                End If
                R79793_condition = (WI_levelObj_lim.CF_IsEnglish = False)
            End If
            If (R79793_condition) Then
                If WI_levelObj_lim.CFNotSet_IsToplitePresent Then
                    WI_levelObj_lim.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsToplitePresent = False
                End If
                R79793_condition = WI_levelObj_lim.CF_IsToplitePresent
            End If
            If (R79793_condition) Then
                If WI_levelObj_lim.CFNotSet_IsThisASeries1 Then
                    WI_levelObj_lim.CF_IsThisASeries1 = CustomCondition("IsThisASeries1", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                    WI_levelObj_lim.CFNotSet_IsThisASeries1 = False
                End If
                R79793_condition = WI_levelObj_lim.CF_IsThisASeries1
            End If
        End If
        If (R79793_condition) Then
            myLimitation = CreateLimitation(GetRuleMessage_79793, WeltaRia.LimitationLevels.Error, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q88_BaseColor_BaseColor)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q88_BaseColor_BaseColor, WI_levelObj_lim.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If


        'R84707_Conditions
        If (WI_levelObj_lim.QV116_UnitType_TemplateRequiredAnswer = "Yes" AndAlso IsVisible(WI_levelObj_lim.Q116_UnitType_TemplateRequired)) Then
            ' R84707 and R84708 share the visible template answer "Yes" and split on IsEnglish. A
            ' non-English window gets 84707 and an English window gets 84708, so each such window
            ' gets exactly one.
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If

            If (WI_levelObj_lim.CF_IsEnglish = False) Then
                ' The source is the base-color question; the template question is recorded with
                ' it.
                myLimitation = CreateLimitation(GetRuleMessage_84707, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q88_BaseColor_BaseColor)
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q88_BaseColor_BaseColor, WI_levelObj_lim.Q116_UnitType_TemplateRequired)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R84708_Conditions
        If (WI_levelObj_lim.QV116_UnitType_TemplateRequiredAnswer = "Yes" AndAlso IsVisible(WI_levelObj_lim.Q116_UnitType_TemplateRequired)) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If

            If (WI_levelObj_lim.CF_IsEnglish) Then
                'R84708 - English
                myLimitation = CreateLimitation(GetRuleMessage_84708, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q88_BaseColor_BaseColor)
                myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q88_BaseColor_BaseColor, WI_levelObj_lim.Q116_UnitType_TemplateRequired)
                If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
            End If

        End If

        'R81385_Conditions
        Dim R81385_condition As Boolean
		' Only the lock-type answer is compared, with no visibility test. Either mortise answer
		' selects R81385, even when the lock-type question is hidden.
		R81385_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Mortise One Point")
		If (R81385_condition = False) Then
			R81385_condition = (WI_levelObj_lim.QV96_Hardware_LockTypeAnswer = "Mortise Two Point")
		End If
		If (R81385_condition) Then
            ApplyRuleBasedLimitations_R81385(SourceCommon, GAI_levelObj_lim, WRAP_levelObj_lim, WI_levelObj_lim, WS_levelObj_lim, WG_levelObj_lim)
        End If

        'R88356_Conditions
        If (WI_levelObj_lim.CFNotSet_AnyPaintSetToColorMatch) Then
            ' AnyPaintSetToColorMatch is computed for every window with no earlier filter, and
            ' R88357 below reads the cached value.
            WI_levelObj_lim.CF_AnyPaintSetToColorMatch = CustomCondition("AnyPaintSetToColorMatch", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
            WI_levelObj_lim.CFNotSet_AnyPaintSetToColorMatch = False
        End If
        If (WI_levelObj_lim.CF_AnyPaintSetToColorMatch) Then
            ' IsFrench is computed here only when color match holds.
            If WI_levelObj_lim.CFNotSet_IsFrench Then
                WI_levelObj_lim.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsFrench = False
            End If
        End If
        ' AndAlso short-circuits, so CF_IsFrench is read only when color match is true, which is
        ' exactly when the block above has made sure IsFrench is computed.
        If (WI_levelObj_lim.CF_AnyPaintSetToColorMatch AndAlso WI_levelObj_lim.CF_IsFrench) Then
            'R88356 - French
            myLimitation = CreateLimitation(GetRuleMessage_88356, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q16_ColorFinish_Paint)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If

        'R88357_Conditions
        If (WI_levelObj_lim.CFNotSet_AnyPaintSetToColorMatch) Then
            WI_levelObj_lim.CF_AnyPaintSetToColorMatch = CustomCondition("AnyPaintSetToColorMatch", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
            WI_levelObj_lim.CFNotSet_AnyPaintSetToColorMatch = False
        End If
        ' This is the English counterpart of R88356. A window that meets both language conditions
        ' gets both messages.
        If (WI_levelObj_lim.CF_AnyPaintSetToColorMatch) Then
            If WI_levelObj_lim.CFNotSet_IsEnglish Then
                WI_levelObj_lim.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(WG_levelObj_lim.windowGroup, WRAP_levelObj_lim.oWrap, WS_levelObj_lim.windowSet, WI_levelObj_lim.oWindow))
                WI_levelObj_lim.CFNotSet_IsEnglish = False
            End If
        End If
        ' As with R88356, CF_IsEnglish is read only after color match has made sure it is
        ' computed.
        If (WI_levelObj_lim.CF_AnyPaintSetToColorMatch AndAlso WI_levelObj_lim.CF_IsEnglish) Then
            'R88357 - English
            myLimitation = CreateLimitation(GetRuleMessage_88357, WeltaRia.LimitationLevels.Information, WeltaRia.LimitationTypes.CalcLimitation, WI_levelObj_lim.Q16_ColorFinish_Paint)
            myLimitation.SetSourceWindowQuestions(WI_levelObj_lim.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        End If


    End Sub

    ''' <summary>
    ''' A direct set (iPType 1) with glass: no lite may be wider than 130", messages 73758 (English)
    ''' and 73759 (French). The widths are the window's own lites (oGlassList).
    ''' </summary>
    <JitInPKCaching()>
    Private Sub ApplyRuleBasedLimitations_R66716(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' The flag starts False, so an empty glass list adds nothing.
        Dim bRuleApplies As Boolean = False
        ' The loop does not stop at the first match, and one lite over the limit is enough. Widths
        ' 120 and 131 give True; widths 120 and 130 give False, because the test is strictly
        ' greater.
        For Each oLite As Glass In winProps.oGlassList
            If oLite.Width > 130 Then bRuleApplies = True
        Next
        If bRuleApplies Then
            ' Error level. The frame width is the source and the glass-family question is
            ' recorded, with one message for each language condition that holds.
            AddLanguageLimitations(SourceCommon, winProps, wrapProps, wsProps, wgProps, GetRuleMessage_73758, GetRuleMessage_73759, LimitationLevels.Error, winProps.D38_FrameWidthFree, winProps.Q10_DoorPanel_DoorGlassFamily)
        End If
    End Sub

    ''' <summary>
    ''' A Custom division on pattern 5: how the spacing is measured, 73873 (English) and 73875 (French).
    ''' </summary>
    <JitInPKCaching()>
    Private Sub ApplyRuleBasedLimitations_R73874(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' The division-type question is both the source and the only recorded question.
        ' AddLanguageLimitations decides whether English, French, both or neither are added.
        AddLanguageLimitations(SourceCommon, winProps, wrapProps, wsProps, wgProps, GetRuleMessage_73873, GetRuleMessage_73875, LimitationLevels.Information, winProps.Q111_GPQA_GrilleDivisionType, winProps.Q111_GPQA_GrilleDivisionType)
    End Sub

    ''' <summary>
    ''' Pattern 5 with no divisions: 90250 (English) and 90251 (French).
    ''' </summary>
    <JitInPKCaching()>
    Private Sub ApplyRuleBasedLimitations_R90249(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Same shape as R73874, but with the messages for the no-division case.
        AddLanguageLimitations(SourceCommon, winProps, wrapProps, wsProps, wgProps, GetRuleMessage_90250, GetRuleMessage_90251, LimitationLevels.Information, winProps.Q111_GPQA_GrilleDivisionType, winProps.Q111_GPQA_GrilleDivisionType)
    End Sub

    ''' <summary>
    ''' Grille application 7 (2" SDL) takes bars one way only: a pattern more than one lite wide and
    ''' more than one lite high has crossing bars, 90593 (English) and 90595 (French).
    ''' </summary>
    <JitInPKCaching()>
    Private Sub ApplyRuleBasedLimitations_R90594(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Both counts must be greater than 1 and both questions visible. 2 wide by 3 high adds the
        ' limitation; 1 wide by 4 high does not; nor does 3 by 3 when the height question is
        ' hidden.
        If winProps.QV112_GPQA_NumberWideFloatValue > 1 AndAlso IsVisible(winProps.Q112_GPQA_NumberWideFreeNumeric) AndAlso winProps.QV113_GPQA_NumberHighFloatValue > 1 AndAlso IsVisible(winProps.Q113_GPQA_NumberHighFreeNumeric) Then
            ' The source is the number-wide question. The ParamArray records both the number-wide
            ' and the number-high questions.
            AddLanguageLimitations(SourceCommon, winProps, wrapProps, wsProps, wgProps, GetRuleMessage_90593, GetRuleMessage_90595, LimitationLevels.Error, winProps.Q112_GPQA_NumberWideFreeNumeric, winProps.Q112_GPQA_NumberWideFreeNumeric, winProps.Q113_GPQA_NumberHighFreeNumeric)
        End If
    End Sub

    ''' <summary>
    ''' Adds the English message when IsEnglish holds and the French one when IsFrench holds, each
    ''' once, through the custom conditions stored on the window.
    ''' </summary>
    Private Sub AddLanguageLimitations(ByVal SourceCommon As MIREVELCommon, ByVal winProps As WindowInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM, ByVal EnglishMessage As String, ByVal FrenchMessage As String, ByVal Level As LimitationLevels, ByVal Source As Object, ByVal ParamArray SourceQuestions() As Question)
        ' Unlike the inline rules, both language conditions are computed here up front, even when
        ' only one message will be used. They are cached on the window object for later rules.
        If winProps.CFNotSet_IsEnglish Then
            ' The colon puts the assignment and the flag clear on one line; the flag is still
            ' cleared only after the value is stored.
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
        End If
        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
        End If
        ' Builds a two-element array in which a language that does not hold gives Nothing. For
        ' example, IsEnglish True and IsFrench False give {EnglishMessage, Nothing}, so one
        ' limitation is added; a message passed in as Nothing is skipped the same way.
        For Each message As String In {If(winProps.CF_IsEnglish, EnglishMessage, Nothing), If(winProps.CF_IsFrench, FrenchMessage, Nothing)}
            If message Is Nothing Then Continue For
            ' The type is always CalcLimitation; the level and source come from the caller.
            Dim myLimitation As Limitations = CreateLimitation(message, Level, WeltaRia.LimitationTypes.CalcLimitation, Source)
            ' The same SourceQuestions array is given to each limitation created in the loop.
            myLimitation.SetSourceWindowQuestions(SourceQuestions)
            ' A message already reported by the list as contained is not added again, so calling
            ' this twice for one window adds nothing new.
            If Not SourceCommon.LimitationErrors.Contains(myLimitation) Then SourceCommon.LimitationErrors.Add(myLimitation)
        Next
    End Sub

End Class
