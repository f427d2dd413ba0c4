' Builds the text values of three window bill-of-materials instructions, for rule IDs 472, 965 and
' 976. Each method creates a BOMRule that carries the window, its parent wrapping and its grille
' app, and wraps the window in a rule-specific WindowInfo object whose answer properties feed
' every RuleVariable. Blocks are then evaluated in source order. Before each conditional block,
' SetMainProperties retargets the rule to a destination table ID, and that same ID is passed to
' the block's history entry. Rules 472 and 965 assign their result, so a later block that fires
' replaces an earlier one. Rule 976 appends, so the order of its blocks is the order of the pieces
' in the output.
Imports WeltaRia.PKRules
Imports WeltaRia.AttributeCode

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Value Functions"

    ''' <summary>
    ''' Returns a glass supplier name from exactly one attribute lookup. Whether
    ''' ShortDescriptionIDList contains 21 selects the branch: without 21 it looks up the door glass
    ''' family under "101", and with 21 it looks up the sidelite glass family under "102". The two
    ''' If tests are exact complements, so one branch always runs and the other never does.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case472(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim SourceAssembly As WeltaRia.AGrilleApp = Nothing
        Dim SourceRule As NonCS_BillOfMaterials.BOMRule = Nothing
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing

        Dim ResultantString As String = String.Empty

        ' These three objects are attached to the rule, and the rule is passed to every
        ' CSRuleVariableValue call in the method.
        SourceWrapping = SourceWindow.ParentWrapping
        SourceAssembly = SourceWindow.Grilleapp

        SourceRule = New NonCS_BillOfMaterials.BOMRule
        SourceRule.Window = SourceWindow
        SourceRule.Wrapping = SourceWrapping
        SourceRule.GrilleApp = SourceAssembly

        Dim ResultString As String = String.Empty
        Dim iLookupValue As String = ""
        ' The answer properties of this WindowInfo are the values handed to each RuleVariable
        ' below. The name string given beside each property is what the RuleVariable is
        ' constructed with.
        Dim WindowInfo = New WindowInfo_WNAIV472(SourceWindow)

        ' Table 28121 is set before the door branch so that the answer read and the history entry
        ' at the end of the branch refer to the same destination.
        SourceRule.SetMainProperties(iADODestTableID:=28121, iADODestFieldID:=0, iRuleID:=472, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)  'Exterior Glass Options and Sublites : Exterior Glass Supplier Name

        If ShortDescriptionIDList.Contains(21) = False Then

            ' The second argument, 101, matches the "101" passed to LookupAttribute two lines
            ' below, in the same way that 102 pairs with "102" in the sidelite branch.
            SourceRule.SetLookupProperties(81, 101, "Glass Supplier Name Door")
            ' The door glass family answer is used as the lookup key. An unanswered question still
            ' passes through here as whatever text CSRuleVariableValue returns.
            iLookupValue = CSRuleVariableValue(SourceRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Glass, "Door Panel", "Door Glass Family"))
            ' The lookup result is taken as is. If the lookup finds nothing, whatever it returns
            ' becomes the method's result.
            ResultString = Me.DataAccess.LookupAttribute(iLookupValue, String.Empty, String.Empty, "101")

            ResultantString = ResultString

            AddHistoryLogEntryLookupTableRule(28121, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Glass Supplier Name Door")
        End If


        ' This retargeting runs even when the door branch has already fired. It has no effect on
        ' the result in that case, because the following If is then false.
        SourceRule.SetMainProperties(iADODestTableID:=47542, iADODestFieldID:=0, iRuleID:=472, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)  'Exterior Glass Options and Sublites : Exterior Glass Supplier Name

        If ShortDescriptionIDList.Contains(21) Then

            SourceRule.SetLookupProperties(82, 102, "Glass Supplier Names Sidelite ")
            ' The sidelite glass family answer becomes the key for lookup "102", and the result
            ' replaces ResultantString rather than appending to it.
            iLookupValue = CSRuleVariableValue(SourceRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Glass, "Sidelite Panel", "Sidelite Glass Family"))
            ResultString = Me.DataAccess.LookupAttribute(iLookupValue, String.Empty, String.Empty, "102")

            ResultantString = ResultString

            ' The description string, trailing space included, is the same one given to
            ' SetLookupProperties above.
            AddHistoryLogEntryLookupTableRule(47542, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Glass Supplier Names Sidelite ")

        End If

        ' The return value is whichever single lookup ran. It is String.Empty only when that
        ' lookup returns an empty value.
        Return ResultantString
    End Function

    ''' <summary>
    ''' Returns either "DYNASTIE" or "PRESTIGE". "DYNASTIE" is always set first, and it is
    ''' overwritten by "PRESTIGE" when the prestige moulding condition holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case965(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim SourceRule As NonCS_BillOfMaterials.BOMRule = Nothing
        Dim SourceAssembly As WeltaRia.AGrilleApp = Nothing
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing

        Dim ResultantString As String = String.Empty

        SourceWrapping = SourceWindow.ParentWrapping
        SourceAssembly = SourceWindow.Grilleapp

        SourceRule = New NonCS_BillOfMaterials.BOMRule
        SourceRule.Window = SourceWindow
        SourceRule.Wrapping = SourceWrapping
        SourceRule.GrilleApp = SourceAssembly

        Dim ResultString As String = String.Empty
        Dim WindowInfo = New WindowInfo_WNAIV965(SourceWindow)

        ' The default always applies. It is logged under 73293 without a SetMainProperties call,
        ' which does not matter here because this block reads no answers through the rule.
        If True Then

            ResultString = "DYNASTIE"
            ResultantString = ResultString

            AddHistoryLogEntryStandardValueRule(73293, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "DYNASTIE")
        End If  'Type is Dynastie

        ' Table 73294 is set before the condition because the condition reads its answers through
        ' SourceRule.
        SourceRule.SetMainProperties(iADODestTableID:=73294, iADODestFieldID:=0, iRuleID:=965, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        ' AndAlso binds tighter than OrElse, so there are three alternatives. (a) AssemblyID is
        ' not 155 to 158 and the door moulding answer is neither "None" nor "Unanswered". (b)
        ' AssemblyID is 155 and the sidelite moulding answer is neither. (c) The same as (b) for
        ' AssemblyID 156. Assemblies 157 and 158 therefore always stay "DYNASTIE". Example:
        ' AssemblyID 200 with a door answer of "None" fails (a), and the result stays "DYNASTIE".
        If Not AssemblyID = 155 AndAlso
        Not AssemblyID = 156 AndAlso
        Not AssemblyID = 157 AndAlso
        Not AssemblyID = 158 AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV2_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.General, "Door Panel", "Prestige Moulding Style")) = "None" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV2_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.General, "Door Panel", "Prestige Moulding Style")) = "Unanswered" OrElse
        AssemblyID = 155 AndAlso Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" AndAlso Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" OrElse
        AssemblyID = 156 AndAlso Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" AndAlso Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then

            ' This is an assignment, not an append, so the earlier "DYNASTIE" is replaced
            ' entirely.
            ResultString = "PRESTIGE"
            ResultantString = ResultString

            AddHistoryLogEntryStandardValueRule(73294, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PRESTIGE")
        End If

        Return ResultantString
    End Function

    ''' <summary>
    ''' Builds a string of the form "EXT: &lt;exterior part&gt; / INT: &lt;interior part&gt;" by
    ''' appending pieces in order. The exterior part depends on slab material, fiberglass texture,
    ''' sill type and exterior painting. The interior part depends on the same answers plus interior
    ''' painting. A part can be empty when none of its blocks fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case976(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim SourceAssembly As WeltaRia.AGrilleApp = Nothing
        Dim SourceRule As NonCS_BillOfMaterials.BOMRule = Nothing
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing

        Dim ResultantString As String = String.Empty

        SourceWrapping = SourceWindow.ParentWrapping
        SourceAssembly = SourceWindow.Grilleapp

        SourceRule = New NonCS_BillOfMaterials.BOMRule
        SourceRule.Window = SourceWindow
        SourceRule.Wrapping = SourceWrapping
        SourceRule.GrilleApp = SourceAssembly

        Dim ResultString As String = String.Empty
        Dim WindowInfo = New WindowInfo_WNAIV976(SourceWindow)
        ' LRAParms carries the window and AssemblyID into GetOtherAssemblyInstructionValue and
        ' into the R84590 helper.
        Dim LRAParms = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then

            ' This is the only assignment in the method. Every later block appends with &= or, in
            ' the R84590 case, receives and returns the running string.
            ResultString = "EXT: "
            ResultantString = ResultString

            AddHistoryLogEntryStandardValueRule(73983, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "EXT: ")
        End If

        SourceRule.SetMainProperties(iADODestTableID:=73984, iADODestFieldID:=0, iRuleID:=976, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        ' The exterior door color of the current assembly is appended when the slab is fiberglass
        ' with exterior "Paint", or when the slab is steel. AndAlso groups the fiberglass pair
        ' before the OrElse.
        If CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" OrElse
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Steel" Then

            ResultString = GetOtherAssemblyInstructionValue(LRAParms, "Current Assembly", "Exterior Door Color")
            ResultantString &= ResultString
            ' Like every other history entry in this method, this one logs the whole running
            ' string after the append, not only the new piece.
            AddHistoryLogEntryVirtualFunctionRule(73984, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Door Color"})
        End If

        ' This block is targeted at 84590 with iRuleID 0, while the other blocks of this method
        ' use 976.
        SourceRule.SetMainProperties(iADODestTableID:=84590, iADODestFieldID:=0, iRuleID:=0, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        If WindowInfo.iPType = ProductTypes.StandardSwinging AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV6_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_Frame_ExteriorFrameMaterialAnswer, RuleSections.General, "Frame", "Exterior Frame Material")) = "Wood" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Steel" Then 'Inswing/Out
            ' The helper receives the running string and its return value replaces
            ' ResultantString. Whatever it returns must therefore include the "EXT: " prefix and
            ' any color already appended.
            ResultantString = GetWindowInstructionValue_Case976_R84590(AssemblyID, InstructionID, ResultantString, SourceRule, WindowInfo, LRAParms)
        End If

        SourceRule.SetMainProperties(iADODestTableID:=73985, iADODestFieldID:=0, iRuleID:=976, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        If CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV9_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV9_Frame_SillTypeAnswer, RuleSections.General, "Frame", "Sill Type")) = "Handicapped" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" OrElse
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" Then

            ResultString = "NONE"
            ResultantString &= ResultString

            AddHistoryLogEntryStandardValueRule(73985, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "NONE")
        End If

        SourceRule.SetMainProperties(iADODestTableID:=73986, iADODestFieldID:=0, iRuleID:=976, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        ' This is the last unpainted fiberglass case: non-smooth texture and a sill other than
        ' "Handicapped".
        If CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV9_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV9_Frame_SillTypeAnswer, RuleSections.General, "Frame", "Sill Type")) = "Handicapped" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Paint" Then

            ResultString = "A-23"
            ResultantString &= ResultString

            AddHistoryLogEntryStandardValueRule(73986, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "A-23")
        End If

        ' The separator and the interior prefix are always appended. They are logged under 73987
        ' and 73988, while the rule still carries the last target that was set, 73986.
        If True Then

            ResultString = " / "
            ResultantString &= ResultString

            AddHistoryLogEntryStandardValueRule(73987, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, " / ")
            ResultString = "INT: "
            ResultantString &= ResultString

            AddHistoryLogEntryStandardValueRule(73988, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "INT: ")
        End If

        SourceRule.SetMainProperties(iADODestTableID:=73989, iADODestFieldID:=0, iRuleID:=976, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        ' The interior door color is appended for a steel slab. For fiberglass, the exterior must
        ' not be "Stained" and one of three things must hold: the texture is smooth, the sill is
        ' "Handicapped", or the texture is non-smooth, the sill is not "Handicapped" and interior
        ' painting is "Paint". This test reads the exterior painting answer, not the interior one,
        ' for the stain check.
        If CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Steel" OrElse
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Stained" OrElse
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV9_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV9_Frame_SillTypeAnswer, RuleSections.General, "Frame", "Sill Type")) = "Handicapped" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Stained" OrElse
        CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV9_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV9_Frame_SillTypeAnswer, RuleSections.General, "Frame", "Sill Type")) = "Handicapped" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV4_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Exterior Fiberglass Slab Painting")) = "Stained" AndAlso
        CSRuleVariableValue(SourceRule, New RuleVariable("QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" Then

            ResultString = GetOtherAssemblyInstructionValue(LRAParms, "Current Assembly", "Interior Door Color")
            ResultantString &= ResultString
            AddHistoryLogEntryVirtualFunctionRule(73989, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Door Color"})
        End If

        SourceRule.SetMainProperties(iADODestTableID:=73991, iADODestFieldID:=0, iRuleID:=976, iSubID:=0, iDestinationStore:=0, iCopyLocation:=0)

        If CSRuleVariableValue(SourceRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.General, "Unit Type", "Slab Material")) = "Fiberglass" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV8_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_UnitType_FiberglassDoorTextureAnswer, RuleSections.General, "Unit Type", "Fiberglass Door Texture")) = "Smooth" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV9_Frame_SillTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV9_Frame_SillTypeAnswer, RuleSections.General, "Frame", "Sill Type")) = "Handicapped" AndAlso
        Not CSRuleVariableValue(SourceRule, New RuleVariable("QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer", RuleVariableTypes.Answer, WindowInfo.QV10_ColorFinish_InteriorFiberglassSlabPaintingAnswer, RuleSections.General, "Color / Finish", "Interior Fiberglass Slab Painting")) = "Paint" Then

            ResultString = "A-23"
            ResultantString &= ResultString

            AddHistoryLogEntryStandardValueRule(73991, ResultantString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Calculate, BomHistoryTargets.Value, "A-23")
        End If

        ' Example: a steel slab on a non-wood frame gives "EXT: " + the exterior color + " / INT:
        ' " + the interior color, with no fiberglass blocks firing.
        Return ResultantString
    End Function

#End Region


End Class
