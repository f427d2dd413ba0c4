Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Classes"

#Region "WNAIV587"

    ''' <summary>
    ''' Door counterpart of R70372. Only when iPType is not 39, appends the standard glazing lookup
    ''' and then the energetic glass lookup to the incoming rc. With iPType 39, rc comes back
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587_R70371(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV587, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV587, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim workingValue As String = String.Empty
        Dim sTemp As String = ""

        'Start Rule - WNAIV587
        oRule.SetMainProperties(48282, 0, 587, 0, 0, 0)

        If Not winProps.iPType = 39 Then
            'Start Table to be used in this Instruction Record R55943 - WNAIV587
            oRule.SetLookupProperties(312, 359, "Glass Thermo Configuration Door")

            'Get value from Answer to a Question: Standard Glazing Type
            sTemp = CSRuleVariableValue(oRule, New RuleVariable("QV9_DoorPanel_StandardGlazingTypeAnswer", 1, winProps.QV9_DoorPanel_StandardGlazingTypeAnswer, 1, "Door Panel", "Standard Glazing Type"))
            ' The answer text is the lookup key into table 359. The glazing piece comes before the
            ' energetic piece because of the order of these two blocks.
            workingValue = DataAccess.LookupAttribute(sTemp, String.Empty, String.Empty, "359")
            rc &= workingValue
            ' rc is logged after the append, so each history entry shows the code built so far,
            ' not just the looked-up piece.
            AddHistoryLogEntryLookupTableRule(48282, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Glass Thermo Configuration Door")
            'End Table to be used in this Instruction Record R55943 - WNAIV587
        End If


        oRule.SetMainProperties(56428, 0, 587, 0, 0, 0)

        If Not winProps.iPType = 39 Then
            'Start Table to be used in this Instruction Record R55942 - WNAIV587
            oRule.SetLookupProperties(368, 428, "Glass Energetic Code")

            'Get value from Answer to a Question: Energetic Glass
            sTemp = CSRuleVariableValue(oRule, New RuleVariable("QV10_DoorPanel_EnergeticGlassAnswer", 1, winProps.QV10_DoorPanel_EnergeticGlassAnswer, 1, "Door Panel", "Energetic Glass"))
            workingValue = DataAccess.LookupAttribute(sTemp, String.Empty, String.Empty, "428")
            rc &= workingValue
            AddHistoryLogEntryLookupTableRule(56428, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Glass Energetic Code")
            'End Table to be used in this Instruction Record R55942 - WNAIV587
        End If

        'End Rule - WNAIV587

        Return rc
    End Function
    ''' <summary>
    ''' Sidelite counterpart of R70371, and the only one of the two that adds anything when iPType
    ''' is 39. For a given window, just one of them adds table values. Appends the sidelite glazing
    ''' lookup, then the sidelite energetic lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587_R70372(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV587, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV587, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim workingValue As String = String.Empty
        Dim sTemp As String = ""

        'Start Rule R69872 - WNAIV587
        oRule.SetMainProperties(56427, 0, 587, 0, 0, 0)

        If winProps.iPType = 39 Then
            'Start Table to be used in this Instruction Record R55927 - WNAIV587
            oRule.SetLookupProperties(313, 360, "Glass Thermo Configuration Sidelite")

            'Get value from Answer to a Question: Sidelite Standard Glazing Type
            sTemp = CSRuleVariableValue(oRule, New RuleVariable("QV11_SidelitePanel_SideliteStandardGlazingTypeAnswer", 1, winProps.QV11_SidelitePanel_SideliteStandardGlazingTypeAnswer, 1, "Sidelite Panel", "Sidelite Standard Glazing Type"))
            workingValue = DataAccess.LookupAttribute(sTemp, String.Empty, String.Empty, "360")
            rc &= workingValue
            AddHistoryLogEntryLookupTableRule(56427, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Glass Thermo Configuration Sidelite")
            'End Table to be used in this Instruction Record R55927 - WNAIV587

            oRule.SetMainProperties(48281, 0, 587, 0, 0, 0)

            'Start Table to be used in this Instruction Record R55926 - WNAIV587
            oRule.SetLookupProperties(369, 429, "Glass Energetic Code Sidelite")

            'Get value from Answer to a Question: Sidelite Energetic Glass
            sTemp = CSRuleVariableValue(oRule, New RuleVariable("QV12_SidelitePanel_SideliteEnergeticGlassAnswer", 1, winProps.QV12_SidelitePanel_SideliteEnergeticGlassAnswer, 1, "Sidelite Panel", "Sidelite Energetic Glass"))
            workingValue = DataAccess.LookupAttribute(sTemp, String.Empty, String.Empty, "429")
            rc &= workingValue
            AddHistoryLogEntryLookupTableRule(48281, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Glass Energetic Code Sidelite")
            'End Table to be used in this Instruction Record R55926 - WNAIV587
        End If

        'End Rule R69872 - WNAIV587

        Return rc
    End Function
    ''' <summary>
    ''' Builds a door glass code by appending pieces in a fixed order, so reordering the blocks
    ''' changes the code. When Glass Size is "22 x 48" or "20 x 64", the incoming rc is discarded
    ''' and the code starts with "N-". For any other size the incoming rc is kept and everything is
    ''' appended to it. Example: size "22 x 48", method "Elevation Vent", Glass Width "22" and Glass
    ''' Height "48" give "N-" &amp; "22" &amp; "48" &amp; "-ELE" &amp; "CL" &amp; "-" &amp; "EN" =
    ''' "N-2248-ELECL-EN".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587_R70373(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV587, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV587, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim workingValue As String = String.Empty
        'Start Rule R69873 - WNAIV587
        oRule.SetMainProperties(70389, 0, 587, 0, 0, 0)

        'Add Standard Value 'N-'R51366 - WNAIV587
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 48" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "20 x 64" Then
            workingValue = "N-"
            ' This branch resets rc, which is why its history entry uses AddValueFromRule. The
            ' later steps use AppendValueFromRule.
            rc = workingValue
            AddHistoryLogEntryStandardValueRule(70389, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "N-")
        End If

        'Get Other Assembly Instruction ('Glass Width', 'Glass Height')R51367 - WNAIV587
        If True Then
            ' Width and height are appended back to back with no separator. They follow "N-" or,
            ' for other sizes, the kept incoming rc.
            workingValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc &= workingValue
            AddHistoryLogEntryVirtualFunctionRule(70381, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            workingValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc &= workingValue
            AddHistoryLogEntryVirtualFunctionRule(70380, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
        End If

        'If 'Glass Size' equals '22 x 36'R51368 - WNAIV587
        oRule.SetMainProperties(48274, 0, 587, 0, 0, 0)

        ' A "22 x 36" size does not reset rc, so "VENT" follows the incoming rc plus width and
        ' height.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 36" Then
            'Add Standard Value 'VENT'R51362 - WNAIV587
            workingValue = "VENT"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(48274, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "VENT")
        End If
        'If 'Glass Size' equals '20 x 64' OrElse 'Standard Glazing Method' equals 'Elevation Vent' AndAlso 'Glass Size' equals '22 x 48'R51370 - WNAIV587
        oRule.SetMainProperties(74624, 0, 587, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads "20 x 64" OrElse (Elevation Vent
        ' AndAlso "22 x 48"). Any method with a "20 x 64" size gets "-ELE".
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "20 x 64" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 48" Then
            'Add Standard Value '-ELE'R51369 - WNAIV587
            workingValue = "-ELE"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(74624, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "-ELE")
        End If
        'If 'Standard Glazing Method' not equals 'Elevation Vent' AndAlso 'Glass Size' equals '22 x 48'R51671 - WNAIV587
        oRule.SetMainProperties(70390, 0, 587, 0, 0, 0)

        ' Not applies only to the method comparison, because comparison binds tighter than Not.
        ' With the test above, a "22 x 48" size gets exactly one of "-ELE" (Elevation Vent) or
        ' "-Q550CL-" (any other method). A "20 x 64" size always gets "-ELE" and never "-Q550CL-".
        If Not CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 48" Then
            'Add Standard Value '-Q550CL-'R51672 - WNAIV587
            workingValue = "-Q550CL-"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(70390, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "-Q550CL-")
        End If
        'If 'Standard Glazing Method' equals 'Clear Vent' OrElse 'Standard Glazing Method' equals 'Elevation Vent'R51361 - WNAIV587
        oRule.SetMainProperties(70374, 0, 587, 0, 0, 0)

        ' Plain Elevation Vent gets "CL" here and "-" further down, so its code reads "...CL-EN"
        ' at "22 x 48". Clear Vent gets only "CL". The grille variants of Elevation Vent do not
        ' match here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Clear Vent" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" Then
            'Add Standard Value 'CL'R51360 - WNAIV587
            workingValue = "CL"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(70374, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "CL")
        End If
        'If 'Standard Glazing Method' equals 'Elevation Vent With Georgian Grills'R51315 - WNAIV587
        oRule.SetMainProperties(74625, 0, 587, 0, 0, 0)

        ' Exact match, so plain "Elevation Vent" does not get "WHGS-", and this variant gets no
        ' "CL" or "-" from the blocks that test plain Elevation Vent.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Georgian Grills" Then
            'Add Standard Value 'WHGS-'R51314 - WNAIV587
            workingValue = "WHGS-"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(74625, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "WHGS-")
        End If
        'If 'Standard Glazing Method' equals 'Elevation Vent With Rectangular Grills'R51754 - WNAIV587
        oRule.SetMainProperties(74686, 0, 587, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Rectangular Grills" Then
            'Add Standard Value 'WHRS-'R51755 - WNAIV587
            workingValue = "WHRS-"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(74686, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "WHRS-")
        End If
        'If 'Standard Glazing Method' equals 'Elevation Vent'R51313 - WNAIV587
        oRule.SetMainProperties(74626, 0, 587, 0, 0, 0)

        ' Only plain Elevation Vent gets this "-", placed after "CL" and before a possible "EN".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" Then
            'Add Standard Value '-'R51312 - WNAIV587
            workingValue = "-"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(74626, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "-")
        End If
        'If 'Standard Glazing Method' equals 'Low E/Argon Vent' AndAlso 'Glass Size' equals '22 x 48' OrElse 'Standard Glazing Method' equals 'Elevation Vent' AndAlso 'Glass Size' equals '20 x 64' OrElse 'Standard Glazing Method' equals 'Elevation Vent With Georgian Grills' AndAlso 'Glass Size' equals '20 x 64' OrElse 'Standard Glazing Method' equals 'Elevation Vent' AndAlso 'Glass Size' equals '22 x 48' OrElse 'Standard Glazing Method' equals 'Elevation Vent With Rectangular Grills' AndAlso 'Glass Size' equals '20 x 64'R51364 - WNAIV587
        oRule.SetMainProperties(70375, 0, 587, 0, 0, 0)

        ' Each AndAlso pair is one case. "EN" is appended for Low E/Argon Vent at "22 x 48", for
        ' Elevation Vent at "22 x 48", and at "20 x 64" for Elevation Vent, Elevation Vent With
        ' Georgian Grills or Elevation Vent With Rectangular Grills. Clear Vent never gets "EN".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 48" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "20 x 64" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Georgian Grills" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "20 x 64" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 48" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Rectangular Grills" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "20 x 64" Then
            'Add Standard Value 'EN'R51372 - WNAIV587
            workingValue = "EN"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(70375, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "EN")
        End If
        'If 'Standard Glazing Method' equals 'Low E/Argon Vent' AndAlso 'Glass Size' equals '22 x 36'R51371 - WNAIV587
        oRule.SetMainProperties(70392, 0, 587, 0, 0, 0)

        ' Low E/Argon Vent gets "LE" only at "22 x 36". At "22 x 48" the same method gets "EN"
        ' instead, and at other sizes it gets neither.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassSizeAnswer", 1, winProps.QV5_DoorPanel_GlassSizeAnswer, 0, "Door Panel", "Glass Size")) = "22 x 36" Then
            'Add Standard Value 'LE'R51373 - WNAIV587
            workingValue = "LE"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(70392, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "LE")
        End If
        'If 'Standard Glazing Method' equals 'Low E/Argon Vent' AndAlso (('Grille Appearance' is not equals 'None') AndAlso ('Grille Appearance' is not equals 'Glazing') AndAlso ('Grill Pattern' is not equals 'None')) OrElse 'Standard Glazing Method' equals 'Clear Vent' AndAlso (('Grille Appearance' is not equals 'None') AndAlso ('Grille Appearance' is not equals 'Glazing') AndAlso ('Grill Pattern' is not equals 'None'))R51677 - WNAIV587
        oRule.SetMainProperties(73181, 0, 587, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so the iGAI and iGPI tests apply to each method
        ' separately. "-G" needs Low E/Argon Vent or Clear Vent, iGAI other than 0 and 10, and
        ' iGPI other than 0 and 100. No Elevation Vent method ever gets "-G".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent" AndAlso gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 10 AndAlso _
            winProps.iGPI <> 0 AndAlso winProps.iGPI <> 100 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", 1, winProps.QV2_DoorPanel_StandardGlazingMethodAnswer, 0, "Door Panel", "Standard Glazing Method")) = "Clear Vent" AndAlso gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 10 AndAlso _
            winProps.iGPI <> 0 AndAlso winProps.iGPI <> 100 Then
            'Add Standard Value '-G' - WNAIV587
            workingValue = "-G"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(73181, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "-G")
        End If

        'End Rule R69873 - WNAIV587

        Return rc
    End Function
    ''' <summary>
    ''' Always discards the incoming rc and starts over with "O-". With Glass Width "22" and Glass
    ''' Height "48" the result is "O-2248-INBL-EN". Width and height are joined with no separator.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case587_R70379(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV587, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV587, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim workingValue As String = String.Empty
        'Start Rule R69879 - WNAIV587
        'Add Standard Value 'O-'R51376 - WNAIV587
        If True Then
            workingValue = "O-"
            rc = workingValue
            AddHistoryLogEntryStandardValueRule(70378, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "O-")

            'Get Other Assembly Instruction ('Glass Width')R51377 - WNAIV587
            workingValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc &= workingValue
            AddHistoryLogEntryVirtualFunctionRule(70384, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            'Get Other Assembly Instruction ('Glass Height')R51378 - WNAIV587
            workingValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc &= workingValue
            AddHistoryLogEntryVirtualFunctionRule(70385, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")

            'Add Standard Value '-INBL-EN'R51379 - WNAIV587
            workingValue = "-INBL-EN"
            rc &= workingValue
            AddHistoryLogEntryStandardValueRule(70382, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "-INBL-EN")
        End If

        'End Rule R69879 - WNAIV587

        Return rc
    End Function

#End Region

#Region "WNAIV995"

    ''' <summary>
    ''' Builds its own BOMRule from SourceWindow, which must not be Nothing because its members are
    ''' read right away. Returns the "Grill Bar Type" value of the current assembly. When the spacer
    ''' bar answer is "No" and iGAI is 6 or 7, it returns a single space instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case995(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oAGrillApp As AGrilleApp
        Dim gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV995
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrap As MIREVELWrapping

        Dim rc As String = String.Empty
        oWin = SourceWindow
        oWrap = Nothing
        oAGrillApp = Nothing

        oWrap = oWin.ParentWrapping
        oAGrillApp = oWin.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oAGrillApp

        Dim workingValue As String = String.Empty
        gaProps = New GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAIV995(oAGrillApp)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Start Rule R75463 - WNAIV995
        'Get Other Assembly Instruction ('Grill Bar Type')R75464 - WNAIV995
        If True Then
            workingValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Bar Type")
            rc = workingValue
            AddHistoryLogEntryVirtualFunctionRule(75464, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, "Get Other Assembly Instruction Value", "Current Assembly", "Grill Bar Type")
        End If

        'If 'Grille Appearance' is 6 AndAlso 'Spacer Bar Included' equals 'No' OrElse 'Spacer Bar Included' equals 'No' AndAlso 'Grille Appearance' is 7 R75465 - WNAIV995
        oRule.SetMainProperties(75465, 0, 995, 0, 0, 0)

        If gaProps.iGAI = 6 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", 1, gaProps.QV1_ga_SpacerBarIncludedAnswer, 0, "", "Spacer Bar Included")) = "No" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", 1, gaProps.QV1_ga_SpacerBarIncludedAnswer, 0, "", "Spacer Bar Included")) = "No" AndAlso gaProps.iGAI = 7 Then
            'Add Standard Value ' ' - WNAIV995
            workingValue = " "
            ' Replaces rather than appends, so the bar type read above is dropped. The result is
            ' one space, not an empty string.
            rc = workingValue
            AddHistoryLogEntryStandardValueRule(75465, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValueFromRule, NonCS_BillOfMaterials.BomHistoryTargets.EvaluatedValue, " ")
        End If

        'End Rule R75463 - WNAIV995

        Return rc
    End Function

#End Region

#End Region
End Class
