' Each Case function here builds one bill-of-materials instruction string for a window by running
' a fixed series of rules against that window's question answers. A Case function packs the
' window, its parent wrapping and its grille app into a BOMRule and builds a case-specific
' WindowInfo object to read answers from. It then walks its rule blocks in order. A block that
' matches either appends a fragment (ADD_TO_BOM) or replaces the whole result (Sets_To), and it
' logs the running string to the BOM history. Because a later Sets_To block discards everything
' built before it, the order of the blocks decides the final value.
Option Strict Off
Option Explicit On
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Sill finish picks one of two codes. "Clear Annodized" returns "ANHBS", "Champagne Anodized"
    ''' returns "CAHBS", and any other answer, including no answer, returns an empty string. The
    ''' answer is compared with those literal texts exactly as written, so the two blocks can never
    ''' both match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case923(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        ' Both properties are read through SourceWindow, so passing Nothing raises a
        ' NullReferenceException here before any rule runs.
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sTmpValue As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV923(thisWindow)
        ' Each block first sets the rule's main properties with the same rule number that its
        ' history entry logs, which ties the rule object and the log entry to one rule id.
        oRule.SetMainProperties(72056, 0, 923, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_Frame_SillFinishAnswer, RuleSections.AllTypes, "Frame", "Sill Finish")) = "Clear Annodized") Then
            sTmpValue = "ANHBS"
            cRetVal = sTmpValue
            ' The log receives cRetVal after the assignment, so it records the running result.
            ' With Sets_To, that equals the fragment just set.
            AddHistoryLogEntryStandardValueRule(72056, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "ANHBS")
        End If
        oRule.SetMainProperties(72057, 0, 923, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_Frame_SillFinishAnswer, RuleSections.AllTypes, "Frame", "Sill Finish")) = "Champagne Anodized") Then
            sTmpValue = "CAHBS"
            cRetVal = sTmpValue
            AddHistoryLogEntryStandardValueRule(72057, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "CAHBS")
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' The Assembly answer chooses the family: "Knocked Down" gives IEK, any other answer gives
    ''' IEI. The J trim answer chooses the digit: "3 sides" gives 3 and "4 Sides" gives 4, matched
    ''' exactly with that casing. The four blocks pair up so that at most one matches. For example,
    ''' Assembly "Assembled" with trim "4 Sides" fails the first block and matches the second,
    ''' returning "IEI4". A trim answer other than those two texts returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case797(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sTmpValue As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV797(thisWindow)
        oRule.SetMainProperties(67973, 0, 797, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionCurrentText, winProps.QV4_Frame_InteriorPVCJTrim34Answer, RuleSections.AllTypes, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "3 sides") Then
            sTmpValue = "IEI3"
            ' This appends instead of assigning, but since at most one of the four blocks matches,
            ' the result is always a single code or empty.
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67973, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "IEI3")
        End If
        oRule.SetMainProperties(67974, 0, 797, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionCurrentText, winProps.QV4_Frame_InteriorPVCJTrim34Answer, RuleSections.AllTypes, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "4 Sides") Then
            sTmpValue = "IEI4"
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67974, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "IEI4")
        End If
        oRule.SetMainProperties(67975, 0, 797, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionCurrentText, winProps.QV4_Frame_InteriorPVCJTrim34Answer, RuleSections.AllTypes, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "3 sides") Then
            sTmpValue = "IEK3"
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67975, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "IEK3")
        End If
        oRule.SetMainProperties(67976, 0, 797, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Knocked Down" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionCurrentText, winProps.QV4_Frame_InteriorPVCJTrim34Answer, RuleSections.AllTypes, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "4 Sides") Then
            sTmpValue = "IEK4"
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67976, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "IEK4")
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' The result always starts with "KYI", and "-A" is appended when the Keyed Alike answer is
    ''' "Keyed Alike", so the method returns either "KYI" or "KYI-A".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case792(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sTmpValue As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV792(thisWindow)
        ' This first block is unconditional. SetMainProperties has not been called yet, so rule
        ' number 67931 appears only in the history entry and not on oRule.
        bResult = True
        If (bResult) Then
            sTmpValue = "KYI"
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67931, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "KYI")
        End If
        oRule.SetMainProperties(67933, 0, 792, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_KeyedAlikeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_Hardware_KeyedAlikeAnswer, RuleSections.AllTypes, "Hardware", "Keyed Alike")) = "Keyed Alike") Then
            sTmpValue = "-A"
            cRetVal &= sTmpValue
            AddHistoryLogEntryStandardValueRule(67933, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "-A")
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' Returns an empty string unless the custom condition on the Hardware "Keyed Alike with"
    ''' question holds. When it holds, the helper builds the value from that question's answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case981(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV981(thisWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The NotSet flag makes CustomCondition run at most once per WindowInfo object, with the
        ' result stored on it. winProps is created fresh on every call, so this cache lasts only
        ' for this call.
        If winProps.CFNotSet_isQuestVisibleHardwareKeyedAlikewith Then
            winProps.CF_isQuestVisibleHardwareKeyedAlikewith = CustomCondition("isQuestVisibleHardware|KeyedAlikewith", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isQuestVisibleHardwareKeyedAlikewith = False
        End If
        If (winProps.CF_isQuestVisibleHardwareKeyedAlikewith) Then
            ' cRetVal is still empty here, and the helper's first step overwrites rc anyway, so
            ' the value passed in does not affect the result.
            cRetVal = GetWindowInstructionValue_Case981_R74298(AssemblyID, InstructionID, cRetVal, oRule, winProps, oAttributes)
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' Wraps the "Keyed Alike with" answer in a fixed frame. The first step sets rc to "KA (",
    ''' which replaces whatever was passed in, then the answer text is appended, then ")". An answer
    ''' of "12" gives "KA (12)", and an empty answer gives "KA ()". Each of the three steps logs rc
    ''' as it stands at that point, so the history shows the string growing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case981_R74298(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV981, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmpValue As String = String.Empty
        Dim bResult As Boolean = True
        If (bResult) Then
            sTmpValue = "KA ("
            rc = sTmpValue
            AddHistoryLogEntryStandardValueRule(74177, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "KA (")
            ' The answer is fetched through the lookup attributes built from the window and
            ' assembly, not through winProps.
            sTmpValue = GetWindowQuestionCurrentStringValue(oAttributes, "Hardware", "Keyed Alike with")
            rc &= sTmpValue
            ' This log entry records the name of the virtual function and its two arguments, not
            ' the text it returned; that text appears only inside rc.
            AddHistoryLogEntryVirtualFunctionRule(74178, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "Get Question String Value (Window)", New String() {"Hardware", "Keyed Alike with"})
            sTmpValue = ")"
            rc &= sTmpValue
            AddHistoryLogEntryStandardValueRule(74192, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, ")")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The string is assembled in a fixed order. First comes a looked-up lock colour code, then "1"
    ''' or "2" for the mortise point count, then an unconditional "PT", then one keyed-option
    ''' suffix, then "A" when keyed alike. For example, lookup code X with "Mortise Two Point",
    ''' "Assembled", "With Keylock" and "Keyed Alike" gives X + "2PTIKA". The two "Prep for Mortise
    ''' Handle" lock types then replace all of that with a fixed text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case794(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sTmpValue As String
        Dim sSQLValue As String = String.Empty
        sTmpValue = ""
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNAIV794(thisWindow)
        oRule.SetMainProperties(67941, 0, 794, 0, 0, 0)
        bResult = True
        If (bResult) Then
            ' The lookup properties are set on the rule before the lookup runs. Unlike every other
            ' answer read in this file, Lock Color is read with RuleSections.Window instead of
            ' AllTypes.
            oRule.SetLookupProperties(412, 495, "Slider Mortise Handle Color Code")
            sTmpValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color"))
            ' The Lock Color answer text is the lookup key into attribute table "495", and
            ' whatever LookupAttribute returns is appended as-is. The cast to VSAPKLibrary fails
            ' at run time if this instance is not one.
            sSQLValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sTmpValue, String.Empty, String.Empty, "495")
            cRetVal &= sSQLValue
            AddHistoryLogEntryLookupTableRule(67941, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "Slider Mortise Handle Color Code")
        End If
        oRule.SetMainProperties(67942, 0, 794, 0, 0, 0)
        ' The two lock-type blocks test different literal answers, so at most one digit is
        ' appended. Any other lock type, including both prep types, appends no digit.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV3_Hardware_LockTypeAnswer, RuleSections.AllTypes, "Hardware", "Lock Type")) = "Mortise One Point") Then
            sSQLValue = "1"
            cRetVal &= sSQLValue
            AddHistoryLogEntryStandardValueRule(67942, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "1")
        End If
        oRule.SetMainProperties(67943, 0, 794, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV3_Hardware_LockTypeAnswer, RuleSections.AllTypes, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            sSQLValue = "2"
            cRetVal &= sSQLValue
            AddHistoryLogEntryStandardValueRule(67943, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "2")
        End If
        ' This block is unconditional, so "PT" follows the digit position in every result that a
        ' later Sets_To block does not replace.
        bResult = True
        If (bResult) Then
            sSQLValue = "PT"
            cRetVal &= sSQLValue
            AddHistoryLogEntryStandardValueRule(67944, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "PT")
        End If
        oRule.SetMainProperties(67945, 0, 794, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as ("Assembled" and "No Key Lock") or
        ' ("Knocked Down (Frame Assembled, Handle Installed)" and "No Key Lock").
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Assembled" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "No Key Lock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "No Key Lock") Then
            sSQLValue = "I-"
            cRetVal = cRetVal & sSQLValue
            AddHistoryLogEntryStandardValueRule(67945, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "I-")
        End If
        oRule.SetMainProperties(67946, 0, 794, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Assembled" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "With Keylock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "With Keylock") Then
            sSQLValue = "IK"
            cRetVal = cRetVal & sSQLValue
            AddHistoryLogEntryStandardValueRule(67946, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "IK")
        End If
        oRule.SetMainProperties(67947, 0, 794, 0, 0, 0)
        ' These two blocks cover every Assembly answer other than the two named above, so they
        ' complement the I- and IK blocks. When Keyed Option is "No Key Lock" or "With Keylock",
        ' exactly one of the four suffixes I-, IK, K- or KK is appended. Any other Keyed Option
        ' answer appends none.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Assembled" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "No Key Lock") Then
            sSQLValue = "K-"
            cRetVal = cRetVal & sSQLValue
            AddHistoryLogEntryStandardValueRule(67947, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "K-")
        End If
        oRule.SetMainProperties(67948, 0, 794, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Assembled" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.AllTypes, "Unit Type", "Assembly")) <> "Knocked Down (Frame Assembled, Handle Installed)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_KeyedOptionAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV6_Hardware_KeyedOptionAnswer, RuleSections.AllTypes, "Hardware", "Keyed Option")) = "With Keylock") Then
            sSQLValue = "KK"
            cRetVal = cRetVal & sSQLValue
            AddHistoryLogEntryStandardValueRule(67948, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "KK")
        End If
        oRule.SetMainProperties(67949, 0, 794, 0, 0, 0)
        ' Here the keyed-alike marker is appended as a bare "A" right after the keyed-option
        ' suffix, unlike the "-A" used for case 792.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_KeyedAlikeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV7_Hardware_KeyedAlikeAnswer, RuleSections.AllTypes, "Hardware", "Keyed Alike")) = "Keyed Alike") Then
            sSQLValue = "A"
            cRetVal = cRetVal & sSQLValue
            AddHistoryLogEntryStandardValueRule(67949, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADD_TO_BOM, BomHistoryTargets.Glazing, "A")
        End If
        ' Sets_To discards everything built above, including the colour lookup. Because these
        ' blocks come last, their fixed texts win. The lookup and the earlier history entries
        ' still run and stay in the log. The two prep answers differ, so at most one of these
        ' blocks applies.
        oRule.SetMainProperties(73132, 0, 794, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV3_Hardware_LockTypeAnswer, RuleSections.AllTypes, "Hardware", "Lock Type")) = "Prep for Mortise Handle") Then
            sSQLValue = "MOR-PREP 1-PT"
            cRetVal = sSQLValue
            AddHistoryLogEntryStandardValueRule(73132, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "MOR-PREP 1-PT")
        End If
        oRule.SetMainProperties(74061, 0, 794, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionCurrentText, winProps.QV3_Hardware_LockTypeAnswer, RuleSections.AllTypes, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt") Then
            sSQLValue = "MOR-PREP 2-PT"
            cRetVal = sSQLValue
            AddHistoryLogEntryStandardValueRule(74061, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "MOR-PREP 2-PT")
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' Needs no question answers: the method always returns "VT" and logs it as a Sets_To entry
    ''' under rule 72247.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case928(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sSQLValue As String = String.Empty
        Dim bResult As Boolean = True
        If (bResult) Then
            sSQLValue = "VT"
            cRetVal = sSQLValue
            AddHistoryLogEntryStandardValueRule(72247, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "VT")
        End If
        Return cRetVal
    End Function

    ''' <summary>
    ''' Needs no question answers: the method always returns "CP" and logs it as a Sets_To entry
    ''' under rule 72059.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case924(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim thisWindow As AWindow = SourceWindow
        Dim thisWrapping As MIREVELWrapping = Nothing
        Dim thisGrilleApp As AGrilleApp = Nothing
        thisWrapping = thisWindow.ParentWrapping
        thisGrilleApp = thisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = thisWindow
        oRule.Wrapping = thisWrapping
        oRule.GrilleApp = thisGrilleApp
        Dim cRetVal As String = String.Empty
        Dim sSQLValue As String = String.Empty
        Dim bResult As Boolean = True
        If (bResult) Then
            sSQLValue = "CP"
            cRetVal = sSQLValue
            AddHistoryLogEntryStandardValueRule(72059, cRetVal, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Sets_To, BomHistoryTargets.Glazing, "CP")
        End If
        Return cRetVal
    End Function
End Class
