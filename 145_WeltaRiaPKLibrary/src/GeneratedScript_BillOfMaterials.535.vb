' Builds the part value string for one assembly and part by walking a tree of rule methods. Every
' method in the tree takes the same arguments and returns the updated rc. The entry method tests
' the assembly number, series and question answers, then passes rc to child rule methods. Those
' children either replace rc with a fixed value or add a number to it, and log each change with
' AddHistoryLogEntryStandardValueRule. Because every method passes rc on, the value builds up
' across all matching branches in the order they are checked. All methods share oRule, which is
' reset with SetMainProperties before answer lookups, and winProps carries cached custom-condition
' results between calls.
Imports WeltaRia.PK140.PK140
Imports PTS = WeltaRia.ProductTypes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Rules"

#Region "WNPV390"
    ''' <summary>
    ''' Entry point for the rule tree. Each If below is tested on its own and in sequence, so
    ''' several branches can fire in one call, and each sees the rc left by the branches before it.
    ''' When none match, rc is returned exactly as passed in.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R67688(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                            ByVal rc As String, ByVal oRule As BOMRule, _
                                            ByVal gaProps As GrilleAppInfo_WNPV390, _
                                            ByVal winProps As WindowInfo_WNPV390, _
                                            ByVal wsProps As WindowSetInfo_WNPV390, _
                                            ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                 As String
        'Script For GetWindowPartValue_Case390
        oRule.SetMainProperties(73942, 0, 0, 0, 0, 0)
        ' Assembly 11 counts only when the Unit Type answer read through CSRuleVariableValue
        ' equals "Complete Unit".
        If AssemblyID = 11 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_UnitTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_UnitTypeAnswer, RuleSections.NotSet, "Unit Type", "Unit Type")) = "Complete Unit" Then
            rc = GetWindowPartValue_Case390_R73942(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        ' These ten assembly numbers share one rule. This check and several below read only
        ' AssemblyID, so they do not depend on what oRule currently holds.
        If AssemblyID = 135 _
          OrElse AssemblyID = 178 _
          OrElse AssemblyID = 179 _
          OrElse AssemblyID = 180 _
          OrElse AssemblyID = 181 _
          OrElse AssemblyID = 182 _
          OrElse AssemblyID = 133 _
          OrElse AssemblyID = 177 _
          OrElse AssemblyID = 134 _
          OrElse AssemblyID = 176 Then
            rc = GetWindowPartValue_Case390_R73899(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        ' oRule is reset here because the call above may have left it set by a child rule method,
        ' and the CSRuleVariableValue call in the next test receives whatever oRule holds at that
        ' moment.
        oRule.SetMainProperties(73901, 0, 0, 0, 0, 0)
        ' Series 5, 4, 19 and 6 always qualify, while series 2 qualifies only with the "Prima"
        ' door model; for example, series 2 with "Flat" skips this branch.
        If winProps.iSeriesID = 5 _
          OrElse winProps.iSeriesID = 4 _
          OrElse (winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV8_Garden_DoorModelAnswer, RuleSections.NotSet, "Garden", "Door Model")) = "Prima") _
          OrElse winProps.iSeriesID = 19 _
          OrElse winProps.iSeriesID = 6 Then
            rc = GetWindowPartValue_Case390_R73901(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        ' Assembly 222 has no answer condition, so oRule is not reset before this test.
        If AssemblyID = 222 Then
            rc = GetWindowPartValue_Case390_R75859(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        oRule.SetMainProperties(73945, 0, 0, 0, 0, 0)
        If AssemblyID = 221 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV24_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Answer, winProps.QV24_Frame_BrickmouldInstallationAnswer, RuleSections.NotSet, "Frame", "Brickmould Installation")) = "Installed Brickmould" Then
            rc = GetWindowPartValue_Case390_R73945(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 172 _
          OrElse AssemblyID = 174 _
          OrElse AssemblyID = 132 _
          OrElse AssemblyID = 171 _
          OrElse AssemblyID = 173 _
          OrElse AssemblyID = 171 _
          OrElse AssemblyID = 130 _
          OrElse AssemblyID = 169 _
          OrElse AssemblyID = 131 _
          OrElse AssemblyID = 170 Then
            rc = GetWindowPartValue_Case390_R73922(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        ' The assembly lists in this check and the next two share no numbers, so at most one of
        ' these three rules runs for a given call.
        If AssemblyID = 196 OrElse AssemblyID = 197 OrElse AssemblyID = 195 OrElse AssemblyID = 193 OrElse AssemblyID = 194 Then
            rc = GetWindowPartValue_Case390_R76168(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 24 OrElse AssemblyID = 39 Then
            rc = GetWindowPartValue_Case390_R73938(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 203 _
          OrElse AssemblyID = 205 _
          OrElse AssemblyID = 202 _
          OrElse AssemblyID = 206 _
          OrElse AssemblyID = 204 _
          OrElse AssemblyID = 207 _
          OrElse AssemblyID = 200 _
          OrElse AssemblyID = 208 _
          OrElse AssemblyID = 201 _
          OrElse AssemblyID = 209 Then
            rc = GetWindowPartValue_Case390_R76178(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        oRule.SetMainProperties(75872, 0, 0, 0, 0, 0)
        ' Assembly 210 is taken only when the Assembly answer is "Knocked Down". This is the last
        ' branch, so its child rule sees rc after every earlier match has been applied.
        If AssemblyID = 210 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.NotSet, "Unit Type", "Assembly")) = "Knocked Down" Then
            rc = GetWindowPartValue_Case390_R75872(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs for assembly 11 complete units. The two checks are independent, so a palletized,
    ''' assembled door receives both additions, door amount first.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73942(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                       ByVal rc As String, ByVal oRule As BOMRule, _
                                                       ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                       ByVal winProps As WindowInfo_WNPV390, _
                                                       ByVal wsProps As WindowSetInfo_WNPV390, _
                                                       ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                            As String
        ' oRule is reset before each answer read in this method, so each read happens after oRule
        ' has been given its new values.
        oRule.SetMainProperties(76009, 0, 0, 0, 0, 0)
        ' PTS.Door is compared with iBasePType, not iPType, and the unit must also be "Assembled".
        If winProps.iBasePType = PTS.Door AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.NotSet, "Unit Type", "Assembly")) = "Assembled" Then
            rc = GetWindowPartValue_Case390_R76009(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        oRule.SetMainProperties(73943, 0, 0, 0, 0, 0)
        ' Palletized shipping adds a fixed amount whatever the product type or assembly answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_ShippingMethodAnswer", RuleVariableTypes.Answer, winProps.QV6_UnitType_ShippingMethodAnswer, RuleSections.NotSet, "Unit Type", "Shipping Method")) = "Palletized" Then
            rc = GetWindowPartValue_Case390_R73943(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds a series-dependent constant to rc: series 5 adds 579, series 4, 2 or 19 add 705, and
    ''' any other series leaves rc untouched. Both tests cannot pass, since iSeriesID holds a single
    ''' value.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R76009(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                ByVal rc As String, ByVal oRule As BOMRule, _
                                                ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                ByVal winProps As WindowInfo_WNPV390, _
                                                ByVal wsProps As WindowSetInfo_WNPV390, _
                                                ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                As String
        ' sValue holds the constant as text, while sngTemp and sngNew receive the current amount
        ' and the amount being added.
        Dim sValue As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngNew As Single = 0
        If winProps.iSeriesID = 5 Then
            sValue = "579"
            ' Additive pattern shared by every Add step here. When FormatAsSingle accepts rc, it
            ' is summed with the constant; for example, rc "100" becomes SingleToString of 679. If
            ' the constant itself is not accepted, it replaces rc instead.
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                ' A non-empty rc that FormatAsSingle rejects is left as it is. Only an empty rc is
                ' turned into the m_sError text, formatted with the logged rule number and "add
                ' to".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76008", "add to")
                End If
            End If
            ' The history entry is written whether or not the sum succeeded, and records the
            ' resulting rc together with the constant.
            AddHistoryLogEntryStandardValueRule(76008, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "579")
        End If

        ' Series 2 here covers every door model, unlike the Prima-only series 2 test in the entry
        ' method.
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 Then
            sValue = "705"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76010", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76010, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "705")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds 386 to rc with no further condition, because the caller has already required the
    ''' palletized shipping method. The change is logged under 73940.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73943(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                ByVal rc As String, ByVal oRule As BOMRule, _
                                                ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                ByVal winProps As WindowInfo_WNPV390, _
                                                ByVal wsProps As WindowSetInfo_WNPV390, _
                                                ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                As String
        Dim sValue As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngNew As Single = 0


        ' If True makes this block always run.
        If True Then
            sValue = "386"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73940", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(73940, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "386")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Sets rc first by replacement and then by addition. The three replacement steps run in order
    ''' and each discards the value before it, so the last matching one wins: "203" always, then
    ''' "240" for Embossed or Flat door models, then "600" for a triple sealed unit. The grille
    ''' checks then add 180, 120 or 360 to that base.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73899(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                ByVal rc As String, ByVal oRule As BOMRule, _
                                                ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                ByVal winProps As WindowInfo_WNPV390, _
                                                ByVal wsProps As WindowSetInfo_WNPV390, _
                                                ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                As String
        Dim sValue As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngNew As Single = 0

        If True Then
            sValue = "203"
            rc = sValue
            ' Any rc passed in from earlier branches is discarded here. Each replacement in this
            ' method is logged with InsertArray, while the sums below are logged with Add.
            AddHistoryLogEntryStandardValueRule(67687, rc, AssemblyID, , PartID, , BomHistoryActions.InsertArray, BomHistoryTargets.PartList, "203")
        End If

        ' The next condition reads the door model answer twice, once for each accepted model.
        oRule.SetMainProperties(75758, 0, 0, 390, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV8_Garden_DoorModelAnswer, RuleSections.NotSet, "Garden", "Door Model")) = "Embossed" _
          OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.Answer, winProps.QV8_Garden_DoorModelAnswer, RuleSections.NotSet, "Garden", "Door Model")) = "Flat" Then
            sValue = "240"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(75758, rc, AssemblyID, , PartID, , BomHistoryActions.InsertArray, BomHistoryTargets.PartList, "240")
        End If

        oRule.SetMainProperties(67689, 0, 0, 390, 0, 0)
        ' Triple glazing overrides the door-model value; for example, a Flat door with triple
        ' glazing holds "600" before the grille additions.
        If CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_GlazingMethodAnswer", RuleVariableTypes.Answer, winProps.QV10_Glass_GlazingMethodAnswer, RuleSections.NotSet, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            sValue = "600"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(67689, rc, AssemblyID, , PartID, , BomHistoryActions.InsertArray, BomHistoryTargets.PartList, "600")
        End If


        ' AndAlso binds tighter than OrElse, so this holds when iGAI is neither 6 nor 7 and iGPI
        ' is 1, 2 or 20. Example: base "600" with iGAI 3 and iGPI 2 gives 780.
        If (gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7) AndAlso winProps.iGPI = 1 OrElse (gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7) AndAlso winProps.iGPI = 2 OrElse (gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7) AndAlso winProps.iGPI = 20 Then
            sValue = "180"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75759", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75759, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "180")
        End If

        ' Same iGAI exclusion, but for iGPI 5. Since iGPI cannot be both 5 and one of 1, 2 or 20,
        ' at most one of these two additions applies.
        If (gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7) AndAlso winProps.iGPI = 5 Then
            sValue = "120"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75761", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75761, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "120")
        End If

        oRule.SetMainProperties(75979, 0, 0, 390, 0, 0)
        ' Only iGAI 6 or 7, the values excluded above, can add 360, and only when the spacer bar
        ' answer is "Yes". So a call receives at most one of the 180, 120 and 360 additions.
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, gaProps.QV11_ga_SpacerBarIncludedAnswer, RuleSections.NotSet, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 6 _
          OrElse CSRuleVariableValue(oRule, New RuleVariable("QV11_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Answer, gaProps.QV11_ga_SpacerBarIncludedAnswer, RuleSections.NotSet, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 7 Then
            sValue = "360"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75979", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75979, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "360")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Dispatches by assembly number for the series group chosen in the entry method. The numbers
    ''' tested here do not overlap, so each call runs at most one child rule.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73901(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                ByVal rc As String, ByVal oRule As BOMRule, _
                                                ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                ByVal winProps As WindowInfo_WNPV390, _
                                                ByVal wsProps As WindowSetInfo_WNPV390, _
                                                ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                As String
        ' Assembly 137 passes through an Assembly answer check before any value is applied, while
        ' the other assemblies are forwarded on their number alone.
        If AssemblyID = 137 Then
            rc = GetWindowPartValue_Case390_R73932(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 126 Then
            rc = GetWindowPartValue_Case390_R73917(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 129 Then
            rc = GetWindowPartValue_Case390_R73902(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 127 OrElse AssemblyID = 128 Then
            rc = GetWindowPartValue_Case390_R73910(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If AssemblyID = 198 Then
            rc = GetWindowPartValue_Case390_R76118(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Forwards rc only for the three Assembly answers listed. Any other answer, including plain
    ''' "Knocked Down", returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73932(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                 ByVal winProps As WindowInfo_WNPV390, _
                                                 ByVal wsProps As WindowSetInfo_WNPV390, _
                                                 ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                 As String
        oRule.SetMainProperties(75891, 0, 0, 0, 0, 0)
        ' All three comparisons read the same question through oRule as it was set just above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.NotSet, "Unit Type", "Assembly")) = "Assembled" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.NotSet, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.NotSet, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)" Then
            rc = GetWindowPartValue_Case390_R75891(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Splits by product type and series, and the two tests never both pass. The first needs iPType
    ''' 24 with series 5, 4, 2 or 6, and the second needs series 19 or iPType 25 or 26. For example,
    ''' a type 24 unit in series 19 goes only to the second.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75891(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                 ByVal winProps As WindowInfo_WNPV390, _
                                                 ByVal wsProps As WindowSetInfo_WNPV390, _
                                                 ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                 As String
        If winProps.iPType = 24 AndAlso winProps.iSeriesID = 5 OrElse winProps.iPType = 24 AndAlso winProps.iSeriesID = 4 OrElse winProps.iPType = 24 AndAlso winProps.iSeriesID = 2 OrElse winProps.iPType = 24 AndAlso winProps.iSeriesID = 6 Then
            rc = GetWindowPartValue_Case390_R73934(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iPType = 25 OrElse winProps.iPType = 26 Then
            rc = GetWindowPartValue_Case390_R75834(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds width-based amounts: 210 when the first frame-width condition holds and 300 when the
    ''' second does. Each is tested on its own, so a unit meeting both conditions gets 510 added.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73934(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                 ByVal winProps As WindowInfo_WNPV390, _
                                                 ByVal wsProps As WindowSetInfo_WNPV390, _
                                                 ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                 As String
        Dim sValue As String = String.Empty
        Dim sngTemp As Single = 0
        Dim sngNew As Single = 0
        ' CustomCondition is evaluated at most once per winProps. The result is stored in
        ' CF_isCallFrameWidth07 and the NotSet flag is cleared, so later calls with the same
        ' winProps reuse the stored result.
        If winProps.CFNotSet_isCallFrameWidth07 Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        If winProps.CF_isCallFrameWidth07 Then
            sValue = "210"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75549", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(75549, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "210")
        End If

        ' Same caching as above with its own flag pair, so each width condition is cached
        ' independently of the other.
        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        If winProps.CF_isCallFrameWidth78 Then
            sValue = "300"
            If FormatAsSingle(rc, sngTemp) Then
                If FormatAsSingle(sValue, sngNew) Then
                    sngTemp += sngNew
                    rc = SingleToString(sngTemp)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73921", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(73921, rc, AssemblyID, , PartID, , BomHistoryActions.Add, BomHistoryTargets.PartList, "300")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Exactly one child runs: a series other than 19 goes to R75976 and series 19 goes to R75835.
    ''' So iPType 25 or 26 in any series other than 19 takes the first branch.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75834(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal gaProps As GrilleAppInfo_WNPV390, _
                                                 ByVal winProps As WindowInfo_WNPV390, _
                                                 ByVal wsProps As WindowSetInfo_WNPV390, _
                                                 ByVal oAttributes As BOMLookupRoutineAttributes) _
                                                 As String
        If winProps.iSeriesID <> 19 Then
            rc = GetWindowPartValue_Case390_R75976(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        If winProps.iSeriesID = 19 Then
            rc = GetWindowPartValue_Case390_R75835(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function

#End Region


#End Region

#Region "Specialization/Configuration"

#Region "Private"


#End Region

#Region "Public"


#End Region

#End Region

End Class
