' Decides, for one assembly instruction at a time, whether it stays in the bill of materials,
' based on the answers and product data of the window being built. Every function follows the same
' pattern. It wraps the source window in a window-info object, starts with a result of True
' (kept), and then applies its rules top to bottom. Each rule that fires overwrites the result and
' logs a history entry under its own rule number, so the last rule that fires decides the outcome.
' The long rule set also caches the outcome of each named custom condition on the wrapper, so each
' condition is evaluated at most once per call.
Imports TorraDor.Data
Imports TorraDor.Data.BaseCodeConstant
Imports TorraDor.Framework
Imports TorraDor.Parsing
Imports VelneNia.DataCollection
Imports VelneNia.DataCollection.DCInterfaces

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    
#Region "BOM Filtering Functions"
    
    ''' <summary>
    ''' Returns False to filter the instruction, True to keep it. The rules run in a fixed order, so
    ''' later ones override earlier ones. Hardware-type exclusions come first, then a per-assembly
    ''' custom-condition exclusion, then a re-inclusion that can undo both, then a "Bored Active
    ''' Only" exclusion, and finally a product-type exclusion that always has the last word.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case215(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        ' Left unassigned here on purpose; every block below sets it before testing it.
        Dim Condition As Boolean
        ' A new wrapper is built on each call, so the cached custom-condition values below last
        ' only for this one evaluation.
        Dim WNAIE215 As New WindowInfo_WNAIE215(CurrentWindow)

        ' These five rules compare the hardware-type answer as exact text, and any one match
        ' filters the instruction. Only one can match, because the answer has a single value. The
        ' rules are kept separate so that each exclusion logs its own rule number.
        If WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Unanswered" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57791, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If WNAIE215.QV2_Hardware_HardwareTypeAnswer = "No Lock Bore" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57376, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57377, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57378, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If WNAIE215.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57379, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

        ' The block from here through 57380 is True only when AssemblyID is 17, 30, 31 or 32 and
        ' the custom condition "AcI621Cac" is False. For example, with AssemblyID 30 and the
        ' condition False, the check for 17 fails and the check for 30 succeeds, so Condition ends
        ' True and the instruction is filtered. With the condition True, Condition stays False for
        ' every ID and nothing is logged.
        Condition = AssemblyID = 17
        If Condition Then
            ' Lazy evaluation: CustomCondition runs only while the not-set flag is still raised.
            ' Clearing the flag afterwards makes every later block in this call reuse the stored
            ' value. Anyone adding a new custom check must keep this pair of assignments together.
            If WNAIE215.CFNotSet_AcI621Cac Then
                WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE215.CFNotSet_AcI621Cac = False
            End If
            Condition = Not WNAIE215.CF_AcI621Cac
        End If
        ' Each "If Not Condition" step only tries the next assembly ID when the previous ones did
        ' not match. Because AssemblyID has one value, at most one branch can make Condition True,
        ' so the chain acts as an OR over the four IDs.
        If Not Condition Then
            Condition = AssemblyID = 30
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 31
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 32
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        ' Logged as Filtered together with the False result. The history entry always mirrors the
        ' value just assigned.
        If Condition Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57380, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

        ' Each assembly ID is paired with its own custom condition: 17 with "A11I670C1", 30 with
        ' "A11I670C2", 31 with "A11I670C3" and 32 with "A11I670C4". Each must be True while
        ' "AcI621Cac" is False. The four condition names are different, so each keeps its own
        ' cache flag.
        Condition = AssemblyID = 17
        If Condition Then
            If WNAIE215.CFNotSet_A11I670C1 Then
                WNAIE215.CF_A11I670C1 = CustomCondition("A11I670C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE215.CFNotSet_A11I670C1 = False
            End If
            Condition = WNAIE215.CF_A11I670C1
        End If
        ' Reached with Condition False when AssemblyID is not 17 or the paired condition failed.
        ' The test then skips the shared "AcI621Cac" lookup entirely.
        If Condition Then
            If WNAIE215.CFNotSet_AcI621Cac Then
                WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE215.CFNotSet_AcI621Cac = False
            End If
            Condition = Not WNAIE215.CF_AcI621Cac
        End If
        ' If the 17 branch left Condition True, this and the later branches are skipped. If the 17
        ' branch set it False, the next ID is tried from scratch.
        If Not Condition Then
            Condition = AssemblyID = 30
            If Condition Then
                If WNAIE215.CFNotSet_A11I670C2 Then
                    WNAIE215.CF_A11I670C2 = CustomCondition("A11I670C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_A11I670C2 = False
                End If
                Condition = WNAIE215.CF_A11I670C2
            End If
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 31
            If Condition Then
                If WNAIE215.CFNotSet_A11I670C3 Then
                    WNAIE215.CF_A11I670C3 = CustomCondition("A11I670C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_A11I670C3 = False
                End If
                Condition = WNAIE215.CF_A11I670C3
            End If
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 32
            If Condition Then
                If WNAIE215.CFNotSet_A11I670C4 Then
                    WNAIE215.CF_A11I670C4 = CustomCondition("A11I670C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_A11I670C4 = False
                End If
                Condition = WNAIE215.CF_A11I670C4
            End If
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        ' Re-includes the instruction and can undo any earlier exclusion. For example, with
        ' AssemblyID 17, "AcI621Cac" False and "A11I670C1" True, rule 57380 first sets False, then
        ' this sets True. A "No Lock Bore" exclusion from above is overturned the same way. Both
        ' rules are logged.
        If Condition Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(57381, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

        ' Works like the 57380 block, but the hardware-type answer must also be exactly "Bored
        ' Active Only". Because it runs after 57381, it can filter an instruction that the
        ' re-inclusion just kept.
        Condition = AssemblyID = 17 AndAlso WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
        If Condition Then
            If WNAIE215.CFNotSet_AcI621Cac Then
                WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE215.CFNotSet_AcI621Cac = False
            End If
            Condition = Not WNAIE215.CF_AcI621Cac
        End If
        If Not Condition Then
            Condition = AssemblyID = 30 AndAlso WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 31 AndAlso WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Not Condition Then
            Condition = AssemblyID = 32 AndAlso WNAIE215.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If Condition Then
                If WNAIE215.CFNotSet_AcI621Cac Then
                    WNAIE215.CF_AcI621Cac = CustomCondition("AcI621Cac", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE215.CFNotSet_AcI621Cac = False
                End If
                Condition = Not WNAIE215.CF_AcI621Cac
            End If
        End If
        If Condition Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57382, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        ' Checked last and without any custom condition, so a RAM11 product type filters the
        ' instruction whatever the earlier rules decided.
        If WNAIE215.iPType = ProductTypes.RAM11 Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(57801, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Keeps the instruction only for series 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1085(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE1085 As New WindowInfo_WNAIE1085(CurrentWindow)
        
        ' Any other series ID filters the instruction, including a zero or default value.
        If WNAIE1085.iSeriesID <> 18 Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(84214, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
    
'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Filters the instruction when no mail slot was chosen. Any other answer keeps it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case246(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE246 As New WindowInfo_WNAIE246(CurrentWindow)
        
        ' Exact text match: only an answer of exactly "None" filters. Any other text, including an
        ' empty answer, leaves the result True.
        If WNAIE246.QV2_Hardware_MailSlotAnswer = "None" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(8259, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Same mail-slot rule as the function above, logged under its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case247(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE247 As New WindowInfo_WNAIE247(CurrentWindow)
        
        If WNAIE247.QV2_Hardware_MailSlotAnswer = "None" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(8260, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Same mail-slot rule again, bound to its own window-info type and rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case245(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE245 As New WindowInfo_WNAIE245(CurrentWindow)
        
        If WNAIE245.QV2_Hardware_MailSlotAnswer = "None" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(8261, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Excluded by default and kept only when the assembly matches the panel chosen for the mail
    ''' slot.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case214(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE214 As New WindowInfo_WNAIE214(CurrentWindow)
        
        ' Unconditional, so the starting result is effectively False and rule 8174 is always
        ' logged. The panel checks below are the only way back to True.
        If True Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(8174, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        ' Pairs each assembly ID with one panel: 17 with "Panel 1", 30 with "Panel 2", 31 with
        ' "Panel 3" and 32 with "Panel 4". For example, AssemblyID 30 with "Panel 2" logs 8174 and
        ' then 8172 and returns True. AssemblyID 30 with "Panel 1" logs only 8174 and returns
        ' False.
        If AssemblyID = 17 AndAlso WNAIE214.QV2_Hardware_MailSlotPanelNumberAnswer = "Panel 1" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(8171, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If AssemblyID = 30 AndAlso WNAIE214.QV2_Hardware_MailSlotPanelNumberAnswer = "Panel 2" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(8172, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If AssemblyID = 31 AndAlso WNAIE214.QV2_Hardware_MailSlotPanelNumberAnswer = "Panel 3" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(8173, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If AssemblyID = 32 AndAlso WNAIE214.QV2_Hardware_MailSlotPanelNumberAnswer = "Panel 4" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(8175, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Keeps the instruction only for the mail-slot answers listed below and filters every other
    ''' answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case579(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE579 As New WindowInfo_WNAIE579(CurrentWindow)
        
        ' The five inequalities joined with AndAlso are True only when the answer matches none of
        ' the listed values. An answer outside the list, or spelled differently, therefore filters
        ' the instruction.
        If WNAIE579.QV2_Hardware_MailSlotAnswer <> "Standard Prep for Dr Hahn Slot" AndAlso WNAIE579.QV2_Hardware_MailSlotAnswer <> "Installed Dr Hahn Mailbox" AndAlso WNAIE579.QV2_Hardware_MailSlotAnswer <> "Standard Prep for Weiser Slot" AndAlso WNAIE579.QV2_Hardware_MailSlotAnswer <> "Standard Prep for Draft Dodger Slot" AndAlso WNAIE579.QV2_Hardware_MailSlotAnswer <> "Custom Prep" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(47143, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Excluded by default and kept only for one combination of mulling and sidelite answers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case542(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE542 As New WindowInfo_WNAIE542(CurrentWindow)
        
        ' Always fires, so rule 55439 is logged on every call before the re-inclusion is tested.
        If True Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(55439, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        ' Both answers must match at once. Box-to-box modular mulling without an assembled
        ' sidelite stays filtered.
        If WNAIE542.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso WNAIE542.QV3_UnitType_AssembledSideliteAnswer = "Assembled Sidelite" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(44603, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Keeps the instruction only when the hardware type is one of the three multipoint values.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1003(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE1003 As New WindowInfo_WNAIE1003(CurrentWindow)
        
        ' The instruction is filtered when the answer equals none of the three. The order of the
        ' AndAlso terms does not change the result.
        If WNAIE1003.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso WNAIE1003.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso WNAIE1003.QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(76255, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Same three-value multipoint test as above, listed in a different order, with its own rule
    ''' number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case618(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE618 As New WindowInfo_WNAIE618(CurrentWindow)
        
        If WNAIE618.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso WNAIE618.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso WNAIE618.QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(62123, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Same multipoint keep-list again, logged under rule 47139.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case217(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE217 As New WindowInfo_WNAIE217(CurrentWindow)
        
        If WNAIE217.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso WNAIE217.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso WNAIE217.QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(47139, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Excluded by default and kept only when keys are alike.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case218(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE218 As New WindowInfo_WNAIE218(CurrentWindow)
        
        ' Unconditional default exclusion. Only an exact "Keyed Alike" answer below restores True.
        If True Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(7193, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        If WNAIE218.QV2_Hardware_KeyedAlikeAnswer = "Keyed Alike" Then
            RuleResults = True
            AddHistoryLogEntryFilterRule(7194, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.NotFiltered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If

'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
    ''' <summary>
    ''' Same multipoint keep-list as the functions above, with "Pull Bar" added as a fourth allowed
    ''' hardware type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case699(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim RuleResults As Boolean = True
        'Begin Custom BOM Rule Code.

        Dim CurrentWindow As AWindow = SourceWindow
        Dim WNAIE699 As New WindowInfo_WNAIE699(CurrentWindow)
        
        ' Four inequalities joined with AndAlso. For example, "Pull Bar" makes the last term
        ' False, so the instruction is kept. "No Lock Bore" satisfies all four, so it is filtered.
        If WNAIE699.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso WNAIE699.QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso WNAIE699.QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" AndAlso WNAIE699.QV2_Hardware_HardwareTypeAnswer <> "Pull Bar" Then
            RuleResults = False
            AddHistoryLogEntryFilterRule(62124, CStr(RuleResults), AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.BOMItemList)
        End If
        
'End Custom BOM Rule Code.
        Return RuleResults
    End Function
    
#End Region
    
End Class
