' Each private function computes one bill-of-materials instruction value for a window, picked by
' the case number in its name, and returns it as a String. Every function binds a BOMRule to the
' window, its parent wrapping and its grille app, then runs an ordered list of entries. Each entry
' tests configuration answers and, on a match, overwrites the running result and writes a history
' entry tagged with the same rule id that was given to SetMainProperties. Because entries only
' overwrite, the last matching entry wins, and when no entry matches the function returns
' String.Empty. Option Strict Off lets helper results flow into String variables with no explicit
' conversion.
Option Strict Off
Option Explicit On

Imports WeltaRia.VSALibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 528 picks a sill depth in six entries. The first four test distinct Sill Type answers,
    ''' so at most one of them matches. The last two test other answers and can override it. Trace
    ''' for a Standard sill with a 4 9/16" base jamb and a 6 9/16" sill depth: entry 43755 sets Base
    ''' Sill Depth, then entry 50748 replaces it with "4.5625", which is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case528(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        ' Wrapping and grille app are read from the window itself, so theRule is built from
        ' exactly the objects this window points to. A null window fails here, before any entry
        ' runs.
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty

        ' WPro is created fresh on each call and supplies the current answer placed in each
        ' RuleVariable. The Sill Type question is rebuilt and re-evaluated in every entry rather
        ' than stored once.
        Dim WPro As New WindowInfo_WNAIV528(theWindow)
        ' aLookupRoutine pairs the source window with the assembly id for the question-value,
        ' custom-function and other-assembly helpers. Cases 548 to 550 only use lookup tables and
        ' do not build one.
        Dim aLookupRoutine As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' entry 1 specified code here 

        theRule.SetMainProperties(43755, 0, 528, 0, 0, 0)                '  case This                     
        ' A Standard sill takes the window's current Base Sill Depth float value. That value is
        ' stored as text and logged as a virtual-function rule, not as a fixed value.
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) = "Standard" Then
            myAnswer = GetWindowQuestionCurrentFloatValue(aLookupRoutine, "Frame", "Base Sill Depth")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(43755, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Frame", "Base Sill Depth")
        End If


        theRule.SetMainProperties(43756, 0, 528, 0, 0, 0)                '  case This                     
        ' OrElse evaluates the Sill Type a second time only when the first result is not "Low
        ' Profile Sill". Both sill types give the same Base Sill Depth as the Standard entry, but
        ' they are logged under their own rule id, 43756.
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) = "Low Profile Sill" OrElse CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) = "Outswing Butt Sill" Then
            myAnswer = GetWindowQuestionCurrentFloatValue(aLookupRoutine, "Frame", "Base Sill Depth")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(43756, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Frame", "Base Sill Depth")
        End If


        theRule.SetMainProperties(43757, 0, 528, 0, 0, 0)                '  case This                     
        ' The doubled quote is VB's escape for a literal inch mark inside the answer text. The
        ' fixed result "7.25" is 7 1/4 written as a decimal, and the same text is logged as a
        ' standard value.
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) = "Granite (7 1/4"" only)" Then
            myAnswer = "7.25"
            myValue = myAnswer
            AddHistoryLogEntryStandardValueRule(43757, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "7.25")
        End If


        theRule.SetMainProperties(43758, 0, 528, 0, 0, 0)                '  case This                     
        ' AndAlso short-circuits, so Circle products never evaluate Sill Type here. A handicapped
        ' circle therefore gets no depth from this group and keeps String.Empty unless a later
        ' entry matches.
        If WPro.iPType <> ProductTypes.Circle AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) = "Handicapped" Then
            myAnswer = GetWindowQuestionCurrentFloatValue(aLookupRoutine, "Frame", "Handicapped Sill Depth")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(43758, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Float Value (Window)", "Frame", "Handicapped Sill Depth")
        End If


        theRule.SetMainProperties(49689, 0, 528, 0, 0, 0)                '  case This                     
        ' All four answers must match exactly, and Sill Type is not tested, so this entry can
        ' replace any depth set above. Example: Classic branding, a 6 5/8" standard jamb, a 7 1/2"
        ' extended sill and Esquire Glass give "7.5", even after a Standard sill has already set
        ' the base depth.
        If CSRuleVariableValue(theRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, WPro.QV4_UnitType_ProductBrandingAnswer, RuleSections.Question, "Unit Type", "Product Branding")) = "Classic" AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, WPro.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV6_Frame_SillDepthAnswer", RuleVariableTypes.Answer, WPro.QV6_Frame_SillDepthAnswer, RuleSections.Question, "Frame", "Sill Depth")) = "7 1/2"" (w/ 2"" Extended Sill)" AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV8_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.Answer, WPro.QV8_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Question, "Door Panel", "Standard Glazing Type")) = "Esquire Glass" Then
            myAnswer = "7.5"
            myValue = myAnswer
            AddHistoryLogEntryStandardValueRule(49689, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "7.5")
        End If


        theRule.SetMainProperties(50748, 0, 528, 0, 0, 0)                '  case This                     
        ' This entry is last, so it wins over every earlier match. Its <> test passes for any Sill
        ' Type other than "Low Profile Sill", including one with no answer. "4.5625" is 4 + 9/16
        ' (9 ÷ 16 = 0.5625), matching the 4 9/16" base jamb answer.
        If CSRuleVariableValue(theRule, New RuleVariable("QV9_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, WPro.QV9_Frame_BaseJambDepthAnswer, RuleSections.Question, "Frame", "Base Jamb Depth")) = "4 9/16""" AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WPro.QV2_Frame_SillTypeAnswer, RuleSections.Question, "Frame", "Sill Type")) <> "Low Profile Sill" AndAlso CSRuleVariableValue(theRule, New RuleVariable("QV6_Frame_SillDepthAnswer", RuleVariableTypes.Answer, WPro.QV6_Frame_SillDepthAnswer, RuleSections.Question, "Frame", "Sill Depth")) = "6 9/16"" (w/ 2"" Extended Sill)" Then
            myAnswer = "4.5625"
            myValue = myAnswer
            AddHistoryLogEntryStandardValueRule(50748, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "4.5625")
        End If

        ' Returns the value of the last entry that matched, or String.Empty if none did.
        Return myValue
    End Function
    ''' <summary>
    ''' Case 681 splits on the IsThisASliderDoor custom condition, whose two entries test it negated
    ''' and plain, so exactly one of them runs. A non-slider gets the GetBaseProductConstruction
    ''' custom value, and a slider gets a single space.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case681(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty

        Dim WPro As New WindowInfo_WNAIV681(theWindow)
        Dim aLookupRoutine As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The custom condition is computed lazily and stored on WPro, and clearing the CFNotSet
        ' flag records that it is now set. Because WPro is new on each call, the condition is
        ' evaluated at most once per call.
        If WPro.CFNotSet_IsThisASliderDoor Then
            WPro.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomBOMValueConditionParam(aLookupRoutine))
            WPro.CFNotSet_IsThisASliderDoor = False
        End If

        ' entry 1 specified code here 

        If Not WPro.CF_IsThisASliderDoor Then
            ' The custom function receives the lookup routine, so it works against the same window
            ' and assembly id as this instruction. It is logged under rule 58528 with the function
            ' name as detail.
            myAnswer = CustomBOMValue("GetBaseProductConstruction", New CustomBOMValueParam(aLookupRoutine))
            myValue = myAnswer
            AddHistoryLogEntryCustomFunctionRule(58528, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "GetBaseProductConstruction")
        End If

        ' entry 2 standard value
        If WPro.CFNotSet_IsThisASliderDoor Then
            ' The flag was already cleared before entry 1, so this guard does nothing here and
            ' entry 2 reuses the stored result. That keeps both entries consistent, so they cannot
            ' disagree about whether the door is a slider.
            WPro.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomBOMValueConditionParam(aLookupRoutine))
            WPro.CFNotSet_IsThisASliderDoor = False
        End If
        If WPro.CF_IsThisASliderDoor Then
            ' A single space, not String.Empty, so a slider's result stays distinct from the
            ' no-match value returned when nothing is set.
            myAnswer = " "
            myValue = myAnswer
            AddHistoryLogEntryStandardValueRule(67454, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, " ")
        End If

        Return myValue
    End Function
    ''' <summary>
    ''' Case 547 computes panel 1's operation. Swing Orientation chooses the inswing table (308) or
    ''' the outswing table (419), keyed by the Operation / Venting answer. An orientation that is
    ''' neither leaves both entries unmatched, and entry 3 then overrides everything for SlopedSL
    ''' products.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case547(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty, lkpValue As String = String.Empty, lkpKeyValue As String = ""

        Dim WPro As New WindowInfo_WNAIV547(theWindow)
        Dim aLookupRoutine As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' entry 1 lookup table look up
        theRule.SetMainProperties(45339, 0, 547, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            ' The lookup ids and table label are recorded on the rule before the key is read. The
            ' second id, 308, is the same table id later passed as a string to LookupAttribute, so
            ' the two must be changed together.
            theRule.SetLookupProperties(264, 308, "Panel 1 Operation Standard Inswing")
            ' The key answer is read under RuleSections.FormulaQuestion, while the orientation
            ' test above uses RuleSections.Question.
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' DirectCast throws InvalidCastException if this instance is not a VSAPKLibrary. The
            ' two empty strings leave the other key parts blank, and whatever LookupAttribute
            ' returns, even an empty string, becomes the result.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "308") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(45339, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 1 Operation Standard Inswing")
        End If

        ' entry 2 lookup table look up
        theRule.SetMainProperties(55486, 0, 547, 0, 0, 0)                '  case This                     
        ' Same pattern as entry 1 but for Outswing, using table 419. The two orientation tests
        ' exclude each other, so only one lookup can run per call.
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            theRule.SetLookupProperties(361, 419, "Panel 1 Operation Standard Oustwing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "419") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(55486, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 1 Operation Standard Oustwing")
        End If

        ' Entry 3
        If WPro.iPType = ProductTypes.SlopedSL Then
            ' Runs after both lookups and, for SlopedSL products, replaces their result whatever
            ' the orientation. The value is taken from the Unit assembly's "Sidelite Unit
            ' Operation" instruction.
            myAnswer = GetOtherAssemblyInstructionValue(aLookupRoutine, "Unit", "Sidelite Unit Operation")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(57795, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Unit", "Sidelite Unit Operation")
        End If

        Return myValue
    End Function
    ''' <summary>
    ''' Case 548 computes panel 2's operation: inswing table 310 or outswing table 420, keyed by the
    ''' Operation / Venting answer. It has no SlopedSL override and no lookup routine, so an
    ''' orientation outside the two tested answers returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case548(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty, lkpValue As String = String.Empty, lkpKeyValue As String = ""

        Dim WPro As New WindowInfo_WNAIV548(theWindow)

        ' entry 1 lookup table look up
        theRule.SetMainProperties(45340, 0, 548, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            theRule.SetLookupProperties(266, 310, "Panel 2 Operation Standard Inswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "310" must match the second id given to SetLookupProperties in this entry.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "310") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(45340, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 2 Operation Standard Inswing")
        End If

        ' entry 2 lookup table look up
        theRule.SetMainProperties(55487, 0, 548, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            theRule.SetLookupProperties(362, 420, "Panel 2 Operation Standard Outswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "420" pairs with the 362/420 lookup properties just set. The rule id 55487
            ' on the log matches this entry's SetMainProperties call.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "420") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(55487, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 2 Operation Standard Outswing")
        End If

        Return myValue
    End Function
    ''' <summary>
    ''' Case 549 computes panel 3's operation in the same way as case 548, using inswing table 312
    ''' and outswing table 421. Its inswing entry uses rule id 45342, while case 550 uses 45341.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case549(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty, lkpValue As String = String.Empty, lkpKeyValue As String = ""

        Dim WPro As New WindowInfo_WNAIV549(theWindow)

        ' entry 1 lookup table look up
        theRule.SetMainProperties(45342, 0, 549, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            theRule.SetLookupProperties(268, 312, "Panel 3 Operation Standard Inswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "312" pairs with the 268/312 lookup properties set for this entry.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "312") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(45342, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 3 Operation Standard Inswing")
        End If

        ' entry 2 lookup table look up
        theRule.SetMainProperties(55488, 0, 549, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            theRule.SetLookupProperties(363, 421, "Panel 3 Operation Standard Outswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "421" pairs with the 363/421 lookup properties set for this entry.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "421") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(55488, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 3 Operation Standard Outswing")
        End If

        Return myValue
    End Function
    ''' <summary>
    ''' Case 550 computes panel 4's operation using inswing table 314 and outswing table 422. As
    ''' with panels 2 and 3, only Inswing or Outswing yields a value, and anything else returns
    ''' String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case550(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty, lkpValue As String = String.Empty, lkpKeyValue As String = ""

        Dim WPro As New WindowInfo_WNAIV550(theWindow)

        ' entry 1 lookup table look up
        theRule.SetMainProperties(45341, 0, 550, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            theRule.SetLookupProperties(270, 314, "Panel 4 Operation Standard Inswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "314" pairs with the 270/314 lookup properties set for this entry.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "314") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(45341, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 4 Operation Standard Inswing")
        End If

        ' entry 2 lookup table look up
        theRule.SetMainProperties(55489, 0, 550, 0, 0, 0)                '  case This                     
        If CSRuleVariableValue(theRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WPro.QV2_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            theRule.SetLookupProperties(364, 422, "Panel 4 Operation Standard Outswing")
            lkpKeyValue = CSRuleVariableValue(theRule, New RuleVariable("QV3_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, WPro.QV3_UnitType_OperationVentingAnswer, RuleSections.FormulaQuestion, "Unit Type", "Operation / Venting"))
            ' Table id "422" pairs with the 364/422 lookup properties set for this entry.
            lkpValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(lkpKeyValue, String.Empty, String.Empty, "422") ' the VSA lookup
            myValue = lkpValue
            AddHistoryLogEntryLookupTableRule(55489, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Panel 4 Operation Standard Outswing")
        End If

        Return myValue
    End Function
    ''' <summary>
    ''' Case 1120 has one unconditional entry: If True always runs, so the result is the window's
    ''' current "BOM Additional Labour Value" float from the BOM Costing section, logged under rule
    ''' 86704. theRule is bound to the window but never evaluated here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1120(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty

        Dim aLookupRoutine As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            myAnswer = GetWindowQuestionCurrentFloatValue(aLookupRoutine, "BOM Costing", "BOM Additional Labour Value")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(86704, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Float Value (Window)", "BOM Costing", "BOM Additional Labour Value")
        End If


        Return myValue
    End Function
    ''' <summary>
    ''' Case 1118 mirrors case 1120 but returns "BOM Additional Paint Value", logged under rule
    ''' 86705. Because the single entry always runs, the return value is exactly what the float
    ''' helper yields.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1118(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim myValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing       ' We Have To Set It To the theCorrect value Of the Wrapping
        Dim theGrilleApp As AGrilleApp = Nothing '       ' We Have To Set It To the theCorrect value Of the GrilleApp
        theWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As New BOMRule()
        theRule.Window = theWindow
        theRule.Wrapping = theWrapping
        theRule.GrilleApp = theGrilleApp
        Dim myAnswer As String = String.Empty

        Dim aLookupRoutine As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            myAnswer = GetWindowQuestionCurrentFloatValue(aLookupRoutine, "BOM Costing", "BOM Additional Paint Value")
            myValue = myAnswer
            AddHistoryLogEntryVirtualFunctionRule(86705, myValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Float Value (Window)", "BOM Costing", "BOM Additional Paint Value")
        End If

        Return myValue
    End Function

End Class
