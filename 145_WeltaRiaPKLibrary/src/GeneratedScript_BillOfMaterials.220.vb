' Works out one value for one assembly instruction on a window by running three rule blocks in a
' fixed order against the window's panel answers. A single BOMRule, built from the window, its
' parent wrapping and its grille app, is shared by all three blocks. Each block re-points that
' BOMRule with SetMainProperties before testing its condition, so the order of the blocks matters.
' Each block checks the product type, then compares an executive-panel answer code against a list
' of codes. When its condition holds, the block overwrites the running result, so a later matching
' block replaces an earlier block's value. The last value assigned is returned, or an empty string
' when no block matched.
Imports ZALDETIA.Components.RuleEngine
Imports ZALDETIA.DataModel.Membership
Imports ZALDETIA.DataModel.Membership.Implementation
Imports ZALDETIA.Services
Imports ZALDETIA.ProductStructure.Interface

#Region "Generated Script Methods"

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue_Case173"

    ''' <summary>
    ''' Takes the window and the assembly and instruction numbers, and returns the last value any
    ''' block assigned. AssemblyID and InstructionID only feed the lookup attributes, the history
    ''' log entries and the rule-58573 helper. Traced for a non-fixed product whose door panel
    ''' answer is NP10: block 5590 fires and sets "5.125"; block 58573 is skipped because NP10 is on
    ''' its exclusion list; block 58574 needs NP7. So "5.125" is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case173(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Running result, carried from block to block. It starts empty, so a window that matches
        ' no block returns an empty string rather than Nothing. Its current value is also handed
        ' to the rule-58573 helper.
        Dim sAssemblySection As String = String.Empty
        ' Alias of SourceWindow, so both names refer to the same window object. oWindow feeds the
        ' rule and the window info; SourceWindow feeds the lookup attributes.
        Dim oWindow As WeltaRia.AWindow = SourceWindow

        ' Both of these start as Nothing and are read straight from the window in the region
        ' below. Their only use is to seed the shared BOMRule.
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing


#Region "Full Depth Wrapping / Grille App"

        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

#End Region
        ' The one rule context used by all three blocks, built once from the window, wrapping and
        ' grille app. Its main properties are reset at the start of each block. A block added
        ' later must call SetMainProperties first, or its CSRuleVariableValue calls would run with
        ' the previous block's main properties still set.
        Dim oBOMRuleBase As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oVSAWrapping, .GrilleApp = oGrilleApp}

        ' Holds the literal that a value-setting block assigns before it is copied into the
        ' running result. Only blocks 5590 and 58574 write it; block 58573 takes its value from
        ' the helper instead.
        Dim sDesc As String = String.Empty

        ' Window info for window number 173. It supplies iPType and the two answer properties, for
        ' the door panel and for the sidelite panel, that every block condition below reads.
        Dim iWindowInfo_WNAIV173 As New WindowInfo_WNAIV173(oWindow)

        ' Built from the original window and the assembly number. It is used only by the
        ' rule-58573 helper, but it is created before any block runs, whether or not that block's
        ' condition holds.
        Dim oBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#Region "Generated BOM Calculation"
#Region "Priority #1 Start - Window Number 173 [WNAIV] - This Window Number Is Modified By These Variables : [*None*]  - And Has These Instructions Attached To It : [Pull, Push, Chain, Cord, Handle/Auger, Didn't Select A Panel] - [CF_INDEPTH]"
        ' Rule 5590 block. The first argument is the same number logged by
        ' AddHistoryLogEntryStandardValueRule when the block fires. The third argument is window
        ' number 173, as in the region heading.
        oBOMRuleBase.SetMainProperties(5590, 0, 173, 0, 0, 0)

        ' The two alternatives are split on iPType, so only one side can be true for a given
        ' window. A non-fixed product passes when its door panel executive answer is none of NP1
        ' to NP7 or the -1 forms of NP1 to NP6, which is 13 codes. A fixed window passes when its
        ' sidelite executive answer is none of NS1 to NS4 or those same 13 codes. An answer that
        ' is empty or unlisted passes. Each comparison builds a fresh RuleVariable and calls
        ' CSRuleVariableValue again, and AndAlso stops at the first code that matches.
        If (iWindowInfo_WNAIV173.iPType <> ProductTypes.FixedWindow _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP1-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP2" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP2-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP3" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP3-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP4" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP4-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP5-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP5" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP6" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP6-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP7") _
                OrElse (iWindowInfo_WNAIV173.iPType = ProductTypes.FixedWindow _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS2" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS3" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS4" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP1-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP2" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP2-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP3" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP3-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP4" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP4-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP5-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP5" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP6" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP6-1" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP7") Then

            ' Fixed value for rule 5590. Block 58573 or block 58574 can still replace it further
            ' down.
            sDesc = "5.125"
            sAssemblySection = sDesc
            ' Logs the applied value against rule 5590 with the Add action and the Product target.
            ' The value goes in twice: once as the assembly section and once as the final literal
            ' argument.
            AddHistoryLogEntryStandardValueRule(5590, sAssemblySection, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Product, "5.125")
        End If
#End Region

        'programmatic equivalent to windows instruction 117 - Pull, 
#Region "Priority #1 Start - Window Number 0 [CW] - This Window Number Is Modifled By These Variables : [CF_INDEPTH] [N]"
        ' Rule 58573 is set up with window number 0 rather than 173, matching its region heading.
        ' The comment above ties it to window instruction 117.
        oBOMRuleBase.SetMainProperties(58573, 0, 0, 0, 0, 0)

        ' Same shape as block 5590 but with a different exclusion list. Non-fixed products pass
        ' unless the door answer is NP7 to NP20, NP81, NP82 or NP12-1. Fixed windows pass unless
        ' the sidelite answer is NS4 to NS9, NS89 or one of those same NP codes. The lists differ,
        ' so one answer can pass both blocks. A non-fixed NP3 passes block 5590 and then passes
        ' here, so the helper runs after "5.125" is already set. A fixed NS5 passes block 5590 but
        ' is rejected here and keeps "5.125".
        If (iWindowInfo_WNAIV173.iPType <> ProductTypes.FixedWindow _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP7" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP8" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP9" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP10" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP11" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP12" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP13" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP14" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP15" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP16" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP17" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP18" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP19" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP20" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP82" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP81" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) <> "NP12-1") _
                OrElse (iWindowInfo_WNAIV173.iPType = ProductTypes.FixedWindow _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS4" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS5" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS6" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS7" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS8" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS9" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS89" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP7" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP8" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP9" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP10" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP11" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP12" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP13" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP14" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP15" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP16" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP17" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP18" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP19" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP20" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP82" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP81" _
                AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP12-1") Then
            ' Delegates to the rule-specific helper. It passes the current running value, which
            ' may already be "5.125", together with the shared rule, the window info and the
            ' lookup attributes. Whatever the helper returns becomes the running value, and only
            ' block 58574 can still replace it.
            sAssemblySection = GetWindowInstructionValue_Case173_R58573(AssemblyID, InstructionID, sAssemblySection, oBOMRuleBase, iWindowInfo_WNAIV173, oBOMLookupRoutineAttributes)
        End If
#End Region

        'programmatic equivalent to windows instruction 401 - Customer Handle, 
#Region "Priority #1 Start - Window Number 173 [WNAIV] - This Window Number Is Modified By These Variables : [*None*]  - And Has These Instructions Attached To It : [Customer Handle] - [CF_INDEPTH]"
        ' Rule 58574 is set up with window number 173. The comment above ties it to window
        ' instruction 401.
        oBOMRuleBase.SetMainProperties(58574, 0, 173, 0, 0, 0)

        ' There are three alternatives: a fixed window whose sidelite answer is NS4, a fixed
        ' window whose sidelite answer is NP7, or a non-fixed product whose door answer is NP7.
        ' Both earlier blocks reject exactly these answers, so for them this is the only block
        ' that assigns a value. Traced for a non-fixed NP7: blocks 5590 and 58573 both skip, this
        ' block fires, and "19.875" is returned. This block comes last, so when it fires its value
        ' is final.
        If (iWindowInfo_WNAIV173.iPType = ProductTypes.FixedWindow AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) = "NS4") _
                OrElse (iWindowInfo_WNAIV173.iPType = ProductTypes.FixedWindow AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Executive Panel")) = "NP7") _
                OrElse (iWindowInfo_WNAIV173.iPType <> ProductTypes.FixedWindow AndAlso CSRuleVariableValue(oBOMRuleBase, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.AnswerCode, iWindowInfo_WNAIV173.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.DoorPanel, "Door Panel", "Executive Panel")) = "NP7") Then

            ' Fixed value for rule 58574. Nothing after this point replaces it.
            sDesc = "19.875"
            sAssemblySection = sDesc
            ' Logged in the same form as rule 5590's entry, but under rule id 58574 with its own
            ' literal.
            AddHistoryLogEntryStandardValueRule(58574, sAssemblySection, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Product, "19.875")
        End If
#End Region
#End Region

        ' The running value at this point is one of three things. It is String.Empty if no block
        ' matched. It is the helper's result if block 58573 was the last block to fire. Otherwise
        ' it is the literal of the last value-setting block that fired.
        Return sAssemblySection

    End Function
#End Region

End Class
#End Region
