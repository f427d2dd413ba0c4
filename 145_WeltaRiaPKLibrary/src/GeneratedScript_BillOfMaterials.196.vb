Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GeneratedCode - Case# 874"
    Private Function GetWindowInstructionValue_Case874(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' This reads oWin, so a SourceWindow of Nothing throws NullReferenceException here, before
        ' any rule is checked.
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim LookupRC As String = String.Empty
        Dim bResult As Boolean

        ' The QV property numbers belong to WindowInfo_WNAIV874. Door glass family is QV4 here but
        ' QV5 in case 876, so conditions cannot be copied between cases unchanged.
        Dim winProps As New WindowInfo_WNAIV874(oWin)
        ' If GlassPack(GrilleAppScope) is Standard Complete Line or Standard Quick Ship 
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(70320, 0, 874, 0, 0, 0)
        ' Four alternatives are tried in order: a sidelite with sidelite glass family Standard
        ' Complete Line, then another product with door glass family Standard Complete Line, then
        ' the same pair for Standard Quick Ship. Any match uses the table lookup.
        bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
        If Not bResult Then
            bResult = Not (winProps.iPType = ProductTypes.SideliteGroup)
            ' This branch matches only products outside both the sidelite and door groups. AndAlso
            ' skips reading the rule variable when the type check fails.
            bResult = bResult AndAlso winProps.iPType <> ProductTypes.DoorGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        End If
        If Not bResult Then bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship")
        If Not bResult Then
            bResult = Not (winProps.iPType = ProductTypes.SideliteGroup)
            bResult = bResult AndAlso winProps.iPType <> ProductTypes.DoorGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Quick Ship")
        End If
        If bResult Then
            ' The same lookup string is passed to the history log below; change both together.
            LookupRC = CustomBOMValue("InstTableLookup496(574,575,773)", New CustomBOMValueParam(oAttributes))
            ReturnValue = LookupRC
            AddHistoryLogEntryCustomFunctionRule(70320, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "InstTableLookup496(574,575,773)")
        End If

        ' If GlassPack(GrilleAppScope) is Standard Complete Line 
        oRule.SetMainProperties(80613, 0, 874, 0, 0, 0)
        ' Rule 80613 runs after rule 70320 and wins when both match. A sidelite whose door glass
        ' family is Standard Complete Line and whose glazing is neither double nor triple sealed
        ' gets a single space instead of the lookup result.
        bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.String, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) <> "Double Sealed Unit")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.String, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit")
        If bResult Then
            ' A single space, which differs from the String.Empty returned when no rule matches.
            LookupRC = " "
            ReturnValue = LookupRC
            AddHistoryLogEntryStandardValueRule(80613, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, " ")
        End If

        ' String.Empty when neither rule matched.
        Return ReturnValue
    End Function
#End Region

#Region "GeneratedCode - Case# 876"
    Private Function GetWindowInstructionValue_Case876(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim LookupRC As String = String.Empty
        Dim bResult As Boolean

        ' Door glass family and glazing method are QV5 and QV6 in WindowInfo_WNAIV876, not the QV4
        ' and QV5 numbers used in case 874.
        Dim winProps As New WindowInfo_WNAIV876(oWin)
        ' If GlassPack(GrilleAppScope) is Standard Complete Line 
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(70396, 0, 876, 0, 0, 0)
        bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
        ' Both the glass family and triple-sealed glazing must match. There is no Standard Quick
        ' Ship alternative here, unlike case 874.
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.String, winProps.QV3_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit")
        If Not bResult Then
            ' Door questions are read only for products outside the sidelite and door groups, the
            ' same type gate as in case 874.
            bResult = Not (winProps.iPType = ProductTypes.SideliteGroup)
            bResult = bResult AndAlso winProps.iPType <> ProductTypes.DoorGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV5_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.String, winProps.QV6_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Window, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit")
        End If
        If bResult Then
            ' The same lookup string goes to the history log below; keep them identical.
            LookupRC = CustomBOMValue("InstTableLookup496(574,575,773)", New CustomBOMValueParam(oAttributes))
            ReturnValue = LookupRC
            AddHistoryLogEntryCustomFunctionRule(70396, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "InstTableLookup496(574,575,773)")
        End If

        ' String.Empty when neither branch matched.
        Return ReturnValue
    End Function
#End Region

#Region "GeneratedCode - Case# 1052"
    Private Function GetWindowInstructionValue_Case1052(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        Dim LookupRC As String = String.Empty
        Dim bResult As Boolean

        Dim winProps As New WindowInfo_WNAIV1052(oWin)
        'If Door Glass Family (Second Step Cut Out – No Glass) is No Answer  
        'If Door Glass Family (Second Step Cut Out – No Glass) is No Glass  
        'If Door Glass Family (Second Step Cut Out – No Glass) is Standard Quick Ship  
        'If Door Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        'If Door Glass Family (Second Step Cut Out – No Glass) is Bore No Glass  
        'If Door Glass Family (Second Step Cut Out – No Glass) is Cut Out - No Glass, With Glass Moulding  
        'OR  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is None  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is No Glass  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Standard Quick Ship  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Cut Out - No Glass, With Glass Moulding  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Bore No Glass  
        ' If GlassPack(Not Answered) is Unanswered 
        bResult = True
        ' Always true, so "NONE" is the default; the two rules below overwrite it, and the last
        ' rule that matches decides the result.
        If bResult Then
            LookupRC = "NONE"
            ReturnValue = LookupRC
            ' This log entry is written for every window, so the history always begins with rule
            ' 80608, even when rule 80609 or 80610 later replaces "NONE".
            AddHistoryLogEntryStandardValueRule(80608, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "NONE")
        End If

        ' If GlassPack(GrilleAppScope) is Standard Complete Line  
        ' If GlassPack(GrilleAppScope) is Standard Quick Ship  
        ' If GlassPack(GrilleAppScope) is No Answer  
        ' If GlassPack(GrilleAppScope) is No Glass  
        ' If GlassPack(GrilleAppScope) is Cut Out - No Glass, With Glass Moulding  
        'OR  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is Standard Quick Ship  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is Standard Complete Line  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is Unanswered  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is No Glass  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is Cut Out - No Glass, With Glass Moulding  
        'If Glass Pack - Glass Pack Sidelite (Second Step Cut Out – No Glass) is Bore No Glass 
        oRule.SetMainProperties(80609, 0, 1052, 0, 0, 0)
        ' Non-sidelite products are judged only on the door answer, and sidelites only on the
        ' sidelite answer. Rule 80609 excludes Standard Quick Ship and Standard Complete Line, and
        ' rule 80610 requires one of them, so at most one of the two matches. The outcome is "STD"
        ' for those two answers, "NONE" for Unanswered, No Glass, Bore No Glass or the cut-out
        ' answer, and "DEC" for any other answer.
        bResult = winProps.iPType <> ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "Unanswered")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "No Glass")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "Standard Quick Ship")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "Standard Complete Line")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "Bore No Glass")
        bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) <> "Cut Out - No Glass, With Glass Moulding")
        If Not bResult Then
            ' This runs only when the door branch failed; the sidelite type check keeps it from
            ' matching a product the door branch already rejected.
            bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "Unanswered")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "No Glass")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Quick Ship")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Complete Line")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "Cut Out - No Glass, With Glass Moulding")
            bResult = bResult AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) <> "Bore No Glass")
        End If
        If bResult Then
            LookupRC = "DEC"
            ReturnValue = LookupRC
            ' Logged only when this rule matches. The earlier "NONE" entry stays in the history.
            AddHistoryLogEntryStandardValueRule(80609, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "DEC")
        End If

        ' If Door Glass Family (Second Step Cut Out – No Glass) is Standard Quick Ship  
        'If Door Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Standard Quick Ship  
        'If Sidelite Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        oRule.SetMainProperties(80610, 0, 1052, 0, 0, 0)
        ' These four checks are tried in turn and the first match stops the chain. The product
        ' type picks which question is read.
        bResult = winProps.iPType <> ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Quick Ship")
        If Not bResult Then bResult = winProps.iPType <> ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        If Not bResult Then bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship")
        If Not bResult Then bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
        If bResult Then
            LookupRC = "STD"
            ReturnValue = LookupRC
            ' Logged only when this rule matches; the earlier "NONE" entry stays in the history.
            AddHistoryLogEntryStandardValueRule(80610, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "STD")
        End If

        Return ReturnValue
    End Function
#End Region

#Region "GeneratedCode - Case# 873"
    Private Function GetWindowInstructionValue_Case873(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp

        Dim gaProps As New GrilleAppInfo_WNAIV873(oGrilleApp)
        Dim winProps As New WindowInfo_WNAIV873(oWin)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' When the series is not 20, exactly one of this branch and the assembly branch below
        ' runs. Both test the same five assembly IDs with opposite outcomes.
        If AssemblyID <> 375 AndAlso AssemblyID <> 371 AndAlso AssemblyID <> 372 AndAlso AssemblyID <> 373 AndAlso AssemblyID <> 374 AndAlso winProps.iSeriesID <> 20 Then
            'If Self-Shade Assembly is Pull Cord (Standard)  
            'OR  
            'If Self-Shade Assembly is Motor (Battery-Powered)  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired)  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired) - Gear Operator  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired) - Chain Operator  
            ReturnValue = GetWindowInstructionValue_Case873_R70674(AssemblyID, InstructionID, ReturnValue, oRule, gaProps, winProps, oAttributes)
        End If

        ' If GlassPack(GrilleAppScope) is Standard Complete Line   
        ' If Door Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        oRule.SetMainProperties(70673, 0, 0, 0, 0, 0)
        Dim bResult As Boolean
        ' At most one of the three routines runs for a window. This one needs series 20, and the
        ' other two need any other series.
        bResult = winProps.iSeriesID = 20 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        If bResult Then
            ReturnValue = GetWindowInstructionValue_Case873_R70673(AssemblyID, InstructionID, ReturnValue, oRule, gaProps, winProps, oAttributes)
        End If
        ' This is the complement of the first branch within series other than 20. Assemblies 371
        ' to 375 come here instead of going to R70674.
        If (AssemblyID = 375 OrElse AssemblyID = 371 OrElse AssemblyID = 372 OrElse AssemblyID = 373 OrElse AssemblyID = 374) AndAlso winProps.iSeriesID <> 20 Then
            'If Self-Shade Assembly is Pull Cord (Standard)  
            'OR  
            'If Self-Shade Assembly is Motor (Battery-Powered)  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired)  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired) - Gear Operator  
            'OR  
            'If Self-Shade Assembly is Motor (Hardwired) - Chain Operator 
            ReturnValue = GetWindowInstructionValue_Case873_R83526(AssemblyID, InstructionID, ReturnValue, oRule, gaProps, winProps, oAttributes)
        End If

        ' String.Empty when no routine ran.
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Takes the current value in rc and returns it, replaced by whichever of its three rules
    ''' matched last. With no match, rc comes back unchanged. The local ReturnValue only carries
    ''' "PTO".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R70674(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV873, ByVal winProps As WindowInfo_WNAIV873, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim ReturnValue As String = String.Empty
        Dim bResult As Boolean

        oRule.SetMainProperties(70352, 0, 0, 0, 0, 0)
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Glass Pack - Glass Pack Sidelite (Left) (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Glass Pack - Glass Pack Sidelite (Right) (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Glass Pack - Glass Pack Sidelite (First) (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Glass Pack - Glass Pack Sidelite (Second) (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Glass Pack - Glass Pack Sidelite (Third) (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Door Glass Family (Second Step Cut Out – No Glass) is Standard Complete Line  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Self-Shade Assembly is Pull Cord (Vented)  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Self-Shade Assembly is Pull Cord (AV+)  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Self-Shade Assembly is Pull Cord  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Self-Shade Assembly is Motor (Hardwired) - Gear Operator  
        'OR  
        'If GlassPack(GrilleAppScope) is Standard Complete Line   
        'If Self-Shade Assembly is Motor (Hardwired) - Chain Operator  
        bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
        If Not bResult Then
            bResult = Not (winProps.iPType = ProductTypes.SideliteGroup)
            bResult = bResult AndAlso winProps.iPType <> ProductTypes.DoorGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        End If
        If bResult Then
            ' R70352 receives rc and may keep or replace it; rule 80058 and the assembly-73 rule
            ' run after it and can still overwrite the result.
            rc = GetWindowInstructionValue_Case873_R70352(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'If Self-Shade Assembly is Pull Cord (Standard)  
        'OR  
        'If Self-Shade Assembly is Pull Cord (Vented)  
        'OR  
        'If Self-Shade Assembly is Pull Cord  
        'OR  
        'If Self-Shade Assembly is Motor (Battery-Powered)  
        'OR  
        'If Self-Shade Assembly is Motor (Hardwired)  
        'OR  
        'If Self-Shade Assembly is Motor (Hardwired) - Gear Operator  
        'OR  
        'If Self-Shade Assembly is Motor (Hardwired) - Chain Operator  
        oRule.SetMainProperties(80058, 0, 0, 0, 0, 0)
        bResult = winProps.iPType = ProductTypes.SideliteGroup AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV2_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Window, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship")
        If Not bResult Then
            ' This branch tests assembly IDs 61 and 73, not the product type. Any product outside
            ' those two assemblies with a door glass answer of Standard Quick Ship matches,
            ' sidelites included.
            bResult = Not (AssemblyID = 61)
            bResult = bResult AndAlso AssemblyID <> 73 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.String, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Window, "Door Panel", "Door Glass Family")) = "Standard Quick Ship")
        End If
        If bResult Then
            ' R80058 receives the value left by rule 70352 and returns the value that the
            ' assembly-73 rule may still replace.
            rc = GetWindowInstructionValue_Case873_R80058(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'If Self-Shade Assembly is Pull Cord (Antibacterial)  
        bResult = AssemblyID = 73
        ' This rule runs last, so assembly 73 always ends with "PTO", whatever rules 70352 or
        ' 80058 set before it.
        If bResult Then
            ReturnValue = "PTO"
            ' rc, not ReturnValue, is what this routine returns, so the assignment to rc is what
            ' carries "PTO" back.
            rc = ReturnValue
            AddHistoryLogEntryStandardValueRule(70595, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SelectValue, BomHistoryTargets.Value, "PTO")
        End If

        Return rc
    End Function
#End Region


End Class
