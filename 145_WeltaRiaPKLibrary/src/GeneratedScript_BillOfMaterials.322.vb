Imports Microsoft.VisualBasic
Imports ZALDETIA.DataLayer
Imports WeltaRia.PKLibrary.PKConstants

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GeneratedScript_BillOfMaterials"

    ''' <summary>
    ''' Sets the instruction value from the handle colour answers by running rules 87418 (BLANC),
    ''' 87419 (BRUN) and 87420 (NOIR) in that order. The rules do not exclude each other: every
    ''' match overwrites rc, so the last matching rule decides the result. When no rule matches, the
    ''' incoming rc is returned unchanged and no history entry is written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case855_R87442(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
                                                          ByVal rc As String, ByVal oRule As BOMRule, _
                                                          ByVal winProps As WindowInfo_WNAIV855, _
                                                          ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sValue only holds the literal for the current rule. rc carries the result from one rule
        ' to the next and is the value returned.
        Dim sValue As String = String.Empty
        
        'Rule Set 0 (Option Set 0) Rule# 87418 Rule1 2 7 6 0
        'WHEN Exterior Panels Interior Handle Color = White (2Plus2 #137)       THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = White (2Plus2 #137)   
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Exterior Panels Interior Handle Color = White (K-1285)    THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = White (K-1285)  
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Luma Exterior Handle Color = White  THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals White     
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        oRule.SetMainProperties(87418, 0, 855, 0, 0, 0)
        ' oRule.SetMainProperties runs just above so that every lookup in this condition receives
        ' oRule already set to this rule's number rather than the previous rule's. Each test
        ' compares the whole answer text against a literal, so a reworded answer such as "White
        ' (K-1285)" stops matching without any error.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "White (2Plus2 #137)" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "White (K-1285)" _
                OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "White" Then
            sValue = "BLANC"
            ' rc is passed ByVal, so this assignment changes only the local copy. The caller sees
            ' the value only through the final Return.
            rc = sValue
            ' One history entry is written per matching rule. If a later rule also matches, the
            ' log holds both entries, but only the later value is returned.
            AddHistoryLogEntryStandardValueRule(87418, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "BLANC")
        End If

        'Rule Set 0 (Option Set 0) Rule# 87419 Rule1 2 7 6 0
        'WHEN Exterior Panels Interior Handle Color = Commercial Brown (A19)    THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = Commercial Brown (A19)  
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Exterior Panels Interior Handle Color = Commercial Brown (K-7390)  THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = Commercial Brown (K-7390)
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Luma Exterior Handle Color = Brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Brown          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Exterior AND  Exterior Color = A-19 gentek commercial brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Exterior               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-19 gentek commercial brown  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Yes (Exterior and Interior Same) AND  Paint Color = A-19 gentek commercial brown  THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Same)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Paint Color equals A-19 gentek commercial brown  
        '		    QuestionID: 11.QuestionAlias: "ColorFinish_PaintColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Yes (Exterior and Interior Different) AND  Exterior Color = A-19 gentek commercial brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Different)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-19 gentek commercial brown  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        oRule.SetMainProperties(87419, 0, 855, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so each continued line that starts with "Color Match"
        ' is one complete alternative. Without that precedence the terms would group differently,
        ' which is why any new term must go inside the right chain. For "Color Match", the Paint
        ' answer picks which colour question is read: Exterior reads Exterior Color (QV10), Same
        ' reads Paint Color (QV11), and Different reads Exterior Color (QV10) again.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "Commercial Brown (A19)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "Commercial Brown (K-7390)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            ' If the interior handle answer is "White (K-1285)" and the Luma exterior handle
            ' answer is "Brown", rule 87418 first sets BLANC and this rule then replaces it with
            ' BRUN.
            sValue = "BRUN"
            ' Overwrites any BLANC set by rule 87418.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87419, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "BRUN")
        End If

        'Rule Set 0 (Option Set 0) Rule# 87420 Rule1 2 7 6 0
        'WHEN Luma Exterior Handle Color = Black            THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Black           
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Exterior AND  Exterior Color = A-23 gentek black THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Exterior               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-23 gentek black  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Yes (Exterior and Interior Same) AND  Paint Color = A-23 gentek black  THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Same)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Paint Color equals A-23 gentek black  
        '		    QuestionID: 11.QuestionAlias: "ColorFinish_PaintColorAnswer"
        'WHEN Luma Exterior Handle Color = Color Match AND Paint = Yes (Exterior and Interior Different) AND  Exterior Color = A-23 gentek black THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Luma Exterior Handle Color equals Color Match          
        '		    QuestionID: 3.QuestionAlias: "Hardware_LumaExteriorHandleColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Different)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-23 gentek black  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        oRule.SetMainProperties(87420, 0, 855, 0, 0, 0)
        ' NOIR has no interior handle alternative; only the Luma exterior handle answer can
        ' produce it. Because this rule runs last, it wins whenever it matches. For example,
        ' interior handle "Commercial Brown (A19)" with Luma handle "Black" gives BRUN and then
        ' NOIR, and NOIR is returned.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Black" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            sValue = "NOIR"
            ' Overwrites BLANC or BRUN set by an earlier rule in this method.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87420, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "NOIR")
        End If

        ' Holds the last matching rule's value, or the caller's rc if no rule matched.
        Return rc
    End Function

    ''' <summary>
    ''' Same structure as the method above, except that the Lock Color answer (QV2) takes the place
    ''' of the Luma exterior handle answer (QV3). The interior handle conditions are unchanged.
    ''' Rules run in the order 87441 (BLANC), 87444 (BRUN), 87445 (NOIR), and the last match
    ''' decides. The incoming rc is returned unchanged when nothing matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case855_R87443(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
                                                          ByVal rc As String, ByVal oRule As BOMRule, _
                                                          ByVal winProps As WindowInfo_WNAIV855, _
                                                          ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sValue only holds the literal for the current rule. rc is the value returned.
        Dim sValue As String = String.Empty
        
        'Rule Set 0 (Option Set 0) Rule# 87441 Rule1 2 7 6 0
        'WHEN Exterior Panels Interior Handle Color = White (2Plus2 #137)       THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = White (2Plus2 #137)   
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Exterior Panels Interior Handle Color = White (K-1285)    THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = White (K-1285)  
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Lock Color = Luma White THEN SAY "BLANC" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Luma White    
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        oRule.SetMainProperties(87441, 0, 855, 0, 0, 0)
        ' Lock colour answers carry the "Luma " prefix ("Luma White"), unlike the Luma exterior
        ' handle answers in the method above ("White"). A plain "White" here would never match.
        ' oRule is set to 87441 just above so these lookups run under this rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "White (2Plus2 #137)" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "White (K-1285)" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma White" Then
            sValue = "BLANC"
            ' rc is ByVal, so the caller receives this value only through the Return below.
            rc = sValue
            ' Logged under 87441, the rule number set on oRule for this block.
            AddHistoryLogEntryStandardValueRule(87441, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "BLANC")
        End If

        'Rule Set 0 (Option Set 0) Rule# 87444 Rule1 2 7 6 0
        'WHEN Exterior Panels Interior Handle Color = Commercial Brown (A19)    THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = Commercial Brown (A19)  
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Exterior Panels Interior Handle Color = Commercial Brown (K-7390)  THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Exterior Panels Interior Handle Color = Commercial Brown (K-7390)
        '		    QuestionID: 8.QuestionAlias: "ColorFinish_ExteriorPanelsInteriorHandleColorAnswer"
        'WHEN Lock Color = Luma Brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Luma Brown   
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Exterior AND  Exterior Color = A-19 gentek commercial brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match    
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Exterior               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-19 gentek commercial brown  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Yes (Exterior and Interior Same) AND  Paint Color = A-19 gentek commercial brown  THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match  
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Same)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Paint Color equals A-19 gentek commercial brown  
        '		    QuestionID: 11.QuestionAlias: "ColorFinish_PaintColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Yes (Exterior and Interior Different) AND  Exterior Color = A-19 gentek commercial brown THEN SAY "BRUN" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Different)              
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-19 gentek commercial brown  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        oRule.SetMainProperties(87444, 0, 855, 0, 0, 0)
        ' As in rule 87419, each "Color Match" line is one AndAlso chain, because AndAlso binds
        ' tighter than OrElse. The Paint answer selects QV10 for Exterior and for Different, and
        ' QV11 for Same. The literals "Luma Brown" and "A-19 gentek commercial brown" must match
        ' the stored answers exactly as whole strings.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "Commercial Brown (A19)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Panels Interior Handle Color")) = "Commercial Brown (K-7390)" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            sValue = "BRUN"
            ' Replaces BLANC when, for example, the interior handle answer is "White (2Plus2
            ' #137)" and the lock answer is "Luma Brown".
            rc = sValue
            ' A second history entry is added when 87441 also matched; only this value survives in
            ' rc.
            AddHistoryLogEntryStandardValueRule(87444, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "BRUN")
        End If

        'Rule Set 0 (Option Set 0) Rule# 87445 Rule1 2 7 6 0
        'WHEN Lock Color = Luma Black THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Luma Black          
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Exterior AND  Exterior Color = A-23 gentek black THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match    
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Exterior               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-23 gentek black  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Yes (Exterior and Interior Same) AND  Paint Color = A-23 gentek black  THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match  
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Same)               
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Paint Color equals A-23 gentek black  
        '		    QuestionID: 11.QuestionAlias: "ColorFinish_PaintColorAnswer"
        'WHEN Lock Color = Color Match AND Paint = Yes (Exterior and Interior Different) AND  Exterior Color = A-23 gentek black THEN SAY "NOIR" 
        'CASE SPECIFICS:
        '	    ::HOW TO FIND  use :   WHEN Lock Color equals Color Match
        '		    QuestionID: 2.QuestionAlias: "Hardware_LockColorAnswer"
        '		    ::HOW TO FIND  use :   AND Paint equals Yes (Exterior and Interior Different)              
        '		    QuestionID: 9.QuestionAlias: "ColorFinish_PaintAnswer"
        '		    ::HOW TO FIND  use :   AND Exterior Color equals A-23 gentek black  
        '		    QuestionID: 10.QuestionAlias: "ColorFinish_ExteriorColorAnswer"
        oRule.SetMainProperties(87445, 0, 855, 0, 0, 0)
        ' Only the lock answer can produce NOIR; there is no black interior handle alternative.
        ' Running last, this rule overrides BLANC or BRUN. For example, lock "Color Match" with
        ' Paint "Exterior" and Exterior Color "A-23 gentek black" gives NOIR even when the
        ' interior handle answer is "White (K-1285)".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Black" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" _
           OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionValue, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            sValue = "NOIR"
            ' Final overwrite in this method; a later rule added after this block would take
            ' precedence over NOIR.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(87445, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "NOIR")
        End If

        ' Returns the last matching rule's value, or the caller's rc when no rule matched.
        Return rc
    End Function


#End Region

End Class
