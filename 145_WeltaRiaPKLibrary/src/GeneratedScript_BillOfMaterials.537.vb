' Computes a window part value for lookup case 390 by adding fixed amounts to a running text
' total. The amounts are chosen from the frame jamb width answers and from a set of call-frame
' width conditions. R75767 tests the jamb answers and passes the incoming value to R75768 or
' R75772. Each routine adds amounts per width group, and R75775 and R75780 follow the same pattern
' with other amounts. Width conditions are cached on the shared winProps object: a CustomCondition
' runs only while its CFNotSet flag is set, then the flag is cleared so every later routine reuses
' the stored result.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataLayer.WoodWorksFunctions
Imports ZALDETIA.DataLayer.AssemblyConfiguration

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Part Values "

#Region " Window Routines "

    ''' <summary>
    ''' Entry routine for rule 75767. It runs R75768 and then R75772, each only if its jamb width
    ''' test passes, threading rc through both. It returns rc as it stands after whichever add
    ''' routine ran, or unchanged if neither test passed.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75767(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim bExecute As Boolean

        '1) Execute rule to add to BOM.
        oRule.SetMainProperties(75768, 0, 0, 0, 0, 0)
        ' Passes for jamb width 5 3/8", 6 5/8" or the standard 7 1/4", or for "Other" when the
        ' extension width is 9 1/4" extended to interior. Each comparison builds a fresh
        ' RuleVariable and calls CSRuleVariableValue again, with oRule already set to 75768.
        bExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)"))

        ' rc takes the add routine's result, so the second branch below would add on top of it
        ' rather than on top of the original input.
        If bExecute Then
            'Execute rule actions.
            rc = GetWindowPartValue_Case390_R75768(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        '2) Execute rule to add to BOM.
        oRule.SetMainProperties(75772, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (none of the four listed answers)
        ' OrElse ("Other" with any extension but 9 1/4"), which is the logical negation of the
        ' first test. When CSRuleVariableValue returns the same text both times, exactly one of
        ' the two add routines runs. Example: "6 5/8"" passes the first test and fails here, while
        ' "Other" with a different extension fails the first and passes here.
        bExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "6 5/8""" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "5 3/8""" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse _
        (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.NoFormat, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "9 1/4"" (Extended to Interior)"))

        ' Runs with oRule now set to 75772. The same winProps is passed on, so width conditions
        ' already evaluated in R75768 are read from the cache instead of being run again.
        If bExecute Then
            'Execute rule actions.
            rc = GetWindowPartValue_Case390_R75772(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' The result is text: a numeric total, the m_sError message, or the input left as it was
        ' when it was neither numeric nor empty.
        Return rc

    End Function

    ''' <summary>
    ''' Adds to rc under the first jamb test: 30 for width 4, 5 or 6, 40 for 7 or 8, 45 for 9 or 10,
    ''' and 60 for 12. The four groups are tested one after another without else, so if conditions
    ''' from several groups are true, several amounts accumulate in rc.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75768(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the amount as text so the same parse path as rc can be used for it.
        Dim val As String
        ' Parsed form of val, added to the running total.
        Dim valToAdd As Single
        Dim bExecute As Boolean
        ' Parsed running total read from rc.
        Dim vRC As Single

        val = String.Empty
        vRC = 0
        valToAdd = 0

        '1) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            ' Store the condition result first, then clear the flag. Every later check, here or in
            ' the other routines sharing winProps, then reads CF_isCallFrameWidth4 without calling
            ' CustomCondition again.
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        bExecute = winProps.CF_isCallFrameWidth4

        ' Width 5 is tested only when width 4 was false, like an OrElse chain. A condition after
        ' the first true one is never evaluated here, and its flag stays set for a later routine
        ' to fill.
        If Not bExecute Then
            '2) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth5
        End If

        ' Width 6 is the last chance for the 30 group. If all three are false, bExecute stays
        ' False and nothing is added or logged for this group.
        If Not bExecute Then
            '3) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth6
        End If

        ' Worked example: rc "10" with width 6 true parses to 10, adds 30 and becomes the text
        ' form of 40.
        If bExecute Then
            'Execute rule actions.
            val = "30"

            ' FormatAsSingle reports whether the text parsed, and on success vRC serves as the
            ' current total. A non-numeric, non-empty rc is left untouched, so the amount is
            ' dropped but the log entry is still written.
            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    ' Reached only if the amount text fails to parse. The amount text then
                    ' replaces the total instead of being added to it.
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc cannot be parsed, so it becomes the m_sError template filled with
                ' the rule id and the verb "add to". That text is non-numeric, so later additions
                ' in this call leave it as it is.
                rc = String.Format(m_sError, "73920", "add to")
            End If
            ' Logged whenever the group matched, whatever branch above ran, with rule id 73920,
            ' the resulting rc and the amount "30" as an add-to-value on the part.
            AddHistoryLogEntryStandardValueRule(73920, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "30")
        End If

        ' The 7/8 group is checked even when the 4–6 group already added, so one call can add more
        ' than once.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        bExecute = winProps.CF_isCallFrameWidth7

        If Not bExecute Then
            '5) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth8
        End If

        ' Worked example: if the first group raised rc to "40" and width 7 is also true, rc goes
        ' to 80.
        If bExecute Then
            'Execute rule actions.
            val = "40"

            ' Same parse-and-add steps as the first group, now with 40. An error text set earlier
            ' in this call fails to parse and is kept.
            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75769", "add to")
            End If
            ' Logged under rule 75769 with amount "40".
            AddHistoryLogEntryStandardValueRule(75769, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "40")
        End If

        ' Start of the 9/10 group. Width 10 is consulted only if width 9 is false.
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        bExecute = winProps.CF_isCallFrameWidth9

        If Not bExecute Then
            '7) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth10
        End If

        ' Worked example: rc "5" with width 10 true gives 5 + 45 = 50.
        If bExecute Then
            'Execute rule actions.
            val = "45"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' The error message names rule 75770, the id this group logs under.
                rc = String.Format(m_sError, "75770", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75770, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "45")
        End If

        '10) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth12 Then
            ' Width 12 stands alone here, with no chained alternative, and adds 60.
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        bExecute = winProps.CF_isCallFrameWidth12

        If bExecute Then
            'Execute rule actions.
            val = "60"

            ' Worked example: an input rc of "0" with only width 12 true ends as the text form of
            ' 60.
            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75771", "add to")
            End If
            ' Logged under rule 75771 with amount "60".
            AddHistoryLogEntryStandardValueRule(75771, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "60")
        End If


        ' Returned to R75767, which stores it in its own rc.
        Return rc

    End Function

    ''' <summary>
    ''' Add routine used when the first jamb test fails. It adds 120 when any width from 4 through 8
    ''' holds and 180 when width 9, 10 or 12 holds. Each chain stops at its first true condition, so
    ''' each of the two amounts is added at most once.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75772(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim val As String
        Dim valToAdd As Single
        Dim bExecute As Boolean
        Dim vRC As Single

        val = String.Empty
        vRC = 0
        valToAdd = 0

        '1) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        ' The first true condition among widths 4 to 8 ends the chain. For example, with width 4
        ' true, widths 5 to 8 are left unevaluated in this call.
        bExecute = winProps.CF_isCallFrameWidth4

        If Not bExecute Then
            '2) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth5
        End If

        If Not bExecute Then
            '3) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth6
        End If

        ' Width 7 joins the 4–6 chain here. R75768 gives 7 and 8 their own amount, but here they
        ' share the 120 amount.
        If Not bExecute Then
            '4) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth7 Then
                winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth7 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth7
        End If

        If Not bExecute Then
            '6) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth8
        End If

        ' Worked example: rc "0" with width 8 true becomes the text form of 120.
        If bExecute Then
            'Execute rule actions.
            val = "120"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text and log entry for this group use rule id 73919.
                rc = String.Format(m_sError, "73919", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(73919, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "120")
        End If

        'NOTE:  ==> Multi-assign the calculation rule for the BOM
        'for Call Frame width 9 or 10 or 12.

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        ' Width 12 joins the 9/10 chain here for the 180 amount, where R75768 gives it a separate
        ' amount.
        bExecute = winProps.CF_isCallFrameWidth9

        If Not bExecute Then
            '9) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth10
        End If

        ' Width 12 is consulted only if neither 9 nor 10 is true.
        If Not bExecute Then
            If winProps.CFNotSet_isCallFrameWidth12 Then
                winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth12 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth12
        End If

        ' Worked example: rc "120" from the first group plus width 12 true gives 300.
        If bExecute Then
            'Execute rule actions.
            val = "180"


            ' Same parse-and-add steps as above, now with 180. A non-numeric rc is kept unchanged.
            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75773", "add to")
            End If
            ' Logged under rule 75773 with amount "180".
            AddHistoryLogEntryStandardValueRule(75773, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "180")
        End If

        ' Returned to R75767 as the final value of its second branch.
        Return rc

    End Function

    ''' <summary>
    ''' Same four-group structure as R75768 with amounts 45 for widths 4–6, 60 for 7–8, 90 for 9–10
    ''' and 120 for 12. Groups are independent, so more than one amount can be added in one call. It
    ''' relies on the same cached winProps conditions as the other routines.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75775(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim val As String
        Dim valToAdd As Single
        Dim bExecute As Boolean
        Dim vRC As Single

        val = String.Empty
        vRC = 0
        valToAdd = 0

        '1) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        ' Reads the cached width-4 result, which may already have been filled by an earlier
        ' routine on the same winProps.
        bExecute = winProps.CF_isCallFrameWidth4

        If Not bExecute Then
            '2) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth5
        End If

        If Not bExecute Then
            '3) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth6
        End If

        ' Worked example: rc "15" with width 5 true becomes 15 + 45 = 60.
        If bExecute Then
            'Execute rule actions.
            val = "45"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty rc names rule 75774.
                rc = String.Format(m_sError, "75774", "add to")
            End If
            ' Logged under rule 75774 with amount "45".
            AddHistoryLogEntryStandardValueRule(75774, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "45")
        End If

        '4) ******Is call frame width equal to 7?
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        ' This group runs regardless of the 4–6 result above.
        bExecute = winProps.CF_isCallFrameWidth7

        If Not bExecute Then
            '5) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth8
        End If

        ' Worked example: rc "60" after the first group plus width 8 true gives 120.
        If bExecute Then
            'Execute rule actions.
            val = "60"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75776", "add to")
            End If
            ' Logged under rule 75776 with amount "60".
            AddHistoryLogEntryStandardValueRule(75776, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "60")
        End If

        '6) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        ' Width 9 or 10 selects the 90 amount. Width 10 is evaluated only when 9 is false.
        bExecute = winProps.CF_isCallFrameWidth9

        If Not bExecute Then
            '7) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth10
        End If

        ' Worked example: rc "0" with width 9 true becomes the text form of 90.
        If bExecute Then
            'Execute rule actions.
            val = "90"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty rc names rule 75777.
                rc = String.Format(m_sError, "75777", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75777, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "90")
        End If

        '8) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Width 12 is tested on its own and adds 120.
        bExecute = winProps.CF_isCallFrameWidth12

        If bExecute Then
            'Execute rule actions.
            val = "120"

            ' Worked example: rc "30" with width 12 true gives 150.
            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75778", "add to")
            End If
            ' Logged under rule 75778 with amount "120".
            AddHistoryLogEntryStandardValueRule(75778, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "120")
        End If

        ' The accumulated text is returned unchanged if no width condition was true.
        Return rc

    End Function

    ''' <summary>
    ''' Same four-group structure with amounts 90 for widths 4–6, 120 for 7–8, 180 for 9–10 and 240
    ''' for 12. Each group adds independently to the running text total and logs under its own rule
    ''' id.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75780(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim val As String
        Dim valToAdd As Single
        Dim bExecute As Boolean
        Dim vRC As Single

        val = String.Empty
        vRC = 0
        valToAdd = 0

        '1) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        ' Cached width-4 result. If an earlier routine already cleared the flag, CustomCondition
        ' is not called again here.
        bExecute = winProps.CF_isCallFrameWidth4

        If Not bExecute Then
            '2) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth5
        End If

        If Not bExecute Then
            '3) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth6
        End If
        ' Worked example: rc "10" with width 6 true becomes 10 + 90 = 100.
        If bExecute Then
            'Execute rule actions.
            val = "90"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty rc names rule 75779.
                rc = String.Format(m_sError, "75779", "add to")
            End If
            ' Logged under rule 75779 with amount "90".
            AddHistoryLogEntryStandardValueRule(75779, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "90")
        End If

        '4) Execute rule to add to BOM.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        ' The 7/8 group is checked even if the 4–6 group added.
        bExecute = winProps.CF_isCallFrameWidth7

        If Not bExecute Then
            '5) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth8
        End If

        ' Worked example: rc "0" with width 7 true becomes the text form of 120.
        If bExecute Then
            'Execute rule actions.
            val = "120"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75781", "add to")
            End If
            ' Logged under rule 75781 with amount "120".
            AddHistoryLogEntryStandardValueRule(75781, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "120")
        End If

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        ' Width 9 or 10 selects the 180 amount. Width 10 is evaluated only when 9 is false.
        bExecute = winProps.CF_isCallFrameWidth9

        If Not bExecute Then
            '7) Execute rule to add to BOM.
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            bExecute = winProps.CF_isCallFrameWidth10
        End If

        ' Worked example: rc "100" plus width 10 true gives 280.
        If bExecute Then
            'Execute rule actions.
            val = "180"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty rc names rule 75782.
                rc = String.Format(m_sError, "75782", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75782, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "180")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Width 12 is tested alone and selects the largest amount in this file.
        bExecute = winProps.CF_isCallFrameWidth12

        ' Worked example: rc "0" with width 12 true becomes the text form of 240. If width 7 were
        ' also true, the total would be 120 + 240 = 360.
        If bExecute Then
            'Execute rule actions.
            val = "240"

            If FormatAsSingle(rc, vRC) Then
                If FormatAsSingle(val, valToAdd) Then
                    vRC += valToAdd
                    rc = SingleToString(vRC)
                Else
                    rc = val
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty rc names rule 75783, matching the log id below.
                rc = String.Format(m_sError, "75783", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75783, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToValue, BomHistoryTargets.PartValue, "240")
        End If


        ' The result is text: the new total, the m_sError message, or the input left as it was.
        Return rc

    End Function

#End Region


#End Region

End Class
