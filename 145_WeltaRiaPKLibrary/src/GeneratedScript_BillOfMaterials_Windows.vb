' Computes string values for window bill-of-materials instructions, with one private function per
' instruction case that takes a window, an assembly id and an instruction id. Each function builds
' a rule context from the window, its parent wrapping and its grille application. It then runs its
' rules in a fixed order, and each rule whose condition holds overwrites the return value and
' writes a history entry. The last rule that holds therefore decides the result, and an empty
' string comes back when none hold. Conditions read question answers through a per-case window
' info object, and named custom conditions are evaluated at most once per such object by caching
' them with a "not set" flag.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Language
Imports ZALDETIA.ScriptSupport
Imports ZALDETIA.BOMInterface
Imports ZALDETIA.BOMHelperInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Script"

#Region "BOM Value Methods"

    ''' <summary>
    ''' Returns the display name of a caming options answer, taken from the Door Panel question for
    ''' product types other than PK35 and from the Sidelite Panel question for PK35. Returns an
    ''' empty string when the relevant answer is "Unanswered" or "N/A".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case302(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ' The window's parent wrapping and grille application are copied onto the rule so that
        ' rule variable lookups made through oRule can see the whole window context, not only the
        ' window itself.
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentAnswerDisplayName As String = String.Empty
        Dim doRule As Boolean
        ' The window info object is built once per call and supplies the product type and the raw
        ' answer values that the rule variables below wrap.
        Dim winprops As New WindowInfo_WNAIV302(oWin)
        ' The attributes pair the window with the assembly id; the answer display-name lookups
        ' below use them.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R28144"
        ' oRule is shared by every rule in this method, so its main properties are reset to this
        ' rule's id before any rule variable is evaluated against it; the same id is then passed
        ' to the history entry.
        oRule.SetMainProperties(28144, 0, 302, 0, 0, 0) 'BOM History Metadata

        ' AndAlso short-circuits, so for a PK35 window the question value is never read here and
        ' doRule stays False.
        doRule = (winprops.iPType <> ProductTypes.PK35 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.Question, winprops.QV2_DoorPanel_CamingOptionsAnswer, 0, "Door Panel", "Caming Options")) <> "Unanswered")
        ' The answer is read again and must also differ from "N/A"; both exclusions have to pass
        ' before the display name is fetched.
        doRule = (doRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.Question, winprops.QV2_DoorPanel_CamingOptionsAnswer, 0, "Door Panel", "Caming Options")) <> "N/A")
        If doRule Then
            sGetWindowQuestionCurrentAnswerDisplayName = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Caming Options")
            rc = sGetWindowQuestionCurrentAnswerDisplayName
            ' The history entry records the rule id, the value just assigned and the question
            ' group and name it came from, so the log shows which rule produced the result.
            AddHistoryLogEntryVirtualFunctionRule(28144, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question Current Answer Display Name (Window)", "Door Panel", "Caming Options")
        End If
#End Region

#Region "R47432"
        ' This rule's product-type test is the exact negation of the previous one, so at most one
        ' of the two can assign rc. The order of the two regions therefore does not change the
        ' result.
        oRule.SetMainProperties(47432, 0, 302, 0, 0, 0) 'BOM History Metadata

        ' For PK35 windows only, the Sidelite Panel answer is used instead of the Door Panel
        ' answer, under the same "Unanswered" and "N/A" exclusions.
        doRule = (winprops.iPType = ProductTypes.PK35 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.Question, winprops.QV4_SidelitePanel_SideliteCamingOptionsAnswer, 0, "Sidelite Panel", "Sidelite Caming Options")) <> "Unanswered")
        doRule = (doRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.Question, winprops.QV4_SidelitePanel_SideliteCamingOptionsAnswer, 0, "Sidelite Panel", "Sidelite Caming Options")) <> "N/A")
        If doRule Then
            sGetWindowQuestionCurrentAnswerDisplayName = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Sidelite Caming Options")
            rc = sGetWindowQuestionCurrentAnswerDisplayName
            AddHistoryLogEntryVirtualFunctionRule(47432, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Caming Options")
        End If
#End Region

        ' rc is still empty here when the applicable answer was "Unanswered" or "N/A".
        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Decides whether a panel is assembled on the robot. The default is "Manual Panel Assembly",
    ''' which becomes "Assembled On Robot" for series 5, 4, 21 or 22 when the GetCanGoOnRobot custom
    ''' condition holds. A Unit Type answer of "Glass Only" or "Frame Only" forces the value back to
    ''' manual, because that rule runs last.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case827(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetCanGoOnRobot As String = String.Empty
        Dim doRule As Boolean
        Dim winprops As New WindowInfo_WNAIV827(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R69135"
        ' An unconditional first rule sets the default, so the function never returns an empty
        ' string.
        doRule = True
        If doRule Then
            sGetCanGoOnRobot = "Manual Panel Assembly"
            rc = sGetCanGoOnRobot
            AddHistoryLogEntryStandardValueRule(69135, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Manual Panel Assembly")
        End If
#End Region

#Region "R69136"
        ' Each series id is tried in turn, and only a matching series goes on to evaluate the
        ' custom condition. If the condition is False for a matching series, doRule is False and
        ' the remaining series tests also fail, because the id cannot match twice.
        doRule = (winprops.iSeriesID = 5)
        If doRule Then
            ' The custom condition is computed only the first time it is needed. Its result is
            ' stored on winprops and the flag cleared, so the later series branches reuse the
            ' cached value instead of calling CustomCondition again.
            If winprops.CFNotSet_GetCanGoOnRobot Then
                winprops.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
                winprops.CFNotSet_GetCanGoOnRobot = False
            End If
            doRule = winprops.CF_GetCanGoOnRobot
        End If
        If Not doRule Then
            doRule = (winprops.iSeriesID = 4)
            If doRule Then
                If winprops.CFNotSet_GetCanGoOnRobot Then
                    winprops.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
                    winprops.CFNotSet_GetCanGoOnRobot = False
                End If
                doRule = winprops.CF_GetCanGoOnRobot
            End If
        End If
        If Not doRule Then
            doRule = (winprops.iSeriesID = 21)
            If doRule Then
                If winprops.CFNotSet_GetCanGoOnRobot Then
                    winprops.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
                    winprops.CFNotSet_GetCanGoOnRobot = False
                End If
                doRule = winprops.CF_GetCanGoOnRobot
            End If
        End If
        If Not doRule Then
            doRule = (winprops.iSeriesID = 22)
            If doRule Then
                If winprops.CFNotSet_GetCanGoOnRobot Then
                    winprops.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
                    winprops.CFNotSet_GetCanGoOnRobot = False
                End If
                doRule = winprops.CF_GetCanGoOnRobot
            End If
        End If
        ' Example: series 21 with the condition True gives "Assembled On Robot". Series 7 never
        ' reaches the condition and keeps the default.
        If doRule Then
            sGetCanGoOnRobot = "Assembled On Robot"
            rc = sGetCanGoOnRobot
            AddHistoryLogEntryStandardValueRule(69136, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Assembled On Robot")
        End If
#End Region

#Region "R72310"
        ' The main properties are set here because this is the first rule in this method that
        ' evaluates rule variables through oRule.
        oRule.SetMainProperties(72310, 0, 827, 0, 0, 0) 'BOM History Metadata

        ' Only the exact answers "Glass Only" and "Frame Only" match. Any other answer leaves rc
        ' as whatever the earlier rules produced.
        doRule = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winprops.QV2_UnitType_UnitTypeAnswer, 0, "Unit Type", "Unit Type")) = "Glass Only")
        ' The single-line If reads the answer a second time only when it was not "Glass Only".
        If Not doRule Then doRule = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winprops.QV2_UnitType_UnitTypeAnswer, 0, "Unit Type", "Unit Type")) = "Frame Only")
        If doRule Then
            sGetCanGoOnRobot = "Manual Panel Assembly"
            rc = sGetCanGoOnRobot
            AddHistoryLogEntryStandardValueRule(72310, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Manual Panel Assembly")
        End If
#End Region

        ' Example: series 4, condition True and Unit Type "Glass Only" sets rc to "Assembled On
        ' Robot" and then back to "Manual Panel Assembly", which is returned.
        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Decides the UPAL value. The default is "NO", and the value becomes "YES" only when the robot
    ''' condition is False, the Unit Type answer is "Complete Unit" and the GetCanGoOnUPAL custom
    ''' condition holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1130(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetCanGoOnUPAL As String = String.Empty
        Dim doRule As Boolean
        Dim winprops As New WindowInfo_WNAIV1130(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R90126"
        ' An unconditional default guarantees a non-empty result.
        doRule = True
        If doRule Then
            sGetCanGoOnUPAL = "NO"
            rc = sGetCanGoOnUPAL
            AddHistoryLogEntryStandardValueRule(90126, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "NO")
        End If
#End Region

#Region "R90128"
        ' This uses the same cache-on-first-use pattern as the robot rule elsewhere: the condition
        ' is evaluated only while its "not set" flag is still True.
        If winprops.CFNotSet_GetCanGoOnRobot Then
            winprops.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
            winprops.CFNotSet_GetCanGoOnRobot = False
        End If
        ' The rule applies only when the robot condition is False. A window that can go on the
        ' robot keeps "NO", and neither the helper nor the UPAL condition is evaluated.
        doRule = Not winprops.CF_GetCanGoOnRobot
        If doRule Then
            ' The helper receives the current rc and returns it unchanged when its own test fails,
            ' so assigning its result here keeps "NO" in that case.
            rc = GetWindowInstructionValue_Case1130_R90128(AssemblyID, InstructionID, rc, oRule, winprops, oAttributes)
        End If
#End Region

        ' Example: robot False, Unit Type "Complete Unit" and UPAL True returns "YES". Robot False
        ' with Unit Type "Glass Only" returns "NO".
        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Evaluates the UPAL rule for the 1130 case. It returns "YES" when the Unit Type answer is
    ''' "Complete Unit" and the GetCanGoOnUPAL custom condition holds, and otherwise returns the rc
    ''' it was given. It reuses the caller's rule object, window info and attributes, so the caller
    ''' must already have set those up from the same window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1130_R90128(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1130, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sGetCanGoOnUPAL As String = String.Empty
        ' The shared rule object is re-stamped with this rule's id before the answer lookup, and
        ' that id is also the one written to history below.
        oRule.SetMainProperties(90127, 0, 1130, 0, 0, 0) 'BOM History Metadata

        ' Only the exact answer "Complete Unit" continues; any other answer leaves doRule False
        ' and skips the custom condition.
        Dim doRule As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, 0, "Unit Type", "Unit Type")) = "Complete Unit")
        If doRule Then
            ' The UPAL custom condition is cached on winProps through its flag, so it is evaluated
            ' at most once for that object.
            If winProps.CFNotSet_GetCanGoOnUPAL Then
                winProps.CF_GetCanGoOnUPAL = CustomCondition("GetCanGoOnUPAL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_GetCanGoOnUPAL = False
            End If
            doRule = winProps.CF_GetCanGoOnUPAL
        End If
        If doRule Then
            sGetCanGoOnUPAL = "YES"
            rc = sGetCanGoOnUPAL
            AddHistoryLogEntryStandardValueRule(90127, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "YES")
        End If
        ' Because rc is passed ByVal, nothing is written back to the caller except through this
        ' return value.
        Return rc
    End Function

    ''' <summary>
    ''' Returns "Yes" when the Quality Control Options "Caulk Mouldings" answer is exactly "Yes",
    ''' and "No" otherwise, including when the question is unanswered.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1048(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sCaulkMouldings As String = String.Empty
        Dim doRule As Boolean
        ' No lookup attributes are built here, because neither rule calls a custom condition or a
        ' question display or value function.
        Dim winprops As New WindowInfo_WNAIV1048(oWin)

#Region "R80214"
        ' The unconditional default makes "No" the result whenever the next rule does not match.
        doRule = True
        If doRule Then
            sCaulkMouldings = "No"
            rc = sCaulkMouldings
            AddHistoryLogEntryStandardValueRule(80214, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "No")
        End If
#End Region

#Region "R80223"
        oRule.SetMainProperties(80223, 0, 1048, 0, 0, 0) 'BOM History Metadata

        ' The comparison is an exact string match, so any answer other than "Yes" keeps the
        ' default.
        doRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_QualityControlOptions_CaulkMouldingsAnswer", RuleVariableTypes.Question, winprops.QV2_QualityControlOptions_CaulkMouldingsAnswer, 0, "Quality Control Options", "Caulk Mouldings")) = "Yes"
        If doRule Then
            sCaulkMouldings = "Yes"
            rc = sCaulkMouldings
            AddHistoryLogEntryStandardValueRule(80223, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Yes")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the display name of the current answer to the Hardware question "Slab Prep for Door
    ''' Closer/Panic Bar" through a single unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case409(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentAnswerDisplayName As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R11021"
        doRule = True
        If doRule Then
            ' The value is the answer's display name, not its stored value, as fetched by
            ' GetWindowQuestionCurrentAnswerDisplayName with the attributes built above.
            sGetWindowQuestionCurrentAnswerDisplayName = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Hardware", "Slab Prep for Door Closer/Panic Bar")
            rc = sGetWindowQuestionCurrentAnswerDisplayName
            AddHistoryLogEntryVirtualFunctionRule(11021, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question Current Answer Display Name (Window)", "Hardware", "Slab Prep for Door Closer/Panic Bar")
        End If
#End Region

        ' rc holds whatever the lookup returned; no further rule changes it.
        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Brickmould Color Description". This
    ''' method and the similar ones below share one pattern: a single unconditional rule, with no
    ''' window info object and no rule variables.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1068(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82809"
        doRule = True
        If doRule Then
            ' This uses the question's string value rather than its display name, and the history
            ' entry names the "Get Question String Value (Window)" function accordingly.
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Brickmould Color Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82809, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Brickmould Color Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Color Match Description" through
    ''' one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1067(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82796"
        doRule = True
        If doRule Then
            ' Whatever the string lookup returns becomes the result and is logged unchanged.
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82796, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Color Match Description"
    ''' through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1065(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82797"
        doRule = True
        If doRule Then
            ' The group and question names passed here must match those in the history entry so
            ' that the log names the question actually read.
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82797, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Frame Color Match
    ''' Description" through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1074(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82808"
        doRule = True
        If doRule Then
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Frame Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82808, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Frame Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Glass Moulding Color Match
    ''' Description" through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1072(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82807"
        doRule = True
        If doRule Then
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Glass Moulding Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82807, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Glass Moulding Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Kick Panel Color Match
    ''' Description" through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1079(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82819"
        doRule = True
        If doRule Then
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Kick Panel Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82819, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Kick Panel Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Post Color Match
    ''' Description" through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1077(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82818"
        doRule = True
        If doRule Then
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Post Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82818, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Post Color Match Description")
        End If
#End Region

        Return rc
#End Region

    End Function

    ''' <summary>
    ''' Returns the string value of the Color / Finish question "Exterior Slab Color Match
    ''' Description" through one unconditional rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1069(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim rc As String = String.Empty

#Region "NR"

        oWin = SourceWindow
        ParentWrapping = Nothing
        GrilleApp = Nothing
        ParentWrapping = oWin.ParentWrapping
        GrilleApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp
        Dim sGetWindowQuestionCurrentStringValue As String = String.Empty
        Dim doRule As Boolean
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

#Region "R82817"
        doRule = True
        If doRule Then
            sGetWindowQuestionCurrentStringValue = GetWindowQuestionCurrentStringValue(oAttributes, "Color / Finish", "Exterior Slab Color Match Description")
            rc = sGetWindowQuestionCurrentStringValue
            AddHistoryLogEntryVirtualFunctionRule(82817, rc, AssemblyID, InstructionID, -1, -1, _
            BomHistoryActions.AddHistoryText, BomHistoryTargets.BOMValue, _
            "Get Question String Value (Window)", "Color / Finish", "Exterior Slab Color Match Description")
        End If
#End Region

        ' The result is the lookup value logged under rule 82817. Unlike the conditional cases, no
        ' default rule comes before it.
        Return rc
#End Region

    End Function

#End Region

#Region "Child BOMInstruction Methods"

#End Region

#End Region

End Class
