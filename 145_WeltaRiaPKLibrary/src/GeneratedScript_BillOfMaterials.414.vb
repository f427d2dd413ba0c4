' Builds part-number strings for assembly 499 windows by applying numbered BOM rules to the
' answers carried in a WindowInfo_WNPC499 object. Each rule function takes the current rc string
' and returns it either replaced by a lock-finish code or with "KY" appended for a panning jamb.
' Every change is recorded through AddHistoryLogEntryStandardValueRule with the rule number,
' assembly, part and action. The panning-jamb path starts at GetWindowPartIDValue_Case499_R87145,
' which picks a helper by product type, and for sliders a further helper by assembly ID. Question
' answers are read through CSRuleVariableValue, and the one oRule object passed in is given the
' rule's main properties at the start of each question-based rule block.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    '87467 - column 7-8 = Lock Finish coded based on screen type and location TR#JP1141  QB#104,105,106,107                     
    Private Function GetWindowPartIDValue_Case499_R87469(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the code a matched block writes; it starts empty and is only used after a
        ' condition succeeds.
        Dim rcValue As String = String.Empty

        ' Rule 87467 covers the white finish with four alternatives: Lock Color "Luma White"
        ' outright, or "Color Match" where the paint answer decides which color question is
        ' checked. "Interior" and "Yes (Exterior and Interior Different)" read Interior Color
        ' (QV21), while "Yes (Exterior and Interior Same)" reads Paint Color (QV17), and that
        ' color must be neither "A-19 gentek commercial brown" nor "A-23 gentek black". A Color
        ' Match with any other paint answer fails every alternative.
        oRule.SetMainProperties(87467, 0, 0, 499, 0, 0)
        '0 - BomPart.BomPartId 
        '0 - BomPart.BomPartValueId 
        '0 - Part.PartId
        '499 - Assembly
        If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Luma White" _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Interior" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) <> "A-23 gentek black") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.eQuestion, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.eNone, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.eQuestion, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.eNone, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) <> "A-23 gentek black") Then
            'QV18_Hardware_LockColorAnswer -Question: Hardware: Lock Color: QV18_Hardware_LockColorAnswer
            '=Luma White Or =Color Match And QV4_ColorFinish_PaintAnswer=Interior And QV21_ColorFinish_InteriorColorAnswer<>A-19 gentek commercial brown And QV21_ColorFinish_InteriorColorAnswer<>A-23 gentek black 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Same) And QV17_ColorFinish_PaintColorAnswer<>A-19 gentek commercial brown And QV17_ColorFinish_PaintColorAnswer<>A-23 gentek black 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Different) And QV21_ColorFinish_InteriorColorAnswer<>A-19 gentek commercial brown And QV21_ColorFinish_InteriorColorAnswer<>A-23 gentek black
            rcValue = "S---VW"
            ' Assigns rather than appends, so whatever rc held on entry is discarded when this
            ' rule fires.
            rc = rcValue
            ' The write is logged under 87467, the same number just set on oRule, with -1 in the
            ' two other ID slots and the literal code as the value.
            AddHistoryLogEntryStandardValueRule(87467, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eWriteString, BomHistoryTargets.ePartNumber, "S---VW")
        End If


        ' Rule 87470 mirrors the white rule for brown: "Luma Brown" outright, or Color Match where
        ' the paint-selected color question equals "A-19 gentek commercial brown". The white rule
        ' required that same color to differ from A-19 and A-23, so answers that read the same on
        ' each call satisfy at most one rule's Color Match branch. The blocks still run in
        ' sequence, so if more than one ever matched, the last code written would stand.
        oRule.SetMainProperties(87470, 0, 0, 499, 0, 0)
        '0 - BomPart.BomPartId 
        '0 - BomPart.BomPartValueId 
        '0 - Part.PartId
        '499 - Assembly
        If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Luma Brown" _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Interior" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.eQuestion, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.eNone, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
            'QV18_Hardware_LockColorAnswer -Question: Hardware: Lock Color: QV18_Hardware_LockColorAnswer
            '=Luma Brown Or =Color Match And QV4_ColorFinish_PaintAnswer=Interior And QV21_ColorFinish_InteriorColorAnswer=A - 19 gentek commercial Brown 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Same) And QV17_ColorFinish_PaintColorAnswer=A - 19 gentek commercial Brown 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Different) And QV21_ColorFinish_InteriorColorAnswer=A - 19 gentek commercial Brown
            rcValue = "L---BR"
            ' Example: Lock Color "Color Match", Paint "Interior", Interior Color "A-19 gentek
            ' commercial brown" fails rule 87467 on the color test and matches the second
            ' alternative here, so rc becomes L---BR.
            rc = rcValue
            ' Logged as a write under rule 87470, in the same form as the white rule's entry.
            AddHistoryLogEntryStandardValueRule(87470, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eWriteString, BomHistoryTargets.ePartNumber, "L---BR")
        End If


        ' Rule 87471 handles black the same way: "Luma Black" outright, or Color Match whose
        ' paint-selected color question equals "A-23 gentek black".
        oRule.SetMainProperties(87471, 0, 0, 499, 0, 0)
        '0 - BomPart.BomPartId 
        '0 - BomPart.BomPartValueId 
        '0 - Part.PartId
        '499 - Assembly
        If CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Luma Black" _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Interior" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) = "A-23 gentek black") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.eQuestion, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.eNone, "Color / Finish", "Paint Color")) = "A-23 gentek black") _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV18_Hardware_LockColorAnswer", RuleVariableTypes.eQuestion, winProps.QV18_Hardware_LockColorAnswer, RuleSections.eNone, "Hardware", "Lock Color")) = "Color Match" AndAlso _
                   CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.eQuestion, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.eNone, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.eQuestion, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.eNone, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
            'QV18_Hardware_LockColorAnswer -Question: Hardware: Lock Color: QV18_Hardware_LockColorAnswer
            '=Luma Black Or =Color Match And QV4_ColorFinish_PaintAnswer=Interior And QV21_ColorFinish_InteriorColorAnswer=A - 23 gentek black 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Same) And QV17_ColorFinish_PaintColorAnswer=A - 23 gentek black 
            '=Color Match And QV4_ColorFinish_PaintAnswer=Yes (Exterior and Interior Different) And QV21_ColorFinish_InteriorColorAnswer=A - 23 gentek black
            rcValue = "L---BK"
            ' Example: Color Match, Paint "Yes (Exterior and Interior Same)", Paint Color "A-23
            ' gentek black" fails 87467 because QV17 is A-23 and fails 87470 because it is not
            ' A-19, then matches the third alternative here, giving L---BK.
            rc = rcValue
            AddHistoryLogEntryStandardValueRule(87471, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eWriteString, BomHistoryTargets.ePartNumber, "L---BK")
        End If

        ' Returns the code written by a matching rule, or the incoming rc unchanged when nothing
        ' matched. That happens, for example, with Color Match and a paint answer outside
        ' "Interior" and the two "Yes" answers.
        Return rc
    End Function

    '87145 - add column 10-11 = KY for Left Panning Jamb (AssyPart 130 or 169) or Right Panning Jamb (131 or 170) based on screen type and location TR#JP1363 QB#111,113,114
    Private Function GetWindowPartIDValue_Case499_R87145(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Dispatches on winProps.iBasePType; product types other than the three listed fall
        ' through, and rc is returned as received.
        Select Case winProps.iBasePType
            Case ProductTypes.CGSlider
                ' Sliders choose a left-side or right-side helper from the assembly ID.
                rc = GetWindowPartIDValue_Case499_R87146(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            Case ProductTypes.RBOTower
                ' For this product type the helper appends KY for assemblies 130 and 169 without
                ' reading any question answer.
                rc = GetWindowPartIDValue_Case499_R87151(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            Case ProductTypes.CasementDoor
                ' For this product type the helper appends KY for assemblies 172 and 174 without
                ' reading any question answer.
                rc = GetWindowPartIDValue_Case499_R87153(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        Return rc
    End Function



    Private Function GetWindowPartIDValue_Case499_R87146(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Two separate Select blocks test disjoint ID sets, so at most one helper runs per call.
        ' IDs other than 130, 169, 131 and 170 leave rc unchanged.
        Select Case AssemblyID
            Case 130, 169
                rc = GetWindowPartIDValue_Case499_R87147(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select


        Select Case AssemblyID
            Case 131, 170
                rc = GetWindowPartIDValue_Case499_R87149(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select


        ' Returns rc with at most one KY added by the helper that matched the assembly ID.
        Return rc
    End Function

    '131, 170
    Private Function GetWindowPartIDValue_Case499_R87149(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ' Rule 87150 serves assemblies 131 and 170 and appends KY when either Screen Side or Luma
        ' Panel Setup answers "Left"; one matching answer is enough.
        oRule.SetMainProperties(87150, 0, 0, 499, 0, 0)
        '0 - BomPart.BomPartId 
        '0 - BomPart.BomPartValueId 
        '0 - Part.PartId
        '499 - Assembly
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.eQuestion, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.eNone, "Screen", "Screen Side")) = "Left" _
                    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_LumaPanelSetupAnswer", RuleVariableTypes.eQuestion, winProps.QV22_Screen_LumaPanelSetupAnswer, RuleSections.eNone, "Screen", "Luma Panel Setup")) = "Left" Then
            'QV9_Screen_ScreenSideAnswer -Question: Screen: Screen Side: QV9_Screen_ScreenSideAnswer
            '=Left 
            'QV22_Screen_LumaPanelSetupAnswer -Question: Screen: Luma Panel Setup: QV22_Screen_LumaPanelSetupAnswer
            '=Left
            rcValue = "KY"
            ' Appends rather than overwrites, so KY lands after whatever rc already held: an
            ' incoming "X" becomes "XKY", and an empty rc becomes "KY".
            rc = rc & rcValue
            ' The history entry receives rc after the append, with eAppendString as the action and
            ' "KY" as the added text.
            AddHistoryLogEntryStandardValueRule(87150, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eAppendString, BomHistoryTargets.ePartNumber, "KY")
        End If

        ' rc comes back unchanged when neither answer is "Left".
        Return rc
    End Function

    '130, 169
    Private Function GetWindowPartIDValue_Case499_R87147(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ' Rule 87148 mirrors 87150 for assemblies 130 and 169 and requires "Right" instead. With
        ' both answers "Right", assembly 130 gets KY and assembly 131 does not; mixed answers such
        ' as Screen Side "Right" and Luma Panel Setup "Left" satisfy both rules.
        oRule.SetMainProperties(87148, 0, 0, 499, 0, 0)
        '0 - BomPart.BomPartId 
        '0 - BomPart.BomPartValueId 
        '0 - Part.PartId
        '499 - Assembly
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_Screen_ScreenSideAnswer", RuleVariableTypes.eQuestion, winProps.QV9_Screen_ScreenSideAnswer, RuleSections.eNone, "Screen", "Screen Side")) = "Right" _
                    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV22_Screen_LumaPanelSetupAnswer", RuleVariableTypes.eQuestion, winProps.QV22_Screen_LumaPanelSetupAnswer, RuleSections.eNone, "Screen", "Luma Panel Setup")) = "Right" Then
            'QV9_Screen_ScreenSideAnswer -Question: Screen: Screen Side: QV9_Screen_ScreenSideAnswer
            '=Right 
            'QV22_Screen_LumaPanelSetupAnswer -Question: Screen: Luma Panel Setup: QV22_Screen_LumaPanelSetupAnswer
            '=Right
            rcValue = "KY"
            ' Same append as the other side, so calling this twice on one rc would add KY twice.
            rc = rc & rcValue
            AddHistoryLogEntryStandardValueRule(87148, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eAppendString, BomHistoryTargets.ePartNumber, "KY")
        End If

        ' rc comes back unchanged when neither answer is "Right".
        Return rc
    End Function


    '130, 169
    Private Function GetWindowPartIDValue_Case499_R87151(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ' Unlike the slider helpers, this function calls no SetMainProperties and reads no
        ' answers; the assembly ID alone decides. Assemblies 130 and 169 always get KY, and every
        ' other ID, including 131 and 170, returns rc unchanged.
        If AssemblyID = 130 OrElse AssemblyID = 169 Then
            rcValue = "KY"
            rc = rc & rcValue
            ' Logged under rule 87152, which appears only in this history call.
            AddHistoryLogEntryStandardValueRule(87152, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eAppendString, BomHistoryTargets.ePartNumber, "KY")
        End If
        Return rc
    End Function

    '172, 174
    Private Function GetWindowPartIDValue_Case499_R87153(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, oRule As BOMRule, ByVal winProps As WindowInfo_WNPC499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcValue As String = String.Empty

        ' Same pattern for assemblies 172 and 174; any other assembly ID leaves rc as received.
        If AssemblyID = 172 OrElse AssemblyID = 174 Then
            rcValue = "KY"
            rc = rc & rcValue
            ' Logged under rule 87154 as an append of "KY", with rc already extended.
            AddHistoryLogEntryStandardValueRule(87154, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eAppendString, BomHistoryTargets.ePartNumber, "KY")
        End If
        ' Returns the possibly extended rc to GetWindowPartIDValue_Case499_R87145, which passes it
        ' straight back to its caller.
        Return rc
    End Function

End Class
