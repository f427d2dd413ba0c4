' Turns the stored answers for case 848 into bill-of-materials instruction text by joining short
' codes onto a string. Each of the four private functions receives the text built so far in rc and
' tests one or more answers through CSRuleVariableValue on the shared oRule. It appends a code for
' every rule that passes and writes a history entry holding the rule number, the text so far and
' the fragment just added. Before each conditional rule, oRule.SetMainProperties is given that
' rule's number so the lookups that follow are made with it in place. Two functions only append to
' the incoming rc; the other two first replace rc with a fixed code, so their result never depends
' on what the caller passed.
Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends the interior aluminum finish code to rc. The four rules compare the same answer with
    ''' four different strings, so for one answer value at most one code is added. If none matches,
    ''' rc comes back exactly as it was passed in. Example: rc "ABC" with the answer "Black
    ''' (K-90421)" returns "ABCBK".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R87220(ByVal AssemblyID As Integer, _
         ByVal InstructionID As Integer, _
         ByVal rc As String, _
         ByVal oRule As BOMRule, _
         ByVal winProps As WindowInfo_WNAIV848, _
         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Hardware Finish Color A :White
            
        'Hardware Finish Color A :Brown
            
        'Hardware Finish Color A :Black
            
        'Hardware Finish Color A :Clear Anodized
            
        '/*
        ' * EF-4430 Final color with anodizing
        ' */
        Dim instructionVal As String = String.Empty

        ' Reused by every rule below and assigned afresh by each one, so one rule's result never
        ' carries into the next.
        Dim pass As Boolean

        '========================================================= 
        ' 1. IF QV12_BaseColor_InteriorAluminumBaseColorAnswer = "White (K-1285)" 
        '	  Set Finish Color Part Number F = WH 

        oRule.SetMainProperties(87221, 0, 848, 0, 0, 0)

        ' A new RuleVariable is built from the stored answer plus its section and labels. What
        ' CSRuleVariableValue returns for it, not the raw property, is compared with the exact
        ' text, so an answer with other spelling or spacing does not match.
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") ' (Shortname: WHITE)
        If pass = True Then
            ' Kept in instructionVal as well as rc so the same fragment can be appended and then
            ' passed to the history entry.
            instructionVal = "WH"

            ' Appends rather than assigns, so whatever the caller already built stays in front of
            ' the code.
            rc &= instructionVal
            ' Logged after the append, so rc here is the whole text so far while the last argument
            ' is only the fragment just added. Every call in this file passes -1, -1 in the same
            ' two places.
            AddHistoryLogEntryStandardValueRule(87221, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "WH")

        End If

        '========================================================= 
        ' 1. IF QV12_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" 
        '	  Set Finish Color Part Number G = BR 

        oRule.SetMainProperties(87222, 0, 848, 0, 0, 0)

        ' Same lookup as the white rule, rebuilt with a new RuleVariable, now compared with the
        ' brown answer.
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") ' (Shortname: COMM BROWN)
        If pass = True Then
            instructionVal = "BR"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87222, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BR")

        End If

        '========================================================= 
        ' 1. IF QV12_BaseColor_InteriorAluminumBaseColorAnswer = "Black (K-90421)" 
        '	  Set Finish Color Part Number H = BK 

        oRule.SetMainProperties(87223, 0, 848, 0, 0, 0)

        ' Black rule; like the two before it, it passes only on an exact match of its one string.
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") ' (Shortname: BLACK)
        If pass = True Then
            instructionVal = "BK"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87223, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BK")

        End If

        '========================================================= 
        ' 1. IF QV12_BaseColor_InteriorAluminumBaseColorAnswer = "Clear Anodized" 
        '	  Set Finish Color Part Number = AN 

        oRule.SetMainProperties(87224, 0, 848, 0, 0, 0)

        ' Clear Anodized is matched without a code in parentheses, unlike the three colors above,
        ' and yields AN.
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized") ' (Shortname: CL/M)
        If pass = True Then
            instructionVal = "AN"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87224, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "AN")

        End If

        ' Returns the incoming text with zero or one two-letter code appended.
        Return rc
    End Function
    ''' <summary>
    ''' Appends the interior vinyl color code. Which answer holds the color depends on the Paint
    ''' answer: for "Interior" and "Yes (Exterior and Interior Different)" it is the interior color
    ''' answer, and for "Yes (Exterior and Interior Same)" it is the paint color answer. For any
    ''' other Paint answer no rule here passes and rc comes back as given.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R87216(ByVal AssemblyID As Integer, _
         ByVal InstructionID As Integer, _
         ByVal rc As String, _
         ByVal oRule As BOMRule, _
         ByVal winProps As WindowInfo_WNAIV848, _
         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Vinyl Color:White
            
        'Vinyl Color:Brown
            
        'Vinyl Color:Black
            
        '/*
        ' * EF-4430 Setting the interior vinyl color
        ' */
        Dim instructionVal As String = String.Empty

        ' Holds the result of each rule's full OrElse expression before the If tests it.
        Dim pass As Boolean

        '========================================================= 
        ' 1. IF the interior color is neither commercial brown nor black 
        '	  Set Vinyl Color Part Number E = WH 

        oRule.SetMainProperties(87217, 0, 848, 0, 0, 0)

        ' Three alternatives, one per Paint answer. Within each, AndAlso stops at the first false
        ' term, so the color lookups run only when the Paint answer matches. WH is the default for
        ' every color other than the two named. Example: Paint "Yes (Exterior and Interior Same)"
        ' with paint color "A-23 gentek black" fails here and passes the BK rule below.
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Interior" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) <> "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.BaseColor, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.BaseColor, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) <> "A-23 gentek black")
        ' The WH test is the negation of the brown and black tests within the same Paint branch,
        ' so the three rules in this function add at most one code between them.
        If pass = True Then
            instructionVal = "WH"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87217, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "WH")

        End If

        '========================================================= 
        ' 1. IF the interior color is commercial brown 
        '	  Set Vinyl Color Part Number E = BR 

        oRule.SetMainProperties(87218, 0, 848, 0, 0, 0)

        ' Mirrors the WH rule, using equality instead of inequality against "A-19 gentek
        ' commercial brown".
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Interior" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.BaseColor, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        ' Appends BR and logs it under the same rule number given to SetMainProperties above.
        If pass = True Then
            instructionVal = "BR"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87218, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BR")

        End If

        '========================================================= 
        ' 1. IF the interior color is black 
        '	  Set Vinyl Color Part Number E = BK 

        oRule.SetMainProperties(87219, 0, 848, 0, 0, 0)

        ' Same shape again, matching "A-23 gentek black".
        pass = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Interior" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) = "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.BaseColor, "Color / Finish", "Paint Color")) = "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.UserImpactText, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
               AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_ColorFinish_InteriorColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV13_ColorFinish_InteriorColorAnswer, RuleSections.BaseColor, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        ' Appends BK; since the brown and black strings differ, this and the BR block never both
        ' run for one answer.
        If pass = True Then
            instructionVal = "BK"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(87219, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BK")

        End If

        ' Returns rc with WH, BR or BK appended when the Paint answer is one of the three handled
        ' values.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the rail instruction from scratch: the rail code T600, then an exterior finish code,
    ''' then HFB. Example: the exterior answer "White (K-1285)" gives "T600", then "T600WH", then
    ''' "T600WHHFB". An exterior color matching neither color rule gives "T600HFB".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R70006(ByVal AssemblyID As Integer, _
         ByVal InstructionID As Integer, _
         ByVal rc As String, _
         ByVal oRule As BOMRule, _
         ByVal winProps As WindowInfo_WNAIV848, _
         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Rail:T600
            
        'Exterior Frame Corner:Friction Butted using Fiberglas Corner (FWC)
            
        'Insert Retainer:Turned and Dashed (TNDS)
            
        'Interior Trim:Trimlok using Fiberglass Corner (TLS)
            
        'Snap In Trim:Combo Fin and Seal (CFS)
            
        'Exterior Flange:Holder Fin using Stainless Screw (HFB)
            
        '/*
        ' * EF-4430 Rail & other details
        ' */
        Dim instructionVal As String = String.Empty

        Dim pass As Boolean

        '========================================================= 
        ' 1. SET Rail H =T600 

        'sets the Instruction Value 
        pass = True
        ' pass is forced True, so this block always runs; the If only keeps the shape of the
        ' conditional rules.
        If (pass = True) Then
            instructionVal = "T600"
            '================================================= 
            ' Sample history log item with pass value 
            ' ================================================== 
            rc = instructionVal
            ' rc was assigned, not appended, just above, so any text the caller passed is
            ' discarded; the log action is therefore SetInstructionTo rather than
            ' AddToInstruction.
            AddHistoryLogEntryStandardValueRule(70003, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.SetInstructionTo, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "T600")

        End If

        '========================================================= 
        ' 1. IF QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OR QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" 
        '	  Set Finish Color Part Number S = WH 
        oRule.SetMainProperties(70004, 0, 848, 0, 0, 0)

        ' Either of two white spellings yields WH; OrElse skips the second lookup when the first
        ' already matches.
        pass = ((CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141") _
               OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")) ' (Shortname: WHITE)
        If pass = True Then
            instructionVal = "WH"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(70004, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "WH")

        End If

        '========================================================= 
        ' 1. IF QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" OR QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" 
        '	  Set Finish Color Part Number S = BR 

        oRule.SetMainProperties(70005, 0, 848, 0, 0, 0)

        ' Two brown spellings, A19 and K-7390, both yield BR. The white and brown strings all
        ' differ, so at most one of the two color codes is added.
        pass = ((CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)") _
               OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")) ' (Shortname: COMM BROWN)
        If pass = True Then
            instructionVal = "BR"

            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(70005, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BR")

        End If
        '/* final value as per Exterior Flange must be same for S 21-23990 */

        '========================================================= 
        ' 1. SET Hardware Finish Color S :HFB 
        pass = True
        'sets the Instruction Value 
        If (pass = True) Then
            ' Appended unconditionally after the color, so HFB is always the last three characters
            ' of the result.
            instructionVal = "HFB"
            '================================================= 
            ' Sample history log item with pass value 
            ' ================================================== 
            rc &= instructionVal
            ' Logged under 70007; the unconditional steps log a rule number without calling
            ' SetMainProperties first.
            AddHistoryLogEntryStandardValueRule(70007, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "HFB")

        End If
        ' The result always starts with T600 and ends with HFB.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the insert retainer instruction from scratch: RLVR, then WH, CW or nothing, then HFB.
    ''' Which answer decides the color depends on iSeriesID: series 19 and 24 read the exterior
    ''' aluminum base color, and every other series reads the base color answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case848_R70011(ByVal AssemblyID As Integer, _
         ByVal InstructionID As Integer, _
         ByVal rc As String, _
         ByVal oRule As BOMRule, _
         ByVal winProps As WindowInfo_WNAIV848, _
         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Insert Retainer Material:RLVR R- Liner Vinyl
            
        'Liner:White (Cream White)
            
        'Finish:White
            
        'Finish:Brown
            
        'Exterior Flange:Holder Fin using Stainless Screw (HFB)
            
        '/*
        ' * EF-4430 Setting the insert retainer and liner values
        ' */
        Dim instructionVal As String = String.Empty

        ' Carries the result from one OR step to the next in the WH rule, so it must not be reset
        ' between those steps.
        Dim pass As Boolean

        '========================================================= 
        ' 1. SET Insert Retainer Material : RLVR (R- Liner Vinyl) 
        pass = True
        If (pass = True) Then
            instructionVal = "RLVR"
            '================================================= 
            ' Sample history log item with pass value
            ' ================================================== 
            rc = instructionVal
            ' rc was assigned, so incoming text is replaced; logged as SetInstructionTo to match.
            AddHistoryLogEntryStandardValueRule(70008, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.SetInstructionTo, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "RLVR")

        End If

        '========================================================= 
        ' 1. If series is neither 19 nor 24 AND QV6_BaseColor_BaseColorAnswer = "White #141" OR  
        '			series is 19 or 24 AND  
        '			QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" OR  
        '			QV9_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)"  
        ' Set Finish Color Part Number P = WH 

        oRule.SetMainProperties(70009, 0, 848, 0, 0, 0)

        ' First case: any series other than 19 and 24 with base color "White #141". The series
        ' tests come first, so AndAlso skips the lookup for series 19 and 24.
        pass = ((winProps.iSeriesID <> 19) AndAlso _
                winProps.iSeriesID <> 24) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) = "White #141"

        ' Each following line ORs in one more case; once pass is True, OrElse skips the rest and
        ' no further lookups are made.
        pass = pass OrElse ((winProps.iSeriesID = 19) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141")

        ' Example: series 19 with the exterior answer "White (K-1285)" fails the two tests above
        ' and passes here, so the result becomes "RLVRWH" and later "RLVRWHHFB".
        pass = pass OrElse ((winProps.iSeriesID = 19) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")

        ' Series 24 repeats the two series 19 tests.
        pass = pass OrElse ((winProps.iSeriesID = 24) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141")

        ' Last alternative; if all five fail, no color code is added by this rule.
        pass = pass OrElse ((winProps.iSeriesID = 24) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV9_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")

        If (pass = True) Then
            instructionVal = "WH"

            '================================================= 
            ' Sample history log item with pass value
            ' ================================================== 
            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(70009, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "WH")

        End If

        '========================================================= 
        ' 1. If series is neither 19 nor 24 AND  
        '			QV6_BaseColor_BaseColorAnswer = "Cream White #137" 
        ' Set Finish Color Part Number P = CW 

        oRule.SetMainProperties(70010, 0, 848, 0, 0, 0)

        ' CW applies only outside series 19 and 24, so those series get WH or no color code. For
        ' other series, WH and CW test the same base color answer against different strings, so at
        ' most one is added.
        pass = ((winProps.iSeriesID <> 19) AndAlso _
                winProps.iSeriesID <> 24) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.UserImpactText, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) = "Cream White #137"

        ' Example: series 5 with "Cream White #137" appends CW, giving "RLVRCW" and finally
        ' "RLVRCWHFB".
        If (pass = True) Then
            instructionVal = "CW"

            '================================================= 
            ' Sample history log item with pass value 
            ' ================================================== 
            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(70010, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "CW")

        End If

        '========================================================= 
        ' 1. SET Exterior Flange :Holder Fin using Stainless Screw (HFB) 
        pass = True
        'sets the Instruction Value 
        If (pass = True) Then
            ' Appended unconditionally, the same code the rail function ends with.
            instructionVal = "HFB"
            '================================================= 
            ' Sample history log item with pass value 
            ' ================================================== 
            rc &= instructionVal
            AddHistoryLogEntryStandardValueRule(70012, rc, AssemblyID, InstructionID, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.AddToInstruction, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "HFB")

        End If

        ' The result always starts with RLVR and ends with HFB.
        Return rc
    End Function
End Class
