' Computes bill-of-materials instruction values for a window by running numbered rules in
' sequence. Each rule tests question answers read through CSRuleVariableValue and, when it holds,
' overwrites the returned string and writes a history log entry. Each entry method builds one
' BOMRule that carries the window, its parent wrapping and its grille application, plus a per-case
' WindowInfo object and lookup attributes. It reuses these across all its rules, calling
' SetMainProperties before each condition. Because the rules run in order and each match replaces
' rc, the last matching rule decides the result. The 668 case starts from a panel height plus 2,
' may reset it to 0, and then passes the value through helpers that pick fixed heights by assembly
' group and moulding style.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' 62233 (QGO Revision 0)
    ''' GRP-CP-EX-716
    ''' OR:( (V:QV2_DoorPanel_SteelSlabStyleAnswer,WI) == 'Dynastie Moulding Pattern' AND (V:QV3_DoorPanel_ExecutivePanelAnswer,WI) == 'Custom Pattern' )
    ''' GET:(V:QV4_DoorPanel_CustomExecutivePanelAnswer,WI)
    ''' FINDEPROW:Door Panel:Custom Executive Panel:Unanswered
    ''' 
    ''' 62234 (QGO Revision 0)
    ''' GRP-CP-EX-716
    ''' OR:( (V:QV5_SidelitePanel_SteelSideliteStyleAnswer,WI) == 'Dynastie Moulding Pattern' AND (V:QV6_SidelitePanel_SideliteExecutivePanelAnswer,WI) == 'Custom Pattern' )
    ''' GET:(V:QV2_SidelitePanel_SideliteCustomExecutivePanelAnswer,WI)
    ''' FINDEPROW:Sidelite Panel:Sidelite Custom Executive Panel:Unanswered
    ''' </summary>
    Private Function GetWindowInstructionValue_Case716(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        ' rc stays empty when neither rule below matches, so the caller gets String.Empty in that
        ' case.
        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As WeltaRia.AGrilleApp = Nothing
        ' The wrapping and grille are read from the window once and attached to oCurrentRule, so
        ' every condition evaluated below receives the same window context.
        oWrap = oWin.ParentWrapping
        oGrille = oWin.Grilleapp
        Dim oCurrentRule As New BOMRule
        oCurrentRule.Window = oWin
        oCurrentRule.Wrapping = oWrap
        oCurrentRule.GrilleApp = oGrille
        ' oWinProps supplies the QV2, QV3, QV5 and QV6 answer fields that are passed into each
        ' RuleVariable below.
        Dim oWinProps As New WindowInfo_WNAIV716(oWin)
        Dim myAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim rowText As String = String.Empty

        Dim switchValue As Boolean = False
        ' Stamping rule 62233 on the shared rule object before its condition means both
        ' CSRuleVariableValue calls below receive that rule number; the same object is stamped
        ' again for 62234 further down.
        oCurrentRule.SetMainProperties(62233, 0, 716, 0, 0, 0)
        ' AndAlso short-circuits, so the executive panel answer is read only when the slab style
        ' is 'Dynastie Moulding Pattern', and the condition holds only if that answer is also
        ' 'Custom Pattern'.
        switchValue = CSRuleVariableValue(oCurrentRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.undefined, "Door Panel", "Steel Slab Style")) = "Dynastie Moulding Pattern" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV3_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.SingleResult, oWinProps.QV3_DoorPanel_ExecutivePanelAnswer, RuleSections.undefined, "Door Panel", "Executive Panel")) = "Custom Pattern"
        If switchValue Then
            ' The result is the current string answer of the 'Custom Executive Panel' question on
            ' the 'Door Panel' page, copied into rc as it is.
            rowText = GetWindowQuestionCurrentStringValue(myAttributes, "Door Panel", "Custom Executive Panel")
            rc = rowText
            ' The entry records rule 62233 with the value just obtained and the page and question
            ' it came from.
            AddHistoryLogEntryVirtualFunctionRule(62233, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Question String Value (Window)", New String() {"Door Panel", "Custom Executive Panel"})
        End If
        ' Rule 62234 is evaluated whatever the first rule's outcome. If both match, the sidelite
        ' answer overwrites the door answer; for example, door and sidelite both set to Dynastie
        ' Moulding Pattern with Custom Pattern return the sidelite's custom panel value.
        oCurrentRule.SetMainProperties(62234, 0, 716, 0, 0, 0)
        switchValue = CSRuleVariableValue(oCurrentRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Steel Sidelite Style")) = "Dynastie Moulding Pattern" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.SingleResult, oWinProps.QV6_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern"
        If switchValue Then
            rowText = GetWindowQuestionCurrentStringValue(myAttributes, "Sidelite Panel", "Sidelite Custom Executive Panel")
            rc = rowText
            AddHistoryLogEntryVirtualFunctionRule(62234, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Question String Value (Window)", New String() {"Sidelite Panel", "Sidelite Custom Executive Panel"})
        End If

        Return rc
    End Function

    ''' <summary>
    ''' 62225 (QGO Revision 0)
    ''' GRP-CR-EX-668
    ''' OR:( (V:QV2_DoorPanel_SteelSlabStyleAnswer,WI) == 'Dynastie Moulding Pattern' AND (V:QV3_DoorPanel_ExecutivePanelAnswer,WI) == 'Custom Pattern' OR (V:QV5_SidelitePanel_SteelSideliteStyleAnswer,WI) == 'Dynastie Moulding Pattern' AND (V:QV6_SidelitePanel_SideliteExecutivePanelAnswer,WI) == 'Custom Pattern' )
    ''' PUT:0
    ''' 
    ''' 73341 (QGO Revision 0)
    ''' GRP-CR-EX-668
    ''' </summary>
    Private Function GetWindowInstructionValue_Case668(ByVal SourceWindow As WeltaRia.AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As WeltaRia.AGrilleApp = Nothing
        oWrap = oWin.ParentWrapping
        oGrille = oWin.Grilleapp
        Dim oCurrentRule As New BOMRule
        oCurrentRule.Window = oWin
        oCurrentRule.Wrapping = oWrap
        oCurrentRule.GrilleApp = oGrille
        Dim oWinProps As New WindowInfo_WNAIV668(oWin)
        Dim myAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim rowText As String = String.Empty
        ' dValue and dSum receive the numbers parsed by FormatAsSingle in the add-2 step below.
        Dim dValue, dSum As Single
        dValue = Nothing
        dSum = Nothing

        ' IDs 139 to 158 form blocks of four: 139, 143, 147, 151 and 155 read panel #1 height, the
        ' next ID in each block reads #2, and so on up to #4. Any other AssemblyID skips every
        ' branch and leaves rc empty.
        Select Case AssemblyID
            Case 139, 143, 147, 151, 155
                rowText = GetOtherAssemblyInstructionValue(myAttributes, "Current Assembly", "Noble Panel #1 Height")
                rc = rowText
                ' Each branch logs under its own rule number (57279, 57283, 57284, 57285) together
                ' with the source assembly and instruction names it read.
                AddHistoryLogEntryVirtualFunctionRule(57279, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Height"})
            Case 140, 144, 148, 152, 156
                rowText = GetOtherAssemblyInstructionValue(myAttributes, "Current Assembly", "Noble Panel #2 Height")
                rc = rowText
                AddHistoryLogEntryVirtualFunctionRule(57283, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Height"})
            Case 141, 145, 149, 153, 157
                rowText = GetOtherAssemblyInstructionValue(myAttributes, "Current Assembly", "Noble Panel #3 Height")
                rc = rowText
                AddHistoryLogEntryVirtualFunctionRule(57284, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Height"})
            Case 142, 146, 150, 154, 158
                rowText = GetOtherAssemblyInstructionValue(myAttributes, "Current Assembly", "Noble Panel #4 Height")
                rc = rowText
                AddHistoryLogEntryVirtualFunctionRule(57285, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Height"})
        End Select
        ' This block always runs and adds 2 to the height read above. Example: rc "30" parses to
        ' 30 and "2" parses to 2, so rc becomes SingleToString(32).
        If True Then
            rowText = "2"
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(rowText, dSum) Then
                    dValue += dSum
                    rc = SingleToString(dValue)
                Else
                    ' If the constant cannot be parsed, rc becomes the constant text itself rather
                    ' than a sum.
                    rc = rowText
                End If
            ElseIf rc.Length = 0 Then
                ' When no height was found, because the AssemblyID matched no group or the lookup
                ' returned nothing, rc becomes an error text built from m_sError with rule 57280
                ' and "add to". A non-empty but non-numeric rc is left unchanged.
                rc = String.Format(m_sError, "57280", "add to")
            End If
            ' The add-to entry is logged whether the addition succeeded, produced the error text,
            ' or left rc as it was.
            AddHistoryLogEntryStandardValueRule(57280, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.add_to, BomHistoryTargets.Window, "2")
        End If

        Dim switchValue As Boolean = False
        oCurrentRule.SetMainProperties(62225, 0, 668, 0, 0, 0)
        ' AndAlso binds tighter than OrElse in Visual Basic, so this reads as (door slab Dynastie
        ' AND door panel Custom) OR (sidelite style Dynastie AND sidelite panel Custom). Either
        ' pair replaces the computed height with "0".
        switchValue = CSRuleVariableValue(oCurrentRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.undefined, "Door Panel", "Steel Slab Style")) = "Dynastie Moulding Pattern" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV3_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.SingleResult, oWinProps.QV3_DoorPanel_ExecutivePanelAnswer, RuleSections.undefined, "Door Panel", "Executive Panel")) = "Custom Pattern" OrElse _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Steel Sidelite Style")) = "Dynastie Moulding Pattern" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV6_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.SingleResult, oWinProps.QV6_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern"
        If switchValue Then
            rowText = "0"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(62225, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "0")
        End If
        oCurrentRule.SetMainProperties(73341, 0, 0, 0, 0, 0)
        ' The product type decides which question is consulted: a non-sidelite uses the door panel
        ' prestige moulding style and a sidelite uses the sidelite one. The branch proceeds only
        ' when that answer is neither 'None' nor 'Unanswered', and each comparison reads the
        ' variable again.
        switchValue = oWinProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) <> "None" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) <> "Unanswered" OrElse _
            oWinProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "None" AndAlso _
            CSRuleVariableValue(oCurrentRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, oWinProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "Unanswered"
        If switchValue Then
            ' The current rc, which may be the height plus 2, "0" or an error text, is passed in
            ' and comes back unchanged unless a rule in the helpers matches.
            rc = GetWindowInstructionValue_Case668_R73341(AssemblyID, InstructionID, rc, oCurrentRule, oWinProps, myAttributes)
        End If 'R_73341

        Return rc
    End Function

    ''' <summary>
    ''' Routes by AssemblyID group: the panel #2 IDs go to R73346 and the panel #1 IDs go to R73342,
    ''' while panel #3 and #4 IDs return rc as received. The order of IDs within a Case list does
    ''' not affect matching.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case668_R73341(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                    ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV668, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Select Case AssemblyID

            Case 140, 144, 148, 152, 156
                rc = GetWindowInstructionValue_Case668_R73346(AssemblyID, InstructionID, rc, _
                    oRule, winProps, oAttributes)

            Case 143, 139, 147, 151, 155
                rc = GetWindowInstructionValue_Case668_R73342(AssemblyID, InstructionID, rc, _
                    oRule, winProps, oAttributes)

        End Select

        Return rc
    End Function

    ''' <summary>
    ''' Sets fixed values by moulding style for panel #2 assemblies: P14 gives "48" and P17 gives
    ''' "37". It tests the door answer for non-sidelites and the sidelite answer for sidelites, and
    ''' replaces rc outright instead of adding to it, so a "0" from rule 62225 is also overwritten.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case668_R73346(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                    ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV668, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rowText As String = String.Empty
        ' The caller's BOMRule is stamped with each rule number in turn, so the number matches the
        ' condition being evaluated.
        oRule.SetMainProperties(73345, 0, 668, 0, 0, 0)
        Dim switchValue As Boolean = False
        switchValue = winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P14" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P14"
        If switchValue Then
            rowText = "48"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(73345, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "48")
        End If
        ' Both rules compare the same answer against different values, so for a given answer at
        ' most one of them changes rc.
        oRule.SetMainProperties(73347, 0, 668, 0, 0, 0)
        switchValue = winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P17" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P17"
        If switchValue Then
            rowText = "37"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(73347, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "37")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Handles panel #1 assemblies with three fixed values. "13" is set for door P14 or P3 and for
    ''' sidelite PS2, P14 or P3. "21.5625" is set for door P17 or P5 and for sidelite PS3, P17 or
    ''' P5. "18" is set for P19.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case668_R73342(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                    ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV668, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rowText As String = String.Empty
        oRule.SetMainProperties(73338, 0, 668, 0, 0, 0)
        Dim switchValue As Boolean = False
        ' Each OR term repeats the product-type test, so the door answer is read only for
        ' non-sidelites and the sidelite answer only for sidelites. For any style not listed, rc
        ' passes through unchanged.
        switchValue = winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P14" OrElse _
            winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P3" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "PS2" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P14" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P3"
        If switchValue Then
            rowText = "13"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(73338, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "13")
        End If
        oRule.SetMainProperties(73343, 0, 668, 0, 0, 0)
        switchValue = winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P17" OrElse _
            winProps.iPType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P5" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "PS3" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P17" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P5"
        If switchValue Then
            ' The value is a string constant stored exactly as written, without parsing or
            ' reformatting.
            rowText = "21.5625"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(73343, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "21.5625")
        End If
        oRule.SetMainProperties(73344, 0, 668, 0, 0, 0)
        ' The door-side test here compares iBasePType, while the sidelite side and the other rules
        ' in this method compare iPType.
        switchValue = winProps.iBasePType <> WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.undefined, "Door Panel", "Prestige Moulding Style")) = "P19" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.SingleResult, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.undefined, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "P19"
        If switchValue Then
            rowText = "18"
            rc = rowText
            AddHistoryLogEntryStandardValueRule(73344, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.get_, BomHistoryTargets.Window, "18")
        End If

        ' Example: a sidelite with style PS3 on assembly 143 returns "21.5625", replacing whatever
        ' the caller passed in.
        Return rc
    End Function

End Class
