' Builds one instruction string for a window by appending code segments in a fixed order: a
' supplier code, a dash, a size code, a dash, a glass-name code, an optional dash and caming code,
' a dash, and then "CL", "EN" or nothing. Each looked-up segment comes from an answer that
' CSRuleVariableValue resolves from a WindowInfo_WNAIV571 property. DataAccess.LookupAttribute
' then turns that answer into the text of a numbered attribute. One BOMRule object is reused for
' every segment, so SetMainProperties must run before each condition and SetLookupProperties
' before each lookup. After every segment, a history entry records the rule number and the string
' built so far, which is why the segments have to stay in this order.
Imports ZALDETIA.Rules
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " GetWindowInstructionValue "


    ''' <summary>
    ''' Returns the text for one instruction of the given window and assembly. AssemblyID and
    ''' InstructionID are not used to choose values; they are only passed through to the history
    ''' entries. When no conditional segment applies, the result is still the three mandatory
    ''' dashes, "---".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case571(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim BOM_Parms As BOMRule
        Dim ThisWindow As AWindow
        Dim WindowPath As MIREVELWrapping
        Dim ThisComponent As AGrilleApp
        Dim strInstruction As String = String.Empty

        ThisWindow = SourceWindow
        WindowPath = Nothing
        ThisComponent = Nothing

        ' The rule object is given the window, its parent wrapping and its grille component, so
        ' every later CSRuleVariableValue call sees the same window context.
        WindowPath = ThisWindow.ParentWrapping
        ThisComponent = ThisWindow.GrilleApp
        ' A single BOMRule serves the whole method. Each SetMainProperties call overwrites the
        ' rule number it carries, so the condition and lookup that follow are evaluated under that
        ' segment's number.
        BOM_Parms = New BOMRule
        BOM_Parms.Window = ThisWindow
        BOM_Parms.Wrapping = WindowPath
        BOM_Parms.GrilleApp = ThisComponent

        '----------- Declare window values -------
        Dim tempString As String = String.Empty
        ' lookupResult holds the raw answer from the most recent CSRuleVariableValue call. Each
        ' lookup block overwrites it before passing it to LookupAttribute, so no value carries
        ' over from one segment to the next.
        Dim lookupResult As String = ""

        ' infConstruction wraps the window once and supplies the current answer for each question.
        ' Every RuleVariable below takes its value from one of its properties.
        Dim infConstruction As New WindowInfo_WNAIV571(ThisWindow)
        '------------------------------------------

        'Glass Supplier Code Door
        BOM_Parms.SetMainProperties(46181, 0, 571, 0, 0, 0)
        ' This test and the one on the next segment are exact complements on whether 21 is in
        ' ShortDescriptionIDList. Exactly one supplier code is therefore written, using the door
        ' question when 21 is absent and the sidelite question when it is present.
        If ShortDescriptionIDList.Contains(21) = False Then

            ' The second argument, 331, is the same number that LookupAttribute receives as text
            ' on the following lines. Each lookup segment below keeps this same pairing between
            ' its SetLookupProperties call and its attribute string.
            BOM_Parms.SetLookupProperties(285, 331, "Glass Supplier Code Door")
            ' The RuleVariable pairs the question name with its current answer and the panel and
            ' question captions. The section argument is left out here, whereas the conditions
            ' below pass RuleSections.none explicitly.
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, , "Door Panel", "Door Glass Family"))
            ' The answer is mapped to attribute "331". Both middle arguments are passed as empty
            ' strings, and the result becomes the segment text.
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "331")
            ' This is an assignment, not a concatenation, and the history action is Replace to
            ' match. The supplier code is the first segment, so it is where the instruction string
            ' starts.
            strInstruction = tempString
            ' The history entry receives the rule number, the whole string so far, and the
            ' instruction it belongs to. The -1 arguments are passed the same way in every entry
            ' in this method.
            AddHistoryLogEntryLookupTableRule(46181, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Glass Supplier Code Door")
        End If

        'Glass Supplier Code Sidelite
        BOM_Parms.SetMainProperties(46182, 0, 571, 0, 0, 0)
        ' Taken only when 21 is in the list. For example, with the list holding 21, the door block
        ' above is skipped and the string starts with the sidelite supplier code instead.
        If ShortDescriptionIDList.Contains(21) = True Then

            BOM_Parms.SetLookupProperties(286, 332, "Glass Supplier Code Sidelite")
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, , "Sidelite Panel", "Sidelite Glass Family"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "332")
            strInstruction = tempString
            ' This entry is also a Replace, because whichever supplier block runs writes the first
            ' segment.
            AddHistoryLogEntryLookupTableRule(46182, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Instruction, "Glass Supplier Code Sidelite")
        End If

        'Dash
        If True = True Then
            ' The If True = True block always runs, so this dash is unconditional. No
            ' SetMainProperties call precedes it, and the history entry gets the rule number 46183
            ' directly.
            tempString = "-"
            strInstruction = strInstruction & tempString
            ' Fixed text is logged through AddHistoryLogEntryStandardValueRule instead of the
            ' lookup-table variant, and the logged value is the literal that was appended.
            AddHistoryLogEntryStandardValueRule(46183, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "-")
        End If

        'Glass Size Code Sidelite
        BOM_Parms.SetMainProperties(46184, 0, 571, 0, 0, 0)
        ' The size segment chooses between sidelite and door by product type, not by the
        ' short-description list used for the supplier segment. A CPT product takes the sidelite
        ' size here.
        If infConstruction.iPType = ProductTypes.CPT Then

            BOM_Parms.SetLookupProperties(354, 410, "Glass Size Code Sidelite")
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV5_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.LookupTable, infConstruction.QV5_SidelitePanel_SideliteGlassSizeAnswer, , "Sidelite Panel", "Sidelite Glass Size"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "410")
            ' From this segment on, every value is appended with the Append history action, so the
            ' string only grows.
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(46184, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Size Code Sidelite")
        End If

        'Glass Size Code Door
        BOM_Parms.SetMainProperties(55437, 0, 571, 0, 0, 0)
        ' This is the exact complement of the CPT test above, so exactly one size code is appended
        ' for any product type.
        If infConstruction.iPType <> ProductTypes.CPT Then

            BOM_Parms.SetLookupProperties(353, 409, "Glass Size Code Door")
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV6_DoorPanel_GlassSizeAnswer", RuleVariableTypes.LookupTable, infConstruction.QV6_DoorPanel_GlassSizeAnswer, , "Door Panel", "Glass Size"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "409")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(55437, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Size Code Door")
        End If

        'Dash
        If True = True Then
            ' The second unconditional dash separates the size code from the glass-name code.
            tempString = "-"
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryStandardValueRule(47409, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "-")
        End If

        'Glass Novatech Codes Door
        BOM_Parms.SetMainProperties(47411, 0, 571, 0, 0, 0)
        ' In VB, AndAlso binds tighter than OrElse, so this reads as (21 absent AndAlso family =
        ' Quick Ship) OrElse (21 absent AndAlso family = Complete Line). When 21 is present, the
        ' short-circuit skips both CSRuleVariableValue calls. When it is absent and the family is
        ' "Novatech Complete Line Glass", the question is resolved twice and the second comparison
        ' succeeds.
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Novatech Quick Ship Glass" _
OrElse ShortDescriptionIDList.Contains(21) = False _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Novatech Complete Line Glass" Then

            ' The same BOMRule still carries rule number 47411 from the SetMainProperties call
            ' above, so the condition and the lookup are evaluated under the same rule.
            BOM_Parms.SetLookupProperties(289, 335, "Glass Novatech Codes Door")
            ' The condition tests the glass family, but the appended code comes from a different
            ' question, the Novatech glass name, mapped through attribute "335".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV7_DoorPanel_NovatechGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV7_DoorPanel_NovatechGlassNameAnswer, , "Door Panel", "Novatech Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "335")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47411, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Novatech Codes Door")
        End If

        'Glass Specialty Code Door
        BOM_Parms.SetMainProperties(47475, 0, 571, 0, 0, 0)
        ' This has the same shape as the Novatech test but with the Specialty literals. Each
        ' door-name block compares the Door Glass Family answer with its own literals, so one
        ' answer value can satisfy at most one of these door blocks.
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Specialty Quick Ship Glass" _
OrElse ShortDescriptionIDList.Contains(21) = False _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Specialty Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(298, 344, "Glass Specialty Code Door")
            ' The specialty glass name answer is mapped through attribute "344". If the family
            ' check passed but the name lookup returns empty text, nothing visible is added
            ' between the dashes.
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV8_DoorPanel_SpecialtyGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV8_DoorPanel_SpecialtyGlassNameAnswer, , "Door Panel", "Specialty Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "344")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47475, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Specialty Code Door")
        End If

        'Glass Trimite Code Door
        BOM_Parms.SetMainProperties(47477, 0, 571, 0, 0, 0)
        ' This block compares against the "Trimlite" literals, while its caption reads "Glass
        ' Trimite Code Door".
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Trimlite Quick Ship Glass" _
OrElse ShortDescriptionIDList.Contains(21) = False _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Trimlite Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(300, 346, "Glass Trimite Code Door")
            ' The Trimlite glass name answer is mapped through attribute "346" and appended
            ' directly after the second dash.
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV9_DoorPanel_TrimliteGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV9_DoorPanel_TrimliteGlassNameAnswer, , "Door Panel", "Trimlite Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "346")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47477, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Trimite Code Door")
        End If

        'Glass Verre Select Code Door
        BOM_Parms.SetMainProperties(47479, 0, 571, 0, 0, 0)
        ' For this family, the accepted literals end in "Select" rather than "Glass".
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Verre Quick Ship Select" _
OrElse ShortDescriptionIDList.Contains(21) = False _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Verre Complete Line Select" Then

            BOM_Parms.SetLookupProperties(302, 349, "Glass Verre Select Code Door")
            ' The Verre Select glass name answer is mapped through attribute "349".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV10_DoorPanel_VerreSelectGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV10_DoorPanel_VerreSelectGlassNameAnswer, , "Door Panel", "Verre Select Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "349")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47479, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Verre Select Code Door")
        End If

        'Glass Vitre Art Code Door
        BOM_Parms.SetMainProperties(47481, 0, 571, 0, 0, 0)
        ' The Vitre-Art family is matched on both its Quick Ship and its Complete Line variants.
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Vitre-Art Quick Ship Glass" _
OrElse ShortDescriptionIDList.Contains(21) = False _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Vitre-Art Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(304, 351, "Glass Vitre Art Code Door")
            ' The Vitre-Art glass name answer is mapped through attribute "351".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV11_DoorPanel_VitreArtGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV11_DoorPanel_VitreArtGlassNameAnswer, , "Door Panel", "Vitre-Art Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "351")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47481, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Vitre Art Code Door")
        End If

        'Glass ODL Code Door
        BOM_Parms.SetMainProperties(66349, 0, 571, 0, 0, 0)
        ' Unlike the families above, ODL is matched on a single literal, so this condition has no
        ' OrElse branch.
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "ODL Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(399, 481, "Glass ODL Code Door")
            ' The ODL glass name answer is mapped through attribute "481".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV12_DoorPanel_ODLGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV12_DoorPanel_ODLGlassNameAnswer, , "Door Panel", "ODL Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "481")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(66349, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass ODL Code Door")
        End If

        'Glass Fusion Codes Door
        BOM_Parms.SetMainProperties(88105, 0, 571, 0, 0, 0)
        ' Fusion is also matched only on its Complete Line literal.
        If ShortDescriptionIDList.Contains(21) = False _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.none, "Door Panel", "Door Glass Family")) = "Fusion Complete Line Glass" Then

            ' The last door-name block uses lookup numbers 445 and 599. If the family matches none
            ' of the door literals, no name code is written and the next dash directly follows the
            ' size dash.
            BOM_Parms.SetLookupProperties(445, 599, "Glass Fusion Codes Door")
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV13_DoorPanel_FusionGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV13_DoorPanel_FusionGlassNameAnswer, , "Door Panel", "Fusion Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "599")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(88105, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Fusion Codes Door")
        End If

        'Glass Novatech Code Sidelite
        BOM_Parms.SetMainProperties(47463, 0, 571, 0, 0, 0)
        ' This mirrors the door Novatech test but requires 21 to be present and reads the sidelite
        ' family question. The literal pair is listed in the opposite order, which does not change
        ' the result of the OrElse.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Complete Line Glass" _
OrElse ShortDescriptionIDList.Contains(21) = True _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Quick Ship Glass" Then

            BOM_Parms.SetLookupProperties(297, 343, "Glass Novatech Code Sidelite")
            ' Sidelite name segments use their own questions (QV14 to QV20) and attribute numbers,
            ' separate from the door ones.
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV14_SidelitePanel_SideliteNovatechGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV14_SidelitePanel_SideliteNovatechGlassNameAnswer, , "Sidelite Panel", "Sidelite Novatech Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "343")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47463, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Novatech Code Sidelite")
        End If

        'Glass Specialty Code Sidelite
        BOM_Parms.SetMainProperties(47465, 0, 571, 0, 0, 0)
        ' Because the door blocks require 21 absent and these sidelite blocks require it present,
        ' a glass-name code is never taken from both panels in one call.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Complete Line Glass" _
OrElse ShortDescriptionIDList.Contains(21) = True _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Quick Ship Glass" Then

            BOM_Parms.SetLookupProperties(299, 345, "Glass Specialty Code Sidelite")
            ' The sidelite specialty glass name answer is mapped through attribute "345".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV15_SidelitePanel_SideliteSpecialtyGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV15_SidelitePanel_SideliteSpecialtyGlassNameAnswer, , "Sidelite Panel", "Sidelite Specialty Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "345")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47465, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Specialty Code Sidelite")
        End If

        'Glass Trimite Code Sidelite
        BOM_Parms.SetMainProperties(47473, 0, 571, 0, 0, 0)
        ' As in the door section, the condition uses "Trimlite" literals under a "Trimite"
        ' caption.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Complete Line Glass" _
OrElse ShortDescriptionIDList.Contains(21) = True _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Quick Ship Glass" Then

            BOM_Parms.SetLookupProperties(301, 347, "Glass Trimite Code Sidelite")
            ' The sidelite Trimlite glass name answer is mapped through attribute "347".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV16_SidelitePanel_SideliteTrimliteGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV16_SidelitePanel_SideliteTrimliteGlassNameAnswer, , "Sidelite Panel", "Sidelite Trimlite Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "347")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47473, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Trimite Code Sidelite")
        End If

        'Glass Vitre Art Code Sidelite
        BOM_Parms.SetMainProperties(47469, 0, 571, 0, 0, 0)
        ' The two Vitre-Art literals here are the same pair tested in the door section.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Quick Ship Glass" _
OrElse ShortDescriptionIDList.Contains(21) = True _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(305, 352, "Glass Vitre Art Code Sidelite")
            ' The sidelite Vitre-Art glass name answer is mapped through attribute "352".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV17_SidelitePanel_SideliteVitreArtGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV17_SidelitePanel_SideliteVitreArtGlassNameAnswer, , "Sidelite Panel", "Sidelite Vitre-Art Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "352")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47469, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Vitre Art Code Sidelite")
        End If

        'Glass Verre Select Code Sidelite
        BOM_Parms.SetMainProperties(47471, 0, 571, 0, 0, 0)
        ' This block accepts the two sidelite Verre Select literals.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Quick Ship Select" _
OrElse ShortDescriptionIDList.Contains(21) = True _
 AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Complete Line Select" Then

            BOM_Parms.SetLookupProperties(303, 350, "Glass Verre Select Code Sidelite")
            ' The sidelite Verre Select glass name answer is mapped through attribute "350".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV18_SidelitePanel_SideliteVerreSelectGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV18_SidelitePanel_SideliteVerreSelectGlassNameAnswer, , "Sidelite Panel", "Sidelite Verre Select Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "350")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47471, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Verre Select Code Sidelite")
        End If

        'Glass ODL Code Sidelite
        BOM_Parms.SetMainProperties(66348, 0, 571, 0, 0, 0)
        ' The sidelite ODL block, like the door one, accepts only the Complete Line literal.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(400, 482, "Glass ODL Code Sidelite")
            ' The sidelite ODL glass name answer is mapped through attribute "482".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV19_SidelitePanel_SideliteODLGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV19_SidelitePanel_SideliteODLGlassNameAnswer, , "Sidelite Panel", "Sidelite ODL Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "482")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(66348, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass ODL Code Sidelite")
        End If

        'Glass Fusion Codes Sidelite
        BOM_Parms.SetMainProperties(88104, 0, 571, 0, 0, 0)
        ' This is the last glass-name block. With 21 present and a sidelite family that matches no
        ' literal, the string still ends at the second dash at this point.
        If ShortDescriptionIDList.Contains(21) = True _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.LookupTable, infConstruction.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Glass Family")) = "Fusion Complete Line Glass" Then

            BOM_Parms.SetLookupProperties(446, 600, "Glass Fusion Codes Sidelite")
            ' The sidelite Fusion glass name answer is mapped through attribute "600".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV20_SidelitePanel_SideliteFusionGlassNameAnswer", RuleVariableTypes.LookupTable, infConstruction.QV20_SidelitePanel_SideliteFusionGlassNameAnswer, , "Sidelite Panel", "Sidelite Fusion Glass Name"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "600")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(88104, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Fusion Codes Sidelite")
        End If

        'Dash
        BOM_Parms.SetMainProperties(47412, 0, 571, 0, 0, 0)
        ' This dash is written under the same two conditions that gate the caming blocks below:
        ' the door caming answer for non-CPT products and the sidelite caming answer for CPT
        ' products, each only when it is not "N/A". A dash is therefore appended exactly when a
        ' caming code follows it, and for any given product type only one of the two branches can
        ' hold.
        If infConstruction.iPType <> ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV21_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV21_DoorPanel_CamingOptionsAnswer, RuleSections.none, "Door Panel", "Caming Options")) <> "N/A" _
         OrElse infConstruction.iPType = ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV22_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV22_SidelitePanel_SideliteCamingOptionsAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Caming Options")) <> "N/A" Then
            tempString = "-"
            strInstruction = strInstruction & tempString
            ' This entry keeps rule number 47412 from the SetMainProperties call just above,
            ' because the same number was passed to both.
            AddHistoryLogEntryStandardValueRule(47412, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "-")
        End If

        'Glass Caming Door
        BOM_Parms.SetMainProperties(47482, 0, 571, 0, 0, 0)
        ' This is the first half of the dash condition above. For a non-CPT product whose door
        ' caming answer is "N/A", both this dash and the caming code are skipped.
        If infConstruction.iPType <> ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV21_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV21_DoorPanel_CamingOptionsAnswer, RuleSections.none, "Door Panel", "Caming Options")) <> "N/A" Then

            BOM_Parms.SetLookupProperties(306, 353, "Glass Caming Door")
            ' The question tested in the condition is looked up again here, and its answer is
            ' mapped through attribute "353". This is a different attribute from the lookup number
            ' 353 used earlier for the door glass size.
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV21_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV21_DoorPanel_CamingOptionsAnswer, , "Door Panel", "Caming Options"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "353")
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryLookupTableRule(47482, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Caming Door")
        End If

        'Glass Caming Sidelite
        BOM_Parms.SetMainProperties(47483, 0, 571, 0, 0, 0)
        ' This is the second half of the dash condition, applying to CPT products only. Because
        ' CPT and non-CPT are complementary, at most one caming code is appended.
        If infConstruction.iPType = ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV22_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV22_SidelitePanel_SideliteCamingOptionsAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Caming Options")) <> "N/A" Then

            BOM_Parms.SetLookupProperties(307, 354, "Glass Caming Sidelite")
            ' The sidelite caming answer is mapped through attribute "354".
            lookupResult = CSRuleVariableValue(BOM_Parms, New RuleVariable("QV22_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.LookupTable, infConstruction.QV22_SidelitePanel_SideliteCamingOptionsAnswer, , "Sidelite Panel", "Sidelite Caming Options"))
            tempString = DataAccess.LookupAttribute(lookupResult, String.Empty, String.Empty, "354")
            strInstruction = strInstruction & tempString
            ' The history records the string with the caming code included, before the final dash
            ' is added.
            AddHistoryLogEntryLookupTableRule(47483, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "Glass Caming Sidelite")
        End If

        'Dash
        If True = True Then
            ' The third unconditional dash is appended whether or not a caming segment was
            ' written, so it always comes before the energy code.
            tempString = "-"
            strInstruction = strInstruction & tempString
            ' Rule number 52558 is passed directly, because this fixed dash has no
            ' SetMainProperties call.
            AddHistoryLogEntryStandardValueRule(52558, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "-")
        End If

        'CL Code
        BOM_Parms.SetMainProperties(52560, 0, 571, 0, 0, 0)
        ' "CL" is written when the energy-glass answer for the panel chosen by product type is
        ' exactly "Clear": the door question for non-CPT products and the sidelite question for
        ' CPT products.
        If infConstruction.iPType <> ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV23_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV23_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")) = "Clear" _
         OrElse infConstruction.iPType = ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV24_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV24_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")) = "Clear" Then
            tempString = "CL"
            strInstruction = strInstruction & tempString
            ' The literal "CL" is logged as a standard value, not through a lookup table.
            AddHistoryLogEntryStandardValueRule(52560, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "CL")
        End If

        'EN Code
        BOM_Parms.SetMainProperties(52562, 0, 571, 0, 0, 0)
        ' Four AndAlso pairs joined by OrElse accept "Low E/Argon" or "Low E" for either panel,
        ' with the panel chosen by product type. This does not overlap the "Clear" test above, so
        ' at most one of "CL" and "EN" is added. For any other answer, the string ends with the
        ' dash from the previous segment.
        If infConstruction.iPType <> ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV23_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV23_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")) = "Low E/Argon" _
         OrElse infConstruction.iPType <> ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV23_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV23_DoorPanel_EnergeticGlassAnswer, RuleSections.none, "Door Panel", "Energetic Glass")) = "Low E" _
         OrElse infConstruction.iPType = ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV24_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV24_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")) = "Low E/Argon" _
         OrElse infConstruction.iPType = ProductTypes.CPT _
         AndAlso CSRuleVariableValue(BOM_Parms, New RuleVariable("QV24_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.LookupTable, infConstruction.QV24_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.none, "Sidelite Panel", "Sidelite Energetic Glass")) = "Low E" Then
            ' Like "CL", the "EN" code is a fixed literal appended directly, with no attribute
            ' lookup.
            tempString = "EN"
            strInstruction = strInstruction & tempString
            AddHistoryLogEntryStandardValueRule(52562, strInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "EN")
        End If

        ' The assembled string has the layout supplier-size-name[-caming]-energy. For example,
        ' with supplier "A", size "B", name "C", caming "N/A" and "Clear" glass, the result is
        ' "A-B-C-CL". With a caming code "D" and an unmatched energy answer, it is "A-B-C-D-".
        Return strInstruction

    End Function

#End Region 'GetWindowInstructionValue

End Class
