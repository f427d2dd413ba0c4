' Hides certain answers of Unit Type questions on a window, using three filtering rules run in
' order inside one method. Each rule builds a Boolean from custom conditions, product type and
' configuration, the current user and an earlier answer. It then hides answers on the Commodity
' Door or internal-only options question, and records each hide when QA script history may be
' viewed. Custom conditions are cached on the window properties through paired CFNotSet_ flags and
' CF_ values, so each is computed at most once and then shared between the rules.
Imports System
Imports WeltaRia.PopulateWindowBody
Imports WeltaRia.BuildConfiguration
Imports WeltaRia.SharedLibrary
Imports WeltaRia.UCResultSetInfo
Imports SharedLibrary = WeltaRia.SharedLibrary
Imports WeltaRia.PartList
Imports PopulateWindowBody = WeltaRia.PopulateWindowBody
Imports System.Windows.Forms
Imports CommonLibrary.Utils

Partial Public Class GeneratedScript_WindowQuestionFiltering
   Inherits NonCS_WindowQuestionFiltering

#Region "Initialize Scripting Environment"

#Region "Script Variables"

#End Region
#End Region
#Region "Modify Script Properties > As Directed"
#Region "Define Script Properties By Adding Code Below This Line"

#End Region
#End Region
#Region "Question Filtering Rules"
#Region "General_QuestionFilteringRules"
#Region "Window Question Filtering"
''' <summary>
''' Runs three independent rules one after another. ruleApplies is reassigned at the start of each
''' rule, so no rule's outcome carries into the next. Answers are only hidden in this method, never
''' made visible again.
''' </summary>
<JitInPKCachingAttribute()>
Private Sub WindowQuestionFiltering_R75296(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
  ' Holds the running result of the current rule; each later step runs only while that result is
  ' still undecided.
  Dim ruleApplies As Boolean
  ' Lazy cache: the condition is evaluated only while its CFNotSet_ flag is True, then the flag is
  ' cleared. The stored CF_ value is reused by the second rule and by later passes over the same
  ' window properties.
  If winProps.CFNotSet_IsSlabCallWidth30 Then
    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
    winProps.CFNotSet_IsSlabCallWidth30 = False
  End If
  ' The four width checks act as an AND: ruleApplies stays True only if none of IsSlabCallWidth30,
  ' 32, 34 or 36 holds. The first width that holds ends the chain, so the widths after it are
  ' neither evaluated nor cached. For example, if IsSlabCallWidth32 holds, ruleApplies turns False
  ' there and widths 34 and 36 are skipped.
  ruleApplies = Not winProps.CF_IsSlabCallWidth30
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth32 Then
      winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth32 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth32
  End If
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth34 Then
      winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth34 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth34
  End If
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth36 Then
      winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth36 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth36
  End If
  ' From here the checks act as an OR onto the width result: each one runs only while ruleApplies
  ' is still False, and the first that yields True decides the rule.
  If Not ruleApplies Then
    ' Continuing the example, if IsSlabCallHeight79 also holds, ruleApplies stays False and the
    ' user check is reached.
    If winProps.CFNotSet_IsSlabCallHeight79 Then
      winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallHeight79 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallHeight79
  End If
  If Not ruleApplies Then
    ' True only when a user object exists and its Manufacturer flag is False; a missing user
    ' object leaves the rule undecided instead of failing.
    ruleApplies = Not (Me.UserObject Is Nothing OrElse Me.UserObject.Manufacturer)
  End If
  If Not ruleApplies Then
    ' True only for a slab door whose configuration is something other than None.
    ruleApplies = Not (winProps.iPType <> ProductTypes.SlabDoor OrElse winProps.iPConf = ProductConfigurations.None)
  End If
  If Not ruleApplies Then
    ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
  End If
  If Not ruleApplies Then
    If winProps.CFNotSet_ConfigHasTransom Then
      winProps.CF_ConfigHasTransom = CustomCondition("ConfigHasTransom", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_ConfigHasTransom = False
    End If
    ruleApplies = winProps.CF_ConfigHasTransom
  End If
  ' When the rule applies, both "Economy" and "Commodity Stock Program ON" are hidden. Each hide
  ' is skipped if the Commodity Door question is absent from this window.
  If ruleApplies Then
    If winProps.Q10_UnitType_CommodityDoor Is Nothing Then
    Else
      winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Economy")

      ' The history entry depends on the app configuration, but the hide above happens either way.
      If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
        SharedLibrary.AddQAScriptHistory(CInt(74692), "Unit Type", "Commodity Door", "Economy", 3, "", winProps.oWindow) '(74692, 	Unit Type, 	Commodity Door, 	Economy, 	3)
      End If
    End If
    If winProps.Q10_UnitType_CommodityDoor Is Nothing Then
    Else
      winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Stock Program ON")

      If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
        SharedLibrary.AddQAScriptHistory(CInt(76166), "Unit Type", "Commodity Door", "Commodity Stock Program ON", 3, "", winProps.oWindow) '(76166, 	Unit Type, 	Commodity Door, 	Commodity Stock Program ON, 	3)
      End If
    End If
  End If
  ' The second rule repeats the width and height chain. Conditions already cached by the first
  ' rule are read from their CF_ values, and only those the first rule skipped are evaluated now.
  If winProps.CFNotSet_IsSlabCallWidth30 Then
    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
    winProps.CFNotSet_IsSlabCallWidth30 = False
  End If
  ruleApplies = Not winProps.CF_IsSlabCallWidth30
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth32 Then
      winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth32 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth32
  End If
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth34 Then
      winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth34 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth34
  End If
  If ruleApplies Then
    If winProps.CFNotSet_IsSlabCallWidth36 Then
      winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallWidth36 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallWidth36
  End If
  If Not ruleApplies Then
    If winProps.CFNotSet_IsSlabCallHeight79 Then
      winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsSlabCallHeight79 = False
    End If
    ruleApplies = Not winProps.CF_IsSlabCallHeight79
  End If
  If Not ruleApplies Then
    ' IsDev takes the place the user check held in the first rule; a window where IsDev is False
    ' makes this rule apply.
    If winProps.CFNotSet_IsDev Then
      winProps.CF_IsDev = CustomCondition("IsDev", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_IsDev = False
    End If
    ruleApplies = Not winProps.CF_IsDev
  End If
  If Not ruleApplies Then
    ruleApplies = Not (winProps.iPType <> ProductTypes.SlabDoor OrElse winProps.iPConf = ProductConfigurations.None)
  End If
  If Not ruleApplies Then
    ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
  End If
  If Not ruleApplies Then
    If winProps.CFNotSet_ConfigHasTransom Then
      winProps.CF_ConfigHasTransom = CustomCondition("ConfigHasTransom", New CustomWindowQuestionFilterConditionParam(SourceWindow))
      winProps.CFNotSet_ConfigHasTransom = False
    End If
    ruleApplies = winProps.CF_ConfigHasTransom
  End If
  If Not ruleApplies Then
    ' In this rule the user check comes last, after the transom condition.
    ruleApplies = Not (Me.UserObject Is Nothing OrElse Me.UserObject.Manufacturer)
  End If
  ' This rule hides only "Commodity Stock Program QC", with the missing-question guard folded into
  ' the same condition.
  If ruleApplies AndAlso winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
    winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Stock Program QC")

    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
      SharedLibrary.AddQAScriptHistory(CInt(76169), "Unit Type", "Commodity Door", "Commodity Stock Program QC", 3, "", winProps.oWindow) '(76169, 	Unit Type, 	Commodity Door, 	Commodity Stock Program QC, 	3)
    End If
  End If
  ' The third rule depends only on the current Commodity Door answer value. When that value equals
  ' "Economy", the "Yes" answer of the internal-only additional-options question is hidden.
  ruleApplies = winProps.QV10_UnitType_CommodityDoorAnswer = "Economy"
  If ruleApplies AndAlso winProps.Q3_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
    winProps.Q3_UnitType_ShowAdditionalOptionsInternalOnly.Answers.SetVisible(False, "Yes")

    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
      SharedLibrary.AddQAScriptHistory(CInt(75416), "Unit Type", "Show Additional Options  (Internal Only)", "Yes", 3, "", winProps.oWindow) '(75416, 	Unit Type, 	Show Additional Options  (Internal Only), 	Yes, 	3)
    End If
  End If
End Sub
#End Region
#End Region
#End Region
End Class
