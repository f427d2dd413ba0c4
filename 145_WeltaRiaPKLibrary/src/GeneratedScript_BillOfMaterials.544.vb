' Works out part-value strings for a bill of materials and records a history entry for each rule
' it applies. The Case390 routines start from an incoming value `rc` and add fixed amounts to it.
' A colour test picks one of two add routines. Inside that routine, cached true/false results on
' the shared `winProps` object decide which amounts are added. The Case3xx routines that take a
' window ignore any earlier value. They set the part value to "1" and log one "Set" entry under
' their own rule number.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Part Value Calculations"


    ''' <summary>
    ''' Dispatcher for rule 69421. It passes `rc` unchanged to whichever add routine matches the
    ''' colour answers and returns what that routine produces. If neither test passes, `rc` comes
    ''' back as it was received. All state the add routines read or cache lives on `winProps` and
    ''' `oAttributes`, so changes made there are seen by later calls.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R69421(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPV390, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPV390, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' The main properties are set before each test. Any `CSRuleVariableValue` calls made while
        ' checking this branch are then evaluated against rule 69436, the same number as the
        ' routine this branch calls.
        oRule.SetMainProperties(69436, 0, 0, 0, 0, 0)

        ' This branch is taken only when the base-colour answer differs from "Cream White #137"
        ' and the frame-colour answer differs from "Cream White (#137)". Because `AndAlso` is
        ' used, the frame-colour variable is not evaluated at all once the base colour already
        ' matches.
        If CSRuleVariableValue(oRule, New RuleVariable("QV37_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV37_BaseColor_BaseColorAnswer, RuleSections.Attribute, "Base Color", "Base Color")) <> "Cream White #137" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV35_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Value, winProps.QV35_ColorFinish_FrameOptionsColorAnswer, RuleSections.Attribute, "Color / Finish", "Frame Options Color")) <> "Cream White (#137)" Then
            rc = GetWindowPartValue_Case390_R69436(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' The rule is re-targeted to 69438 before the second test. The first branch may already
        ' have changed `rc`, so this test decides whether a second add routine runs on top of that
        ' result.
        oRule.SetMainProperties(69438, 0, 0, 0, 0, 0)

        ' This test is the exact negation of the first one, so if `CSRuleVariableValue` returns
        ' the same strings both times, exactly one of the two add routines runs. For example, a
        ' base colour of "Cream White #137" fails the first test and passes this one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV37_BaseColor_BaseColorAnswer", RuleVariableTypes.Value, winProps.QV37_BaseColor_BaseColorAnswer, RuleSections.Attribute, "Base Color", "Base Color")) = "Cream White #137" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV35_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Value, winProps.QV35_ColorFinish_FrameOptionsColorAnswer, RuleSections.Attribute, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            rc = GetWindowPartValue_Case390_R69438(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If


        ' Returns the value after at most the branches above have run. With no colour match in
        ' either test, the caller gets its own `rc` back unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Adds two amounts to `rc`, driven by two cached conditions. The first condition adds either
    ''' 60 or 300, and the second adds either 90 or 360, so the total added is 150, 420, 390 or 660.
    ''' For example, `rc` "0" with the first condition true and the second false becomes 60, then 60
    ''' + 360 = 420. Each add is logged under its own rule number.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R69436(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPV390, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPV390, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' `UseAddValue` holds the amount for the current block as text. `sngVal` and `sngAddVal`
        ' receive the parsed numbers when `FormatAsSingle` succeeds.
        Dim UseAddValue As String = String.Empty
        'If Add Value present, convert current value and Add Value to SingleType and add together
        Dim sngVal As Single = 0.0
        Dim sngAddVal As Single = 0.0

        ' `CFNotSet_IsInstValue47584` works as a "not yet computed" flag on `winProps`. The custom
        ' condition is evaluated at most once per `winProps` object, and the flag is then cleared.
        ' The same flag pair is read by the R69426 routine, so whichever routine runs first
        ' computes the value and later ones reuse it.
        If winProps.CFNotSet_IsInstValue47584 Then
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        ' The cached result picks the 60 branch here. The blocks below use the same cached value,
        ' so the 300 branch can only run when this one is skipped.
        If winProps.CF_IsInstValue47584 Then
            UseAddValue = "60"
            ' If `rc` parses as a Single, the amount is added numerically. For example, "12.5"
            ' becomes 12.5 + 60 = 72.5, and `rc` is replaced by `SingleToString(72.5)`. If `rc` is
            ' non-empty but not numeric, it is left untouched.
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    ' If the amount text could not be parsed, it replaces `rc` outright instead of
                    ' being added.
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty `rc` that cannot be read as a number is turned into error text built
                ' from `m_sError`, the rule number and "add to". Later blocks then see that text
                ' as non-numeric and leave it alone.
                rc = String.Format(m_sError, "69416", "add to")
            End If
            ' The history entry is written whether or not the add succeeded. It records the
            ' resulting `rc` and the amount "60" under rule 69416 as an Added action on the part
            ' value.
            AddHistoryLogEntryStandardValueRule(69416, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "60")
        End If
        ' The flag was already cleared in the first check above, so this repeated check does not
        ' call `CustomCondition` again. The cached result from the first evaluation decides the
        ' next block.
        If winProps.CFNotSet_IsInstValue47584 Then
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        ' This is the complement of the 60 block. When the cached condition is False, 300 is added
        ' instead and logged under rule 69418.
        If Not winProps.CF_IsInstValue47584 Then
            UseAddValue = "300"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69418", "add to")
            End If
            ' Logs the 300 addition against rule 69418 with the post-add value. An error string or
            ' an unchanged non-numeric `rc` is logged the same way.
            AddHistoryLogEntryStandardValueRule(69418, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "300")
        End If
        ' A second cached condition, kept in its own flag pair on `winProps`, controls the 90/360
        ' choice. It is evaluated independently of the first condition, once per `winProps`.
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        ' When the second condition holds, 90 is added on top of whatever the first pair produced.
        ' For example, 60 becomes 150.
        If winProps.CF_IsInstValue47684 Then
            UseAddValue = "90"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69419", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69419, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "90")
        End If
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        ' When the second condition is False, 360 is added instead and logged under rule 69420.
        ' For example, 300 becomes 660.
        If Not winProps.CF_IsInstValue47684 Then
            UseAddValue = "360"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69420", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69420, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "360")
        End If

        ' By now exactly one of 60/300 and exactly one of 90/360 has been applied to a numeric
        ' `rc`.
        Return rc
    End Function

    ''' <summary>
    ''' Has the same structure as the R69436 routine and uses the same amounts: 60 or 300, then 90
    ''' or 360. It is reached only when a colour answer matches Cream White #137. It logs under
    ''' rules 69437, 69439, 69440 and 69441.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R69438(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPV390, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPV390, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim UseAddValue As String = String.Empty
        'If Add Value present, convert current value and Add Value to SingleType and add together
        Dim sngVal As Single = 0.0
        Dim sngAddVal As Single = 0.0

        ' This routine uses a separate flag pair, `CFNotSet_IsInstValue4758575` and
        ' `CF_IsInstValue4758575`, with its own condition text. Its cached result is kept apart
        ' from the flags used by the R69436 and R69426 routines.
        If winProps.CFNotSet_IsInstValue4758575 Then
            winProps.CF_IsInstValue4758575 = CustomCondition("IsInstValue475<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4758575 = False
        End If
        If winProps.CF_IsInstValue4758575 Then
            UseAddValue = "60"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69437", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69437, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "60")
        End If
        If winProps.CFNotSet_IsInstValue4758575 Then
            winProps.CF_IsInstValue4758575 = CustomCondition("IsInstValue475<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4758575 = False
        End If
        If Not winProps.CF_IsInstValue4758575 Then
            UseAddValue = "300"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69439", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69439, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "300")
        End If
        ' The second condition also has its own cache on `winProps`. Once it is computed here,
        ' both the 90 block and the 360 block below read that single result.
        If winProps.CFNotSet_IsInstValue4768575 Then
            winProps.CF_IsInstValue4768575 = CustomCondition("IsInstValue476<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4768575 = False
        End If
        If winProps.CF_IsInstValue4768575 Then
            UseAddValue = "90"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69440", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69440, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "90")
        End If
        If winProps.CFNotSet_IsInstValue4768575 Then
            winProps.CF_IsInstValue4768575 = CustomCondition("IsInstValue476<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4768575 = False
        End If
        If Not winProps.CF_IsInstValue4768575 Then
            UseAddValue = "360"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69441", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69441, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "360")
        End If

        ' Returns `rc` after one addition from each pair. For example, a starting "0" with both
        ' conditions true gives 60 + 90 = 150.
        Return rc
    End Function

    ''' <summary>
    ''' Shares its cached condition flags with the R69436 routine but adds larger first-choice
    ''' amounts. It adds 120 or 300, then 180 or 360, so the total added is 300, 480, 480 or 660. It
    ''' logs under rules 69422 through 69425.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R69426(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPV390, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPV390, ByVal wsProps As GeneratedScript_BillOfMaterials.WindowSetInfo_WNPV390, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim UseAddValue As String = String.Empty
        'If Add Value present, convert current value and Add Value to SingleType and add together
        Dim sngVal As Single = 0.0
        Dim sngAddVal As Single = 0.0

        ' The cache check is the same as in R69436. If that routine already ran for this
        ' `winProps`, the stored result is reused and `CustomCondition` is not called here.
        If winProps.CFNotSet_IsInstValue47584 Then
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        If winProps.CF_IsInstValue47584 Then
            ' The amount is 120, so a numeric `rc` of "0" becomes 120 when the first condition is
            ' True.
            UseAddValue = "120"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69422", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69422, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "120")
        End If
        If winProps.CFNotSet_IsInstValue47584 Then
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        If Not winProps.CF_IsInstValue47584 Then
            UseAddValue = "300"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69423", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69423, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "300")
        End If
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        If winProps.CF_IsInstValue47684 Then
            ' The amount is 180, so 120 becomes 300 when both conditions are True.
            UseAddValue = "180"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69424", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69424, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "180")
        End If
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        If Not winProps.CF_IsInstValue47684 Then
            UseAddValue = "360"
            If FormatAsSingle(rc, sngVal) Then
                If FormatAsSingle(UseAddValue, sngAddVal) Then
                    sngVal += sngAddVal
                    rc = SingleToString(sngVal)
                Else
                    rc = UseAddValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69425", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69425, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "360")
        End If

        ' Returns the accumulated value, or the error text if `rc` arrived empty.
        Return rc
    End Function




    ''' <summary>
    ''' Starts from an empty result rather than an incoming value. It builds a `BOMRule` from the
    ''' window, its parent wrapping and its grille app, then sets the part value to "1".
    ''' `SourceWindow` must not be Nothing, because `ParentWrapping` and `Grilleapp` are read from
    ''' it directly.
    ''' </summary>
    Private Function GetWindowPartValue_Case391(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ' The grille app and wrapping are taken from the window, so `oRule` carries all three
        ' objects for this window.
        ThisGrilleApp = ThisWindow.Grilleapp
        ' A fresh `BOMRule` is created on each call rather than passed in, so nothing set on it
        ' here carries over to other rules.
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            ' The value is the constant "1" and no condition is checked, so the result does not
            ' depend on the window's properties.
            rcTest = "1"

            rc = rcTest
            ' The action is logged as Set rather than Added, because the value replaces anything
            ' earlier instead of being added to it. The entry is recorded under rule 66119.
            AddHistoryLogEntryStandardValueRule(66119, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        ' Always "1" for any window that reaches this point.
        Return rc

    End Function
    ''' <summary>
    ''' Same construction as Case391. It returns "1" and logs the Set under rule 61427.
    ''' </summary>
    Private Function GetWindowPartValue_Case377(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            ' The history entry for this case uses rule 61427 and the value "1".
            AddHistoryLogEntryStandardValueRule(61427, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Builds the same window/wrapping/grille-app rule and returns "1". Its Set entry is logged
    ''' under rule 61460.
    ''' </summary>
    Private Function GetWindowPartValue_Case381(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61460, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns the fixed value "1" and records it under rule 61631. A Nothing window fails when
    ''' `ParentWrapping` is read.
    ''' </summary>
    Private Function GetWindowPartValue_Case382(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61631, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns the fixed value "1" and logs it as a Set under rule 61632.
    ''' </summary>
    Private Function GetWindowPartValue_Case383(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61632, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and logs a Set under rule 61633. `AssemblyID` and `PartID` are used only for
    ''' that log entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case384(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61633, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" for any non-Nothing window. The Set is recorded under rule 62416.
    ''' </summary>
    Private Function GetWindowPartValue_Case386(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(62416, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and records a Set entry under rule 60909.
    ''' </summary>
    Private Function GetWindowPartValue_Case371(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(60909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and records the Set under rule 61161.
    ''' </summary>
    Private Function GetWindowPartValue_Case372(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61161, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" with its history entry under rule 61162.
    ''' </summary>
    Private Function GetWindowPartValue_Case373(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61162, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and records the Set under rule 61379.
    ''' </summary>
    Private Function GetWindowPartValue_Case376(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(61379, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and logs it under rule 60795.
    ''' </summary>
    Private Function GetWindowPartValue_Case355(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(60795, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and logs it under rule 60794.
    ''' </summary>
    Private Function GetWindowPartValue_Case354(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            AddHistoryLogEntryStandardValueRule(60794, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "1" and logs the Set under rule 60810, using the same `AssemblyID`/`PartID` pair
    ''' passed in.
    ''' </summary>
    Private Function GetWindowPartValue_Case349(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim ThisWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim ThisGrilleApp As WeltaRia.AGrilleApp = Nothing


        'Set some information objects
        ThisWrapping = ThisWindow.ParentWrapping
        ThisGrilleApp = ThisWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = ThisWindow
        oRule.Wrapping = ThisWrapping
        oRule.GrilleApp = ThisGrilleApp

        Dim rcTest As String = String.Empty 'Holds the current value
        Dim bPerformCalc As Boolean = True 'Forces the calculation to occur

        If bPerformCalc Then
            rcTest = "1"

            rc = rcTest
            ' As in the other Case3xx routines that take a window, the logged value and the
            ' returned value are both "1".
            AddHistoryLogEntryStandardValueRule(60810, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.PartValue, "1")

        End If

        Return rc

    End Function

#End Region


End Class
