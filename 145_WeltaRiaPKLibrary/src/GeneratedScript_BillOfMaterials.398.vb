' Builds part code strings by starting or extending a code and appending short color and suffix
' segments chosen from the answers in a WindowInfo_WNPC495 object. Each method receives the code
' so far as rc by value and returns the new string, so every caller has to assign the result back.
' Before each condition the shared oRule is set to a rule id, and that oRule is passed to every
' CSRuleVariableValue lookup in the condition. When a condition holds, the segment is added and
' AddHistoryLogEntryStandardValueRule records the rule id, the code after the change and the
' segment. GetWindowPartIDValue_Case495_R69596 starts a fresh code and hands its color choice to
' one of two helper methods, chosen by the Paint answer. GetWindowPartIDValue_Case495_R69607 picks
' its color from the series id and the Base Color answer, and both of these methods end with fixed
' suffixes.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends one lock color segment to the incoming rc. A fixed Luma White, Luma Brown or Luma
    ''' Black lock color picks WH, BR or BK directly. With Color Match, the segment comes from the
    ''' color that applies to the Paint option: Interior Color for Interior or Different, and Paint
    ''' Color for Same. A-19 gentek commercial brown gives BR, A-23 gentek black gives BK, and any
    ''' other color gives WH. With Color Match and any other Paint answer, such as No, nothing is
    ''' appended and rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87530(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sc As String = String.Empty
   ' The rule id set here is also the id logged in this block's branch. Each of the three blocks
   ' re-points oRule before its own condition, because every lookup in that condition is given
   ' oRule.
   oRule.SetMainProperties(87528, 0, 0, 495, 0, 0)
            ' Worked case: Lock Color Color Match, Paint Yes (Exterior and Interior Same) and
            ' Paint Color A-23 gentek black fail every group here, because the Same group excludes
            ' A-23. The BR test below also fails, so only the BK block adds a segment.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma White" OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-23 gentek black") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) <> "A-23 gentek black")) Then
                sc = "WH"
                ' Appends rather than replaces, so the segment follows whatever prefix the caller
                ' already built.
                rc &= sc
                ' In every call in this document, the seventh argument is 6 where a segment is
                ' appended and 1 where rc is replaced. The log receives rc after the change and,
                ' separately, the segment alone.
                AddHistoryLogEntryStandardValueRule(87528,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
   ' Mirrors the WH block, with A-19 gentek commercial brown as the required color instead of an
   ' excluded one. The blocks are separate If statements with no Else joining them.
   oRule.SetMainProperties(87531, 0, 0, 495, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Brown" OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) Then
                sc = "BR"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(87531,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
   ' Same structure again for black: Luma Black, or Color Match where the applicable color is A-23
   ' gentek black.
   oRule.SetMainProperties(87532, 0, 0, 495, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Black" OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse _
 (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Color")) = "A-23 gentek black")) Then
                sc = "BK"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(87532,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
                
        ' rc is passed ByVal, so the caller sees the appended segment only through this return
        ' value.
        Return rc
    End Function

    ''' <summary>
    ''' Builds a complete code that starts from T600 and discards the incoming rc. It then adds a
    ''' color segment from one of two helper methods chosen by the Paint answer, and ends with HFB
    ''' and --L. Example: Paint No with Exterior Aluminum Base Color White #141 gives T600 + WH +
    ''' HFB + --L = T600WHHFB--L. A base color in neither helper list gives T600HFB--L.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R69596(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sc As String = String.Empty
        ' The condition is constant, so T600 is always set as the start of the code.
        If (1=1) Then
                sc = "T600"
                rc = sc
                AddHistoryLogEntryStandardValueRule(69588,rc,AssemblyID,-1,PartID,-1, 1 , 5, sc)
                
            End If
                
   ' This gating rule is set with 0 in the fourth position, where the helpers' rules use 495. A
   ' called helper re-points oRule to its own rule ids, so oRule is set again before the next test
   ' instead of being reused after the call.
   oRule.SetMainProperties(89175, 0, 0, 0, 0, 0)
            ' Unanswered, No and Exterior route to the exterior base color helper, and the three
            ' answers tested below route to the interior handle color helper. The two lists of
            ' constants do not overlap.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Unanswered" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior") Then
                ' The helper's return must be assigned back to rc, since rc travels by value.
                rc = GetWindowPartIDValue_Case495_R89175(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
                
            End If
   oRule.SetMainProperties(89178, 0, 0, 0, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
                ' Example: Paint Interior with Interior Handle Color Commercial Brown (A19) leaves
                ' rc as T600BR after this call.
                rc = GetWindowPartIDValue_Case495_R89178(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
                
            End If
        ' Always runs after the color step, so HFB and --L end the code whether or not a color
        ' segment was added.
        If (1=1) Then
                sc = "HFB"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69594,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                ' Each suffix gets its own log entry under its own rule id. The second entry
                ' records rc already carrying HFB, for example T600BRHFB--L.
                sc = "--L"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69619,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
                
        Return rc
    End Function

    ''' <summary>
    ''' Chooses the color segment from Exterior Aluminum Base Color. The three white variants give
    ''' WH, the two commercial brown variants give BR, and any other answer appends nothing. It
    ''' appends to the incoming rc, which begins with T600 when called from
    ''' GetWindowPartIDValue_Case495_R69596.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R89175(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sc As String = String.Empty
   ' Each of the two blocks sets its own rule id, and that id serves both the lookups passed oRule
   ' and the log entry in its branch.
   oRule.SetMainProperties(89176, 0, 0, 495, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") Then
                sc = "WH"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(89176,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
   oRule.SetMainProperties(89177, 0, 0, 495, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
                sc = "BR"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(89177,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
                
        ' Example: White #137 (Cream) appends WH, so an incoming T600 becomes T600WH.
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern as the exterior helper, but keyed on Interior Handle Color. White (2Plus2 #137)
    ''' or White (K-1285) give WH, Commercial Brown (A19) or Commercial Brown (K-7390) give BR, and
    ''' any other answer leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R89178(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sc As String = String.Empty
   oRule.SetMainProperties(89179, 0, 0, 495, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Handle Color")) = "White (2Plus2 #137)" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Handle Color")) = "White (K-1285)") Then
                sc = "WH"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(89179,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
   oRule.SetMainProperties(89180, 0, 0, 495, 0, 0)
            ' Evaluated independently of the white block above. Only the two listed brown answers
            ' reach this branch.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Handle Color")) = "Commercial Brown (A19)" OrElse _
 CSRuleVariableValue(oRule, New RuleVariable("QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Interior Handle Color")) = "Commercial Brown (K-7390)") Then
                sc = "BR"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(89180,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
                
        ' Returns rc extended by at most the segments whose conditions held, or unchanged when
        ' neither list matched.
        Return rc
    End Function

    ''' <summary>
    ''' Builds a code that starts from RLVR and discards the incoming rc, adds WH or CW from the
    ''' series id and Base Color answer, and ends with HFB and --L. Series 19 and 24 never get CW:
    ''' for them, any Base Color other than Cream White #137 gives WH, and Cream White #137 gives no
    ''' color. Other series get WH only for White #141 and CW only for Cream White #137, and no
    ''' color for anything else.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R69607(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sc As String = String.Empty
        ' Constant condition, so RLVR always replaces whatever rc held.
        If (1=1) Then
                sc = "RLVR"
                rc = sc
                AddHistoryLogEntryStandardValueRule(69598,rc,AssemblyID,-1,PartID,-1, 1 , 5, sc)
                
            End If
                
   oRule.SetMainProperties(69600, 0, 0, 495, 0, 0)
            ' Worked cases: series 19 with Cream White #137 fails all three groups here and the CW
            ' test below, giving RLVRHFB--L. Series 5 with White #141 matches the first group,
            ' giving RLVRWHHFB--L.
            If ((winProps.iSeriesID <> 19 AndAlso _
 winProps.iSeriesID <> 24 AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) = "White #141") OrElse _
 (winProps.iSeriesID = 19 AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) <> "Cream White #137") OrElse _
 (winProps.iSeriesID = 24 AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) <> "Cream White #137")) Then
                sc = "WH"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69600,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
   oRule.SetMainProperties(69602, 0, 0, 495, 0, 0)
            ' Excludes series 19 and 24 explicitly, so those series cannot receive CW even when
            ' their Base Color is Cream White #137.
            If (winProps.iSeriesID <> 19 AndAlso _
 winProps.iSeriesID <> 24 AndAlso _
 CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) = "Cream White #137") Then
                sc = "CW"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69602,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
        ' Runs unconditionally after the color step, like the suffix block in the T600 method, but
        ' logs under its own rule ids.
        If (1=1) Then
                sc = "HFB"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69605,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                sc = "--L"
                rc &= sc
                AddHistoryLogEntryStandardValueRule(69620,rc,AssemblyID,-1,PartID,-1, 6 , 5, sc)
                
            End If
                
        ' The caller must assign this return, since assigning rc here does not change the caller's
        ' variable.
        Return rc
    End Function

 End Class
