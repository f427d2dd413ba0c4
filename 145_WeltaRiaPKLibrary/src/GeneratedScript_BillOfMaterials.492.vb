' Builds short part-ID code strings for window bill-of-materials lookups. It checks rule
' conditions against a window and appends one code fragment for each rule that holds. Each
' fragment is added to a running string and logged through AddHistoryLogEntryStandardValueRule
' with the rule's number and the string so far. Named custom conditions are evaluated lazily
' through CustomCondition and cached on the window-info object in paired CF_ value and CFNotSet_
' flag fields, so each one is computed at most once per window-info instance and is shared with
' the helper functions that receive that object. GetWindowPartIDValue_Case244 builds a fixed
' prefix, adds color and frame letters, then passes the string to helper rule functions whose
' returned string replaces it, and the two _Case243 helpers follow the same append-and-return
' contract for assemblies 15 and 16.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "CUSTOM-CODE"
' *** CUSTOM-CODE ***
    Private Function GetWindowPartIDValue_Case243_R62300(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC243, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Appends "1" to rc when the window meets the first condition set below and "2" when it
        ' meets the negated set, logging these under rules 62302 and 62303. rc is passed ByVal, so
        ' the caller sees the result only through the returned string. When AssemblyID is neither
        ' 15 nor 16, every test stays False and rc comes back unchanged.
        Dim checkString As String = String.Empty
        ' For assembly 15 the answer is the single custom condition A13I509Cstp1. For any other
        ' assembly this stays False and control falls into the assembly-16 blocks below.
        Dim includePart As Boolean = (AssemblyID = 15)
        If includePart Then
            ' The CFNotSet_ flag is True until CustomCondition has been called once for this name,
            ' and the stored CF_ value is reused after that. Because winProps comes from the
            ' caller, a result computed here is also seen by later rules and by the caller.
            ' Clearing the flag only after the value is stored keeps any later check from calling
            ' CustomCondition again.
            If winProps.CFNotSet_A13I509Cstp1 Then
                winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I509Cstp1 = False
            End If
            ' For assembly 15 the first set ends here: A13I509Cstp1 True gives "1", and False
            ' leaves every later block unable to match, because they all require AssemblyID 16.
            includePart = winProps.CF_A13I509Cstp1
        End If
        ' Each following block runs only while no earlier block has matched, which makes this an
        ' OR over pairs. For assembly 16, A11I517C1 through C4 pair in order with A13I509Cstp1
        ' through A13I512Cstp1, and both halves of a pair must hold. Conditions in pairs after a
        ' match are never evaluated, so their cache entries can stay unset.
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                includePart = winProps.CF_A11I517C1
            End If
            If includePart Then
                If winProps.CFNotSet_A13I509Cstp1 Then
                    winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I509Cstp1 = False
                End If
                includePart = winProps.CF_A13I509Cstp1
            End If
        End If
        ' Example: with AssemblyID 16, A11I517C1 False, A11I517C2 True and A13I510Cstp1 True, the
        ' first pair fails, this pair matches, and the C3 and C4 pairs are skipped.
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                includePart = winProps.CF_A11I517C2
            End If
            If includePart Then
                If winProps.CFNotSet_A13I510Cstp1 Then
                    winProps.CF_A13I510Cstp1 = CustomCondition("A13I510Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I510Cstp1 = False
                End If
                includePart = winProps.CF_A13I510Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                includePart = winProps.CF_A11I517C3
            End If
            If includePart Then
                If winProps.CFNotSet_A13I511Cstp1 Then
                    winProps.CF_A13I511Cstp1 = CustomCondition("A13I511Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I511Cstp1 = False
                End If
                includePart = winProps.CF_A13I511Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                includePart = winProps.CF_A11I517C4
            End If
            If includePart Then
                If winProps.CFNotSet_A13I512Cstp1 Then
                    winProps.CF_A13I512Cstp1 = CustomCondition("A13I512Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I512Cstp1 = False
                End If
                includePart = winProps.CF_A13I512Cstp1
            End If
        End If
        ' The history entry records rule 62302, the whole rc after appending, and "1" as the
        ' short-ID value that was matched.
        If includePart Then
            checkString = "1"
            rc &= checkString
            AddHistoryLogEntryStandardValueRule(62302, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "1")
        End If
        ' The second set mirrors the first but negates the A13 condition in each pair, while the
        ' A11I517 selectors stay un-negated. For assembly 15, the cached A13I509Cstp1 decides both
        ' sets, so exactly one of "1" and "2" is appended. For assembly 16 both can be appended:
        ' with C1, C2 and A13I509Cstp1 True and A13I510Cstp1 False, pair one gives "1" and pair
        ' two gives "2", so rc gains "12"; with all four selectors False, neither is appended.
        includePart = (AssemblyID = 15)
        If includePart Then
            If winProps.CFNotSet_A13I509Cstp1 Then
                winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I509Cstp1 = False
            End If
            includePart = Not winProps.CF_A13I509Cstp1
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                includePart = winProps.CF_A11I517C1
            End If
            If includePart Then
                If winProps.CFNotSet_A13I509Cstp1 Then
                    winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I509Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I509Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                includePart = winProps.CF_A11I517C2
            End If
            If includePart Then
                If winProps.CFNotSet_A13I510Cstp1 Then
                    winProps.CF_A13I510Cstp1 = CustomCondition("A13I510Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I510Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I510Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                includePart = winProps.CF_A11I517C3
            End If
            If includePart Then
                If winProps.CFNotSet_A13I511Cstp1 Then
                    winProps.CF_A13I511Cstp1 = CustomCondition("A13I511Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I511Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I511Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                includePart = winProps.CF_A11I517C4
            End If
            If includePart Then
                If winProps.CFNotSet_A13I512Cstp1 Then
                    winProps.CF_A13I512Cstp1 = CustomCondition("A13I512Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I512Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I512Cstp1
            End If
        End If
        ' The "2" fragment goes after any "1" appended above, and its history entry under rule
        ' 62303 shows rc with both fragments.
        If includePart Then
            checkString = "2"
            rc &= checkString
            AddHistoryLogEntryStandardValueRule(62303, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "2")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Evaluates the same two condition sets as GetWindowPartIDValue_Case243_R62300 and shares its
    ''' cached conditions through winProps, but appends "1" under rule 62304 and "3" under rule
    ''' 62306. If both helpers run on the same winProps, the second one finds the conditions the
    ''' first computed already cached. It then calls CustomCondition only for pairs the first one
    ''' skipped.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case243_R62305(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC243, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim checkString As String = String.Empty
        ' This is the assembly-15 test again; the A13I509Cstp1 cache entry is reused if an earlier
        ' rule already set it.
        Dim includePart As Boolean = (AssemblyID = 15)
        If includePart Then
            If winProps.CFNotSet_A13I509Cstp1 Then
                winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I509Cstp1 = False
            End If
            includePart = winProps.CF_A13I509Cstp1
        End If
        ' Works as an OR over the four assembly-16 selector pairs, as in the other helper: the
        ' first pair whose A11I517 selector and A13 condition both hold sets includePart.
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                includePart = winProps.CF_A11I517C1
            End If
            If includePart Then
                If winProps.CFNotSet_A13I509Cstp1 Then
                    winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I509Cstp1 = False
                End If
                includePart = winProps.CF_A13I509Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                includePart = winProps.CF_A11I517C2
            End If
            If includePart Then
                If winProps.CFNotSet_A13I510Cstp1 Then
                    winProps.CF_A13I510Cstp1 = CustomCondition("A13I510Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I510Cstp1 = False
                End If
                includePart = winProps.CF_A13I510Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                includePart = winProps.CF_A11I517C3
            End If
            If includePart Then
                If winProps.CFNotSet_A13I511Cstp1 Then
                    winProps.CF_A13I511Cstp1 = CustomCondition("A13I511Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I511Cstp1 = False
                End If
                includePart = winProps.CF_A13I511Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                includePart = winProps.CF_A11I517C4
            End If
            If includePart Then
                If winProps.CFNotSet_A13I512Cstp1 Then
                    winProps.CF_A13I512Cstp1 = CustomCondition("A13I512Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I512Cstp1 = False
                End If
                includePart = winProps.CF_A13I512Cstp1
            End If
        End If
        ' A match in the first set appends "1" and logs the new rc under rule 62304.
        If includePart Then
            checkString = "1"
            rc &= checkString
            AddHistoryLogEntryStandardValueRule(62304, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "1")
        End If
        ' Negated set: for assembly 15 exactly one of "1" and "3" is appended, while for assembly
        ' 16 the string can gain "13", "1", "3" or nothing, depending on the selector pairs.
        includePart = (AssemblyID = 15)
        If includePart Then
            If winProps.CFNotSet_A13I509Cstp1 Then
                winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I509Cstp1 = False
            End If
            includePart = Not winProps.CF_A13I509Cstp1
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                includePart = winProps.CF_A11I517C1
            End If
            If includePart Then
                If winProps.CFNotSet_A13I509Cstp1 Then
                    winProps.CF_A13I509Cstp1 = CustomCondition("A13I509Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I509Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I509Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                includePart = winProps.CF_A11I517C2
            End If
            If includePart Then
                If winProps.CFNotSet_A13I510Cstp1 Then
                    winProps.CF_A13I510Cstp1 = CustomCondition("A13I510Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I510Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I510Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                includePart = winProps.CF_A11I517C3
            End If
            If includePart Then
                If winProps.CFNotSet_A13I511Cstp1 Then
                    winProps.CF_A13I511Cstp1 = CustomCondition("A13I511Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I511Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I511Cstp1
            End If
        End If
        If Not includePart Then
            includePart = (AssemblyID = 16)
            If includePart Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                includePart = winProps.CF_A11I517C4
            End If
            If includePart Then
                If winProps.CFNotSet_A13I512Cstp1 Then
                    winProps.CF_A13I512Cstp1 = CustomCondition("A13I512Cstp1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A13I512Cstp1 = False
                End If
                includePart = Not winProps.CF_A13I512Cstp1
            End If
        End If
        ' "3" is appended after any "1", so the string only ever grows in this order.
        If includePart Then
            checkString = "3"
            rc &= checkString
            AddHistoryLogEntryStandardValueRule(62306, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "3")
        End If
        Return rc
    End Function
#End Region

#Region "GetWindowPartIDValue"
    ''' <summary>
    ''' Builds the part-ID string for case 244. It always starts with "HV" then "___", adds the
    ''' letters W, C and P or V from the window's color, paint and frame answers, and ends with the
    ''' result of the R80295 and R80294 helpers chosen by the AcI45 custom conditions. winProps is
    ''' created new on each call, so custom-condition results are cached for this call only and
    ''' shared with the helpers.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnCheckString As String = String.Empty
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' The parent wrapping and grille app read from the source window are set on oRule along
        ' with the window. oRule is then passed to every CSRuleVariableValue call and to both
        ' helpers.
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp
        Dim checkString As String = String.Empty
        Dim includePart As Boolean
        Dim winProps As New WindowInfo_WNPC244(oSourceWindow)
        ' oAttributes pairs the window with AssemblyID and is wrapped in a new
        ' CustomBOMValueConditionParam for each CustomCondition call.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Both prefix rules are unconditional. "HV" starts the string by assignment and is logged
        ' as BomHistoryActions.Inherits, while "___" and every later fragment is appended and
        ' logged as Equals. Before any conditional rule runs, the string is "HV___".
        includePart = True
        If includePart Then
            checkString = "HV"
            ReturnCheckString = checkString
            AddHistoryLogEntryStandardValueRule(32773, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Inherits, BomHistoryTargets.ShortID, "HV")
        End If
        includePart = True
        If includePart Then
            checkString = "___"
            ReturnCheckString += checkString
            AddHistoryLogEntryStandardValueRule(74184, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "___")
        End If
        ' Sets rule number 50752 and case 244 on oRule before the lookups that receive it; the
        ' same number is used for this rule's history entry. Each later rule resets oRule to its
        ' own number first.
        oRule.SetMainProperties(50752, 0, 0, 244, 0, 0)

        ' VB gives AndAlso higher precedence than OrElse, so this reads A OrElse B OrElse (C
        ' AndAlso Not D). Frame Options Color "White (#141)" or an exterior painted all one color
        ' is enough on its own. An exterior painted different colors counts only when the exterior
        ' frame paint color is not "White #137". Each comparison is an exact string match on the
        ' value CSRuleVariableValue returns.
        includePart = _
           (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.TextBox, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "White (#141)") OrElse _
           (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TextBox, winProps.QV3_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") OrElse _
           (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TextBox, winProps.QV3_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.TextBox, winProps.QV4_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "White #137")
        ' Fallback for spec products: an interior painted all one color with an interior frame
        ' color other than "White #137" also gives W, but only if the HasOutswingMainWindow custom
        ' condition holds. That condition is cached here, so the C rule below reuses it.
        If Not includePart Then
            includePart = (winProps.iPType = WeltaRia.ProductTypes.SpecProduct) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.TextBox, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.TextBox, winProps.QV6_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Frame Paint Colors")) = "White #137")
            If includePart Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                includePart = winProps.CF_HasOutswingMainWindow
            End If
        End If
        If includePart Then
            checkString = "W"
            ReturnCheckString += checkString
            AddHistoryLogEntryStandardValueRule(50752, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "W")
        End If
        oRule.SetMainProperties(60378, 0, 0, 244, 0, 0)

        ' Parsed as (A AndAlso Not B AndAlso Not C) OrElse D. The rule passes with "Cream White
        ' (#137)" frame options, an exterior not painted all one color and a frame paint other
        ' than "No Paint", or with an exterior frame paint of "White #137" by itself. Example:
        ' exterior frame paint "White #137" with an exterior painted different colors gives "C"
        ' here but fails the third W term above.
        includePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.TextBox, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.TextBox, winProps.QV3_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") AndAlso _
        Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.TextBox, winProps.QV4_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "No Paint") OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.TextBox, winProps.QV4_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "White #137")
        ' Mirrors the W fallback but requires the interior frame color to be "White #137", so the
        ' two fallbacks can never both match for the same answers.
        If Not includePart Then
            includePart = (winProps.iPType = WeltaRia.ProductTypes.SpecProduct) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.TextBox, winProps.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.TextBox, winProps.QV6_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Frame Paint Colors")) = "White #137")
            If includePart Then
                If winProps.CFNotSet_HasOutswingMainWindow Then
                    winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasOutswingMainWindow = False
                End If
                includePart = winProps.CF_HasOutswingMainWindow
            End If
        End If
        If includePart Then
            checkString = "C"
            ReturnCheckString += checkString
            AddHistoryLogEntryStandardValueRule(60378, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "C")
        End If
        oRule.SetMainProperties(74259, 0, 0, 244, 0, 0)

        ' P needs all three conditions: a frame height of exactly 82.625, a frame thickness answer
        ' of 1 1/4" (the doubled quote is an escaped quote character in the literal), and frame
        ' options "White (#141)". 82.625 is 82 + 5/8, which is exactly representable in binary, so
        ' the equality can match a stored 82.625.
        includePart = (winProps.DV7_FrameHeightValue = 82.625!) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_FrameThicknessAnswer", RuleVariableTypes.TextBox, winProps.QV9_Frame_FrameThicknessAnswer, RuleSections.ColorFinish, "Frame", "Frame Thickness")) = "1 1/4""") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.TextBox, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "White (#141)")
        If includePart Then
            checkString = "P"
            ReturnCheckString += checkString
            AddHistoryLogEntryStandardValueRule(74259, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "P")
        End If
        oRule.SetMainProperties(80290, 0, 0, 244, 0, 0)

        ' By De Morgan this is the negation of the P condition with its terms reordered, so for
        ' the same answers the string gets exactly one of "P" and "V". Example: height 82.625,
        ' thickness 1 1/4" and color "Cream White (#137)" fail P and give V.
        includePart = Not (winProps.DV7_FrameHeightValue = 82.625!) OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.TextBox, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "White (#141)") OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_FrameThicknessAnswer", RuleVariableTypes.TextBox, winProps.QV9_Frame_FrameThicknessAnswer, RuleSections.ColorFinish, "Frame", "Frame Thickness")) = "1 1/4""")
        If includePart Then
            checkString = "V"
            ReturnCheckString += checkString
            AddHistoryLogEntryStandardValueRule(80290, ReturnCheckString, AssemblyID, -1, PartID, -1, BomHistoryActions.Equals, BomHistoryTargets.ShortID, "V")
        End If
        ' AcI45C1p alone decides whether GetWindowPartIDValue_Case244_R80295 runs. Its returned
        ' string replaces ReturnCheckString, so it receives everything built so far and must pass
        ' it back.
        If winProps.CFNotSet_AcI45C1p Then
            winProps.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI45C1p = False
        End If
        includePart = winProps.CF_AcI45C1p
        If includePart Then
            ReturnCheckString = GetWindowPartIDValue_Case244_R80295(AssemblyID, PartID, ReturnCheckString, oRule, winProps, oAttributes)
        End If
        ' R80294 runs when AcI45C2p holds, or when neither AcI45C2p nor AcI45C1p holds. Both flags
        ' are already cleared by this point, so the nested checks only reread cached values.
        ' Examples: C1p True and C2p False runs only R80295; both True runs R80295, then R80294 on
        ' its output; both False runs only R80294.
        If winProps.CFNotSet_AcI45C2p Then
            winProps.CF_AcI45C2p = CustomCondition("AcI45C2p", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI45C2p = False
        End If
        includePart = winProps.CF_AcI45C2p
        If Not includePart Then
            If winProps.CFNotSet_AcI45C2p Then
                winProps.CF_AcI45C2p = CustomCondition("AcI45C2p", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI45C2p = False
            End If
            includePart = Not winProps.CF_AcI45C2p
            If includePart Then
                If winProps.CFNotSet_AcI45C1p Then
                    winProps.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI45C1p = False
                End If
                includePart = Not winProps.CF_AcI45C1p
            End If
        End If
        If includePart Then
            ReturnCheckString = GetWindowPartIDValue_Case244_R80294(AssemblyID, PartID, ReturnCheckString, oRule, winProps, oAttributes)
        End If
        ' With White (#141) frame options, a height of 82.625 and a 1 1/4" thickness, the string
        ' reaches "HV___WP" before the helpers. It is returned as the helpers left it.
        Return ReturnCheckString
    End Function
#End Region

#Region "RuleArrays"
#End Region

End Class
