' Computes the string value of instruction 45 for one window's bill of materials by running a
' fixed sequence of numbered rules against the window's answers. The main function builds one
' BOMRule and one WindowInfo_WNAIV45 for each call. For every rule it sets the rule's main
' properties and tests its condition. When the condition holds, the rule either replaces the
' running value rc, appends a suffix to it, or passes rc to a helper that returns it extended.
' Every value set or appended here is logged with a history entry that carries the same rule
' number. The helpers form a chain from Case45 through R61959 and R62157 to R80707, and custom
' conditions are cached in winProps flags so each is evaluated at most once per call.
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.Interface


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the value for instruction 45 of the given assembly. rc starts empty, and each rule
    ''' runs in order, so a later SetValue rule discards whatever earlier rules produced. For
    ''' example, with AssemblyID 15, exterior material "PVC" and a non-wood transom, rc becomes the
    ''' frame-material lookup, then may gain "-FX", then gains "-LT". A transom of "Welded PVC"
    ''' would instead end with exactly "WELDED PVC".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case45(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oRule As BOMRule
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWindowSet As AWindowset = Nothing

        ' The wrapping and grille are read from the window and attached to oRule, so rule
        ' evaluation sees the whole window context through that one object.
        oWrapping = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oWindowSet = oWindow.ParentWindowset

        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrille

        Dim v As String = String.Empty
        Dim sLookupValue As String = ""
        ' A fresh WindowInfo_WNAIV45 is built on each call, so its CFNotSet flags begin unset and
        ' cached custom results never carry over from another call. The same instance is passed
        ' down the helper chain, so the helpers share that cache.
        Dim winProps As WindowInfo_WNAIV45 = New WindowInfo_WNAIV45(oWindow)
        ' In the code shown, wsProps is only forwarded to the helpers and is not read in this
        ' function.
        Dim wsProps As WindowSetInfo_WNAIV45 = New WindowSetInfo_WNAIV45(oWindowSet)

        ' oAttributes wraps the source window and assembly and is the input to every
        ' CustomCondition check in this function and its helpers.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bCondition As Boolean


        '*** APPLIED DEFAULT LOOKUP ***
        oRule.SetMainProperties(5432, 0, 45, 0, 0, 0)
        ' The first lookup rule has no condition, so it always runs and gives rc its starting
        ' value.
        bCondition = True
        If bCondition Then
            oRule.SetLookupProperties(70, 90, "Frame Material Exterior ")
            ' The exterior frame material answer is resolved through the rule variable and then
            ' used as the key for attribute lookup 90. The "90" passed to LookupAttribute on the
            ' next line matches the second number given to SetLookupProperties.
            sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Section, "Frame", "Exterior Frame Material"))
            v = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "90")
            rc = v
            AddHistoryLogEntryLookupTableRule(5432, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Frame Material Exterior ")
        End If

        '*** APPLIED DEFAULT LOOKUP ***
        oRule.SetMainProperties(79832, 0, 45, 0, 0, 0)
        ' The interior material lookup applies only to swing doors. The HasOutswingMainWindow
        ' custom check sits inside this branch, so it is never evaluated for other product types.
        bCondition = (winProps.iPType = ProductTypes.SwingDoor)
        If bCondition Then
            ' The cache pattern runs the custom condition only while its NotSet flag is True,
            ' stores the result, and then clears the flag so later checks in the same call reuse
            ' the stored value.
            If winProps.CFNotSet_HasOutswingMainWindow Then
                winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasOutswingMainWindow = False
            End If
            bCondition = winProps.CF_HasOutswingMainWindow
        End If
        If bCondition Then
            ' When this rule fires it overwrites rc with the interior lookup (key 91), replacing
            ' the exterior value set above.
            oRule.SetLookupProperties(71, 91, "Frame Material Interior")
            sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV3_Frame_InteriorFrameMaterialAnswer, RuleSections.No_Section, "Frame", "Interior Frame Material"))
            v = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "91")
            rc = v
            AddHistoryLogEntryLookupTableRule(79832, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Frame Material Interior")
        End If

        ' The condition is true when sPType is empty or does not contain "sliding" in any letter
        ' case, and the exterior material is "PVC". Only then does the R61959 helper get the
        ' chance to extend rc.
        oRule.SetMainProperties(61959, 0, 0, 0, 0, 0)
        bCondition = Not (Not (String.IsNullOrEmpty(winProps.sPType)) AndAlso winProps.sPType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
        If bCondition Then
            ' rc goes in by value and the extended string comes back, so the assignment is what
            ' keeps the helper's changes.
            rc = GetWindowInstructionValue_Case45_R61959(AssemblyID, InstructionID, rc, oRule, winProps, wsProps, oAttributes)
        End If

        oRule.SetMainProperties(55421, 0, 45, 0, 0, 0)
        ' Rule 55421 appends "-FX" if any one of several alternatives holds. Each later
        ' alternative is tried only inside "If Not bCondition", so evaluation stops at the first
        ' one that matches. This first alternative needs assembly 15, a mulling method other than
        ' "Box to Box - Modular", PVC exterior, and the A11I519Cfd custom check.
        bCondition = (AssemblyID = 15) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
        bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
        If bCondition Then
            If winProps.CFNotSet_A11I519Cfd Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            bCondition = winProps.CF_A11I519Cfd
        End If
        If Not bCondition Then
            ' For assembly 16 there are four parallel alternatives. Each pairs a C1–C4 custom
            ' check with a matching Cfd check: C1 with 519, C2 with 520, C3 with 521, and C4 with
            ' 522. The 519 result may already be cached from the assembly 15 branch above.
            bCondition = (AssemblyID = 16) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
            If bCondition Then
                If winProps.CFNotSet_A11I517C1 Then
                    winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C1 = False
                End If
                bCondition = winProps.CF_A11I517C1
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I519Cfd Then
                    winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I519Cfd = False
                End If
                bCondition = winProps.CF_A11I519Cfd
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 16) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
            If bCondition Then
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                bCondition = winProps.CF_A11I517C2
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I520Cfd Then
                    winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cfd = False
                End If
                bCondition = winProps.CF_A11I520Cfd
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 16) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
            If bCondition Then
                If winProps.CFNotSet_A11I517C3 Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C3 = False
                End If
                bCondition = winProps.CF_A11I517C3
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I521Cfd Then
                    winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cfd = False
                End If
                bCondition = winProps.CF_A11I521Cfd
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 16) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
            If bCondition Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bCondition = winProps.CF_A11I517C4
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I522Cfd Then
                    winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfd = False
                End If
                bCondition = winProps.CF_A11I522Cfd
            End If
        End If
        If Not bCondition Then
            ' This alternative covers a swing door whose transom frame is "Wood" while the
            ' exterior is "PVC". It uses no custom check.
            bCondition = (winProps.iPType = ProductTypes.SwingDoor)
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV14_Frame_TransomFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Transom Frame Material")) = "Wood"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
        End If
        If Not bCondition Then
            ' IndexOf ignores case here, so "Sliding" behaves the same as the lowercase test at
            ' rule 61959. This alternative needs a non-sliding product, magnetic weatherstrip, PVC
            ' exterior, and the ICAP263 custom check to be false.
            bCondition = Not (Not (String.IsNullOrEmpty(winProps.sPType)) AndAlso winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_WeatherstripAnswer", RuleVariableTypes.LookupTableType, winProps.QV4_Frame_WeatherstripAnswer, RuleSections.No_Framework, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
            If bCondition Then
                If winProps.CFNotSet_ICAP263 Then
                    winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_ICAP263 = False
                End If
                bCondition = Not (winProps.CF_ICAP263)
            End If
        End If
        If Not bCondition Then
            ' For modular box-to-box entry systems on assembly 15, the direct-set sidelite answer
            ' must be something other than "Unanswered", "PVC Direct Set" or "Steel Sidelite".
            bCondition = (AssemblyID = 15)
            bCondition = bCondition AndAlso (winProps.iPType = ProductTypes.EntrySystem)
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
        End If
        If Not bCondition Then
            ' This is the assembly 16 form of the previous alternative. It uses the same three
            ' sidelite exclusions in a different order, which does not change the result because
            ' all the terms are joined with AndAlso.
            bCondition = (AssemblyID = 16)
            bCondition = bCondition AndAlso (winProps.iPType = ProductTypes.EntrySystem)
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupTableType, winProps.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.No_Framework, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupTableType, winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.No_Framework, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered"
            bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) = "PVC"
        End If
        ' Every alternative leads to the same append, so "-FX" is added at most once. The log
        ' entry records the whole new rc under AppendValue.
        If bCondition Then
            v = "-FX"
            rc = rc & v
            AddHistoryLogEntryStandardValueRule(55421, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "-FX")
        End If

        oRule.SetMainProperties(26897, 15, 45, 0, 0, 0)
        ' "-LT" and "-RT" depend on the assembly number, 15 or 16, and never both apply in one
        ' call. Any exterior material other than "Wood" qualifies, including an empty or
        ' unanswered value.
        bCondition = (AssemblyID = 15) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) <> "Wood"
        If bCondition Then
            v = "-LT"
            rc = rc & v
            AddHistoryLogEntryStandardValueRule(26897, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "-LT")
        End If

        oRule.SetMainProperties(26898, 16, 45, 0, 0, 0)
        bCondition = (AssemblyID = 16) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Exterior Frame Material")) <> "Wood"
        If bCondition Then
            v = "-RT"
            rc = rc & v
            AddHistoryLogEntryStandardValueRule(26898, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "-RT")
        End If

        oRule.SetMainProperties(49764, 0, 45, 0, 0, 0)
        ' This is the last rule, and it uses SetValue rather than append. When the transom is
        ' "Welded PVC", every lookup result and suffix built above is discarded and the method
        ' returns exactly "WELDED PVC".
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.LookupTableType, winProps.QV14_Frame_TransomFrameMaterialAnswer, RuleSections.No_Framework, "Frame", "Transom Frame Material")) = "Welded PVC"
        If bCondition Then
            v = "WELDED PVC"
            rc = v
            AddHistoryLogEntryStandardValueRule(49764, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "WELDED PVC")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Handles the PVC, non-sliding branch of rule 61959. It may pass rc on to the
    ''' assembly-specific helper and may then append "-2P". rc arrives by value, so the caller
    ''' receives the changes only through the return value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case45_R61959(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV45, ByVal wsProps As WindowSetInfo_WNAIV45, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim v As String = String.Empty
        ' oRule is shared with the caller. Setting it to rule 62157 here means the caller's next
        ' rule must set its own main properties again, which Case45 does before rule 55421.
        oRule.SetMainProperties(62157, 0, 0, 0, 0, 0)

        Dim bCondition As Boolean

        ' The branch is taken for double-action compression weatherstrip with "No Door Stopper"
        ' moulding, or for magnetic weatherstrip with any moulding.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_WeatherstripAnswer", RuleVariableTypes.LookupTableType, winProps.QV4_Frame_WeatherstripAnswer, RuleSections.No_Framework, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip")
        bCondition = bCondition AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.LookupTableType, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.No_Framework, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_WeatherstripAnswer", RuleVariableTypes.LookupTableType, winProps.QV4_Frame_WeatherstripAnswer, RuleSections.No_Framework, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case45_R62157(AssemblyID, InstructionID, rc, oRule, winProps, wsProps, oAttributes)
        End If

        '*** APPLIED ADD INSTRUCTION ***
        oRule.SetMainProperties(62193, 0, 45, 0, 0, 0)
        ' This condition complements the one above for double-action weatherstrip. With "No Door
        ' Stopper" the R62157 path applies; with any other moulding "-2P" is appended instead. So
        ' for that weatherstrip, rule 62193 appends "-2P" only when the R62157 path was not taken.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_WeatherstripAnswer", RuleVariableTypes.LookupTableType, winProps.QV4_Frame_WeatherstripAnswer, RuleSections.No_Framework, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip")
        If bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.LookupTableType, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.No_Framework, "Frame", "PVC Multipurpose moulding")) <> "No Door Stopper")
        End If
        If bCondition Then
            v = "-2P"
            rc = rc & v
            AddHistoryLogEntryStandardValueRule(62193, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "-2P")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Passes rc on to the R80707 helper only for assemblies 13, 15 and 16. For any other assembly
    ''' number, rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case45_R62157(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV45, ByVal wsProps As WindowSetInfo_WNAIV45, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        '*** APPLIED CALL CLASS MODULE INSTRUCTION ***
        Dim bCondition As Boolean = (AssemblyID = 13) OrElse (AssemblyID = 15) OrElse (AssemblyID = 16)
        If bCondition Then
            ' The helper's result replaces rc, so anything it appends or sets reaches the caller
            ' through the return value.
            rc = GetWindowInstructionValue_Case45_R80707(AssemblyID, InstructionID, rc, oRule, winProps, wsProps, oAttributes)
        End If

        Return rc

    End Function

End Class
