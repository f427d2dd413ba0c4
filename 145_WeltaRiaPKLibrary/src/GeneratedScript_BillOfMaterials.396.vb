' Builds the trailing color code of a part ID for case 495 by testing window questionnaire answers
' and appending a two-letter code such as WH, BR, BK or AN to the rc string it was given. Every
' rule block follows the same order: set oRule's main properties to a rule number, read answers
' through CSRuleVariableValue with a RuleVariable built from winProps, and on a match append the
' code and write a history entry under that same number. R84452 routes by the Paint answer to
' R87504 or R87509, and R87509 routes again by the Complete Door answer. Because rc is passed
' ByVal, each method returns the grown string and every caller assigns rc from it.
Imports System.Data.SqlClient

Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataDictionary
Imports ZALDETIA.LanguageConversion

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "December_2022"
#Region "Case_495_NA_-_NA"
    ''' <summary>
    ''' Chooses the lock color code: WH for Luma White, BR for Luma Brown, BK for Luma Black, or,
    ''' when the lock is Color Match, the code that follows the painted color. The Paint answer
    ''' decides which color is read: Exterior and the Different option read the exterior color,
    ''' while the Same option reads the paint color. For example, rc = "X" with lock Color Match,
    ''' Paint Exterior and exterior A-23 gentek black fails the first block's not-equal test and the
    ''' second block's A-19 test, matches the third, and returns "XBK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87525(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds only the code of the block that matched last, for the history entry; the running
        ' value lives in rc.
        Dim result As String = String.Empty

        ' oRule is shared by every block and by the nested methods, so it is set to this block's
        ' rule number before the condition reads answers through it; the same number goes to the
        ' history log below.
        oRule.SetMainProperties(87523, 0, 0, 495, 0, 0) 'Lock
        ' White is the fallback for Color Match: it applies whenever the relevant color is neither
        ' A-19 gentek commercial brown nor A-23 gentek black, so any other color ends as WH. Paint
        ' answers such as No, Interior or Unanswered match no Color Match branch here or below, so
        ' a Color Match lock with those answers leaves rc unchanged.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma White" _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.CSharp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.CSharp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") _
        Then
            ' result is overwritten, not accumulated; the append to rc is what carries the code
            ' out of the method.
            result = "WH"
            rc &= result

            ' The log receives rc after the append together with the code alone, so the entry
            ' holds both the new part ID and the piece this rule added.
            Call Me.AddHistoryLogEntryStandardValueRule(87523, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        ' The three blocks are tested independently, not with ElseIf, so if more than one
        ' condition were true each code would be appended in turn; as written each condition needs
        ' a different lock or color literal, so one consistent set of answers matches at most one
        ' of them.
        oRule.SetMainProperties(87526, 0, 0, 495, 0, 0) 'Lock
        ' Brown mirrors the white rule: a Luma Brown lock, or Color Match where the exterior color
        ' (Paint Exterior or Different) or the paint color (Paint Same) equals A-19 gentek
        ' commercial brown.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Brown" _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.CSharp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") _
        Then
            result = "BR"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87526, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        oRule.SetMainProperties(87527, 0, 0, 495, 0, 0) 'Lock
        ' Black follows the same pattern with A-23 gentek black, the other color the white block
        ' excluded, so for those three Paint answers a Color Match lock lands on one of WH, BR or
        ' BK.
        If CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Luma Black" _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.CSharp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LockColorAnswer", RuleVariableTypes.CSharp, winProps.QV24_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.CSharp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") _
        Then
            result = "BK"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87527, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        ' rc comes back unchanged when no block matched, for example when the lock answer is some
        ' other color.
        Return rc
    End Function

#End Region

#End Region

#Region "Case_495_NA_-_NA"
    ''' <summary>
    ''' Dispatches on the Paint answer: No, Unanswered and Exterior take the interior aluminum base
    ''' color from R87504, while Interior and both Yes answers go to R87509. A Paint answer outside
    ''' these six literals triggers neither call and rc comes back as it arrived.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R84452(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' These dispatch blocks pass 0 as the fourth argument of SetMainProperties where the value
        ' blocks pass 495; they only route and write no history entry themselves.
        oRule.SetMainProperties(87504, 0, 0, 0, 0, 0) 'Interior AL Base Color
        ' Unanswered is grouped with No and Exterior, so a window whose Paint question was never
        ' answered still receives a base color code.
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Unanswered" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
        Then
            ' The callee appends to its own copy of rc, so the result must be assigned back here
            ' or its code would be lost.
            rc = GetWindowPartIDValue_Case495_R87504(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' The literals in this condition do not overlap the ones above, so for one Paint answer at
        ' most one of the two calls runs.
        oRule.SetMainProperties(87509, 0, 0, 0, 0, 0) 'Interor AL Base Color
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.CSharp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
        Then
            rc = GetWindowPartIDValue_Case495_R87509(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

#Region "Values"
    ''' <summary>
    ''' Maps the Interior Aluminum Base Color answer to WH, BR, BK or AN, one rule number per color
    ''' from 87505 to 87508. Each block compares against the full answer text including the
    ''' parenthesized code, so an answer such as "White" without "(K-1285)" matches nothing and rc
    ''' is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87504(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty

        ' Each value block passes 495 in the fourth position and reuses its own rule number in the
        ' history entry, keeping rule and log entry in step.
        oRule.SetMainProperties(87505, 0, 0, 495, 0, 0) 'Interior AL Base Color
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CSharp, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
            result = "WH"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87505, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        oRule.SetMainProperties(87506, 0, 0, 495, 0, 0) 'Interior AL Base Color
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CSharp, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            result = "BR"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87506, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        oRule.SetMainProperties(87507, 0, 0, 495, 0, 0) 'Interior AL Base Color
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CSharp, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
            result = "BK"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87507, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        oRule.SetMainProperties(87508, 0, 0, 495, 0, 0) 'Interior AL Base Color
        ' Clear Anodized is the only answer here without a parenthesized code, and it maps to AN
        ' rather than a color code.
        If CSRuleVariableValue(oRule, New RuleVariable("QV22_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CSharp, winProps.QV22_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" Then
            result = "AN"
            rc &= result

            Call Me.AddHistoryLogEntryStandardValueRule(87508, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValuedRule, BomHistoryTargets.Part, result)

        End If
        ' Since each answer literal differs, at most one code is appended for one consistent
        ' answer value.
        Return rc
    End Function

    ''' <summary>
    ''' Routes by the Complete Door answer: the door with two sets of panel goes to R87529 and the
    ''' door with one set to R87530, each receiving and returning rc the same way. Any other door
    ''' answer leaves rc untouched, so a window painted on the interior with that answer gets no
    ''' base color code from this path.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87509(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(87529, 0, 0, 0, 0, 0) 'KEEP VALUED
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.CSharp, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Frame, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" _
        Then
            rc = GetWindowPartIDValue_Case495_R87529(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' The two door literals differ, so at most one of the two routed calls runs for a given
        ' answer.
        oRule.SetMainProperties(87530, 0, 0, 0, 0, 0) 'KEEP VALUED
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.CSharp, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Frame, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" _
        Then
            rc = GetWindowPartIDValue_Case495_R87530(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns rc as extended by whichever door call ran, or as it arrived if neither did.
        Return rc
    End Function

#End Region

#End Region

End Class
