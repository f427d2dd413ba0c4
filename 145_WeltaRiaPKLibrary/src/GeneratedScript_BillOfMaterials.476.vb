' Builds a part ID string for one window part by choosing a handing prefix, appending a looked-up
' base color code and "#B", then passing the result to one of two further rule methods picked by
' the garden door model answer. The custom condition "AcI1038CRen" is evaluated at most once per
' winProps and cached in its fields, so later rules reuse the same answer. Each step is logged to
' the BOM history under its own rule number.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window BOM Rules"

    ''' <summary>
    ''' The caller gets the built string only from the return value, because rc is ByVal; each stage
    ''' either replaces rc or appends to it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R62334(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule,
                                           ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sRuleVariableValue As String
        Dim sTemporaryDimension As String = String.Empty
        Dim bCondition As Boolean

        sRuleVariableValue = "" 'Frame Handing

        ' SH__ applies only to type 24 in series 5 or 21 when the custom condition is false.
        bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 5)
        If bCondition Then
            ' Lazy cache: the flag is cleared after storing the result, so the four checks below
            ' never call CustomCondition twice for the same winProps.
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        ' A type 24, series 5 window whose condition is true falls through to here, fails the
        ' series 21 test, and so gets no SH__.
        If Not bCondition Then
            bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then
            sTemporaryDimension = "SH__"
            ' This replaces rc outright, so any value the caller passed in is discarded.
            rc = sTemporaryDimension

            'Add -SH__ - Argument Value to PartList
            Me.AddHistoryLogEntryStandardValueRule(62330, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueHardCoded, BomHistoryTargets.Label, "SH__")
        End If

        ' RH__ covers every other type, type 24 in series 4 or 22, and series 5 or 21 when the
        ' condition is true, so it never overlaps SH__. Type 24 in any other series gets neither
        ' prefix and keeps the incoming rc.
        bCondition = Not (winProps.iPType = 24)
        If Not bCondition Then
            bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 4)
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = 24 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = Me.CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then
            sTemporaryDimension = "RH__"
            rc = sTemporaryDimension

            'Add -RH__ - Argument Value to PartList
            Me.AddHistoryLogEntryStandardValueRule(64538, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ValueHardCoded, BomHistoryTargets.Label, "RH__")
        End If

        'Start - Look Up Rules
        oRule.SetMainProperties(68402, 0, 0, 287, 0, 0)
        ' Always runs; the base color code and "#B" are appended to every result.
        If True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            sRuleVariableValue = Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.CustomCondition, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Width, "Base Color", "Base Color"))

            ' The lookup is keyed on the base color answer, with the same "450" given to
            ' SetLookupProperties above.
            sTemporaryDimension = Me.DataAccess.LookupAttribute(sRuleVariableValue, String.Empty, String.Empty, "450")
            ' Example: a handing of "RH__" and a lookup of "W" give "RH__W", then "RH__W#B" after
            ' the next step.
            rc &= sTemporaryDimension 'Append lookup value to rc

            'Add Slider PVC Base Color Code - Part Rule Value to PartList
            Me.AddHistoryLogEntryLookupTableRule(68402, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.RC, BomHistoryTargets.Label, "Slider PVC Base Color Code")

            sTemporaryDimension = "#B"
            rc &= sTemporaryDimension

            'Add #B - Argument Value to PartList
            Me.AddHistoryLogEntryStandardValueRule(62333, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.RC, BomHistoryTargets.Label, "#B")
        End If

        ' The main properties are reset before each door model test, so the variable evaluation
        ' and any sub-rule are recorded under that rule number.
        oRule.SetMainProperties(67612, 0, 0, 0, 0, 0)

        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.CustomCondition, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Full Glass" Then
            ' The sub-rule receives the current rc, and its return value replaces it.
            rc = GetWindowPartIDValue_Case287_R67612(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(67613, 0, 0, 0, 0, 0)

        ' OrElse stops at the first matching model. A "Full Glass" answer matches none of these
        ' four, so it reaches only the rule above.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.CustomCondition, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Flat" OrElse
            Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.CustomCondition, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Embossed" OrElse
            Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.CustomCondition, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Cambered Top" OrElse
            Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.CustomCondition, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Garden, "Garden", "Door Model")) = "Round Top" Then
            rc = GetWindowPartIDValue_Case287_R67613(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        ' If no door model matched, the result is the handing prefix (or incoming rc) plus the
        ' color code and "#B".
        Return rc

    End Function

#End Region

End Class
