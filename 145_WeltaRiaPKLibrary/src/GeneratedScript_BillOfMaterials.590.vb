' Builds the bill-of-materials description for a welded PVC frame part. It starts from a fixed
' heading, then appends pieces in order: dimensions, depth, shape, facing, brickmould notes,
' color, capping, glass stop, extrusion number and template note. The choice of each piece depends
' on window shape, part ID and question answers. Every step follows one pattern: set rv, fold it
' into rc by replacing, concatenating or prepending, then log a history entry carrying the updated
' rc and a rule ID. Custom conditions are computed once and cached on winProps through paired
' CFNotSet_/CF_ fields, so later calls receiving the same winProps object reuse them.
Option Strict Off
Option Explicit On

Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Classes
Imports WeltaRia.Classes.Lookup
Imports WeltaRia.DataAccessLayer
Imports WeltaRia.Interface


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns the assembled description. The first step overwrites rc, so the value passed in
    ''' never reaches the result, and because rc is ByVal the caller's variable is left unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56152(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rv As String = String.Empty
        Dim sLookup As String
        sLookup = ""

        ' The heading is assigned rather than appended, discarding whatever rc held. A rectangular
        ' window then replaces it once more with the shorter heading in the next block, also
        ' logged as Replace.
        If True Then
            rv = "WELDED PVC FRAME (Thermoplast L4957 Extrusion):"
            rc = rv
            AddHistoryLogEntryStandardValueRule(88844, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.LocalValue, "WELDED PVC FRAME (Thermoplast L4957 Extrusion):")
        End If
        If winProps.iShape = WindowTypes.RECT Then
            rv = "WELDED PVC FRAME"
            rc = rv
            AddHistoryLogEntryStandardValueRule(60301, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Replace, BomHistoryTargets.LocalValue, "WELDED PVC FRAME")
        End If

        ' Width and height are joined by an inch mark and X with no space after the heading. If
        ' the dimension calls return 36 and 48, a rectangular window's text so far reads `WELDED
        ' PVC FRAME36" X 48`.
        If True Then
            rv = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(49215, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Dimension Value (Window)", "Frame Width")
            rv = """ X "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(49216, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, """ X ")
            rv = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(49217, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Dimension Value (Window)", "Frame Height")
        End If
        ' Only shaped windows whose short side is greater than zero get the short-side piece, e.g.
        ' `48" X SHORT SIDE: 20`. A zero or negative short side skips it.
        If winProps.iShape <> WindowTypes.RECT AndAlso winProps.DV14_FrameShortSideValue > 0 Then
            rv = """ X SHORT SIDE: "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58492, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, """ X SHORT SIDE: ")
            rv = GetWindowDimensionValue(oAttributes, "Frame Short Side")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(58491, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Dimension Value (Window)", "Frame Short Side")
        End If
        ' Every shaped window gets another inch mark and X here, closing the last dimension and
        ' leading into the depth value chosen by the next two blocks.
        If winProps.iShape <> WindowTypes.RECT Then
            rv = """ X "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(49218, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, """ X ")
        End If

        ' The two depth blocks test the same interior-material question with = and <>. Frame Depth
        ' from the current assembly is used for "PVC Capped Inside", and the fixed 4 9/16"
        ' extrusion text is used for other answers. SetMainProperties gives oRule the matching
        ' rule ID before each answer is read.
        oRule.SetMainProperties(49219, 83, 0, 0, 417, 0)
        If winProps.iShape <> WindowTypes.RECT AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside" Then
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Depth")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(49219, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Depth")
        End If
        oRule.SetMainProperties(58489, 83, 0, 0, 417, 0)
        If winProps.iShape <> WindowTypes.RECT AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) <> "PVC Capped Inside" Then
            rv = "4 9/16"" (EXTRUSION ONLY)"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58489, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "4 9/16"" (EXTRUSION ONLY)")
        End If
        ' Shaped windows close the depth with an inch mark and space, while rectangular ones get
        ' only a space. A shaped, uncapped window with a zero short side reaches `...36" X 48" X 4
        ' 9/16" (EXTRUSION ONLY)" ` at this point.
        If winProps.iShape <> WindowTypes.RECT Then
            rv = """ "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(49220, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, """ ")
        End If
        If winProps.iShape = WindowTypes.RECT Then
            rv = " "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(90042, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " ")
        End If

        ' The shape text is appended for every window. The numeric value of iShape, converted to a
        ' string, is the key passed to lookup table 358, and SetLookupProperties records the
        ' lookup on oRule first.
        oRule.SetMainProperties(57826, 83, 0, 0, 417, 0)
        If True Then
            oRule.SetLookupProperties(311, 358, "Window Shape")
            sLookup = CStr(winProps.iShape)
            rv = DataAccess.LookupAttribute(sLookup, String.Empty, String.Empty, "358")
            rc = rc & rv
            AddHistoryLogEntryLookupTableRule(57826, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue,
                                            "Window Shape")
        End If

        ' CFNotSet_IsWindowFacingVisible stays True until the custom condition has run once. After
        ' that the stored CF_ result is reused for this winProps object without calling
        ' CustomCondition again.
        If winProps.CFNotSet_IsWindowFacingVisible Then
            winProps.CF_IsWindowFacingVisible = CustomCondition("IsWindowFacingVisible", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsWindowFacingVisible = False
        End If
        ' When facing applies, two spaces, FACING and the value from the GetWindowFacing custom
        ' function are appended. The following single space is added in every case.
        If winProps.CF_IsWindowFacingVisible Then
            rv = "  FACING "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(80276, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "  FACING ")
            rv = CustomBOMValue("GetWindowFacing", New CustomBOMValueParam(oAttributes))
            rc = rc & rv
            AddHistoryLogEntryCustomFunctionRule(80274, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "GetWindowFacing")
        End If
        If True Then
            rv = " "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(80275, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " ")
        End If


        ' Part 594 is excluded, and the answer must equal "Special BM for Shapes" exactly. Each
        ' later piece of this note resets oRule to its own rule ID before being logged, ending
        ' with a closing inch mark after the rounded-up brickmould height.
        oRule.SetMainProperties(65611, 83, 0, 0, 417, 0)
        If PartID <> 594 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV17_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Special BM for Shapes" Then
            rv = "WITH BRICKMOULD, EXTEND LEGS "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(65611, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "WITH BRICKMOULD, EXTEND LEGS ")
            oRule.SetMainProperties(65614, 83, 0, 0, 417, 0)
            rv = "TO ACCOUNT FOR OVERALL FRAME HEIGHT OF "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(65614, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "TO ACCOUNT FOR OVERALL FRAME HEIGHT OF ")
            oRule.SetMainProperties(86128, 83, 0, 0, 417, 0)
            rv = CustomBOMValue("GetBrickmouldHeightTipToTipRoundedUp", New CustomBOMValueParam(oAttributes))
            rc = rc & rv
            AddHistoryLogEntryCustomFunctionRule(86128, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "GetBrickmouldHeightTipToTipRoundedUp")
            oRule.SetMainProperties(85321, 83, 0, 0, 417, 0)
            rv = """"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(85321, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, """")
        End If
        oRule.SetMainProperties(53856, 83, 0, 0, 417, 0)
        ' Each color check compares against a different answer text. Only those two answers
        ' produce a suffix, and any other frame color adds nothing.
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV19_ColorFinish_FrameOptionsColorAnswer, RuleSections.Frame, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            rv = " - Cream White (W137)"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(53856, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " - Cream White (W137)")
        End If
        oRule.SetMainProperties(53857, 83, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV19_ColorFinish_FrameOptionsColorAnswer, RuleSections.Frame, "Color / Finish", "Frame Options Color")) = "White (#141)" Then
            rv = " - Blue White (W141)"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(53857, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " - Blue White (W141)")
        End If

        oRule.SetMainProperties(58490, 83, 0, 0, 417, 0)
        ' The capping note needs a non-594 part, a shaped window and the same "PVC Capped Inside"
        ' answer that selected the assembly depth earlier.
        If PartID <> 594 AndAlso winProps.iShape <> WindowTypes.RECT AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, winProps.QV16_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside" Then
            rv = " - WITH INTERIOR CAPPING - "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58490, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " - WITH INTERIOR CAPPING - ")
        End If
        oRule.SetMainProperties(58497, 83, 0, 0, 417, 0)
        ' The empty or Nothing test comes first, so AndAlso stops before IndexOf is reached on a
        ' missing answer. The match is case-insensitive and may occur anywhere in the text. Any
        ' answer containing brickmould qualifies, but "Special BM for Shapes" does not.
        If PartID <> 594 AndAlso winProps.iShape <> WindowTypes.RECT AndAlso Not (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV17_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV17_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).IndexOf("Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            rv = " - WITH "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58497, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " - WITH ")
            oRule.SetMainProperties(58498, 83, 0, 0, 417, 0)
            ' This piece uses the answer's display name, not the stored answer text tested above.
            ' It is followed by the extended-verticals wording and the current assembly's
            ' Brickmould Height.
            rv = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Frame", "Brickmould or Nail Fin")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(58498, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Question Current Answer Display Name (Window)", "Frame", "Brickmould or Nail Fin")
            oRule.SetMainProperties(58500, 83, 0, 0, 417, 0)
            rv = " WITH EXTENDED VERTICALS TO: "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58500, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " WITH EXTENDED VERTICALS TO: ")
            oRule.SetMainProperties(58496, 83, 0, 0, 417, 0)
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Height")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(58496, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Other Assembly Instruction Value", "Current Assembly", "Brickmould Height")
        End If
        ' Every non-594 shaped window gets the glass stop note with the current assembly's Glass
        ' Thermo Thickness. The label is logged under 58508 and the thickness under 58494, with no
        ' SetMainProperties call in this block.
        If PartID <> 594 AndAlso winProps.iShape <> WindowTypes.RECT Then
            rv = " - WITH GLASS STOP: "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(58508, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " - WITH GLASS STOP: ")
            rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Thermo Thickness")
            rc = rc & rv
            AddHistoryLogEntryVirtualFunctionRule(58494, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Thermo Thickness")
        End If

        ' bCondition is narrowed step by step. It starts as PartID = 217, and each series test
        ' runs only while it is still True. So L4857 is appended only for part 217 when the main
        ' unit is in neither series 19 nor series 24.
        Dim bCondition As Boolean
        bCondition = PartID = 217
        If bCondition Then
            If winProps.CFNotSet_IsMainUnitSeriesID19 Then
                winProps.CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsMainUnitSeriesID19 = False
            End If
            bCondition = Not winProps.CF_IsMainUnitSeriesID19
        End If
        ' The series 24 condition shares its cache with the second chain below. Whichever chain
        ' evaluates it first stores the result for the other.
        If bCondition Then
            If winProps.CFNotSet_IsMainUnitSeriesID24 Then
                winProps.CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsMainUnitSeriesID24 = False
            End If
            bCondition = Not winProps.CF_IsMainUnitSeriesID24
        End If
        If bCondition Then
            rv = " Extrusion #L4857"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(90043, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " Extrusion #L4857")
        End If

        ' This second chain acts as an Or: part 217 with series 24, or else part 217 with series
        ' 19, yields L5807. Because it is the complement of the first chain on the same cached
        ' values, part 217 always gets exactly one extrusion number. Other parts get neither.
        bCondition = PartID = 217
        If bCondition Then
            If winProps.CFNotSet_IsMainUnitSeriesID24 Then
                winProps.CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsMainUnitSeriesID24 = False
            End If
            bCondition = winProps.CF_IsMainUnitSeriesID24
        End If
        ' Series 19 is tested only when the series 24 test failed or the part is not 217.
        ' Re-checking PartID keeps other parts from reaching the series lookup.
        If Not bCondition Then
            bCondition = PartID = 217
            If bCondition Then
                If winProps.CFNotSet_IsMainUnitSeriesID19 Then
                    winProps.CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsMainUnitSeriesID19 = False
                End If
                bCondition = winProps.CF_IsMainUnitSeriesID19
            End If
        End If
        If bCondition Then
            rv = " Extrusion #L5807"
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(90044, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " Extrusion #L5807")
        End If

        ' The template note is added only when the answer is exactly "Yes". Other answers,
        ' including an empty one, leave rc as it is.
        oRule.SetMainProperties(85349, 83, 0, 0, 417, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_TemplateRequiredAnswer", RuleVariableTypes.Question, winProps.QV20_UnitType_TemplateRequiredAnswer, RuleSections.Frame, "Unit Type", "Template Required")) = "Yes" Then
            rv = " AS PER TEMPLATE "
            rc = rc & rv
            AddHistoryLogEntryStandardValueRule(85349, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.LocalValue, " AS PER TEMPLATE ")
        End If
        ' For part 594 on a shaped window, the trim text goes in front of everything built so far
        ' and is logged as Prepend. Running last ensures it precedes all other pieces, e.g.
        ' `INTERIOR TRIM (865 PINE) FOR WELDED PVC FRAME (Thermoplast...`. Rectangular 594 parts
        ' keep the plain text.
        If PartID = 594 AndAlso winProps.iShape <> WindowTypes.RECT Then
            rv = "INTERIOR TRIM (865 PINE) FOR "
            rc = rv & rc
            AddHistoryLogEntryStandardValueRule(84010, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Prepend, BomHistoryTargets.LocalValue, "INTERIOR TRIM (865 PINE) FOR ")
        End If

        ' rc holds the accumulated description, whereas rv only holds the most recent piece.
        Return rc
    End Function
End Class
