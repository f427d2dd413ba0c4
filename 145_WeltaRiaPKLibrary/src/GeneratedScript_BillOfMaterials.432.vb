' Builds part-number strings for window product case 421 through a chain of rule steps. Each step
' either replaces the running string rc or appends a fragment to it, then logs the new rc to the
' BOM history under a rule number. Conditions combine three things: the product type and series ID
' on winProps, answers to configuration questions read through CSRuleVariableValue, and named
' custom conditions that are computed once and cached on winProps behind CFNotSet_ flags. R67559
' picks a prefix, appends a looked-up base color code and fixed letters, then passes rc to R72103
' or, for other door models, to R72100. R68840 starts a separate BH__ string and calls R68848 for
' series other than 19 and 24. Step order matters, because later replacements overwrite earlier
' ones and appended fragments are joined in call order.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Class WindowInfo_WNPC421"

    ''' <summary>
    ''' Derives the part number for rule 67559. rc arrives ByVal, so changes stay local until it is
    ''' returned. For a sliding door whose series is not 4, 5, 21 or 22, none of the three prefix
    ''' rules fires and the incoming rc is kept. Example: a sliding door in series 21 with
    ''' AcI1038CRen false gets SH__, the color code, V and BSS. Neither helper then appends
    ''' anything, because both require AcI1038CRen to be true for series 21.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case421_R67559(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC421, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim QV_SpecAns As String
        Dim tempResult As String = String.Empty
        QV_SpecAns = ""
        ' First prefix rule: a sliding door in series 5 or 21 whose AcI1038CRen condition is
        ' false. If the series is 5 and the condition is true, bCondition drops to False and the
        ' series-21 test below also fails, so SH__ is not set.
        Dim bCondition As Boolean = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 5)
        If bCondition Then
            ' CustomCondition runs only while the NotSet flag is still True. The result is then
            ' stored on winProps and the flag is cleared, so later AcI1038CRen checks read the
            ' stored value instead of evaluating again.
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then
            ' This is an assignment, not an append: it replaces whatever rc held. That is why the
            ' history entry uses Format_Target, while the &= steps below log Append_Target.
            tempResult = "SH__"
            rc = tempResult
            ' The logged value is rc after the change, and the fixed text is passed again as the
            ' last argument.
            AddHistoryLogEntryStandardValueRule(67552, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Format_Target, BomHistoryTargets.PartNumber, "SH__")
        End If
        ' Second prefix rule, RH__, covers three cases: any product that is not a sliding door, a
        ' sliding door in series 4 or 22, and a sliding door in series 5 or 21 with AcI1038CRen
        ' true. For sliding doors in series 4, 5, 21 and 22 it is the complement of the SH__ rule,
        ' so each of them ends up with exactly one of the two prefixes.
        bCondition = Not (winProps.iPType = ProductTypes.SlidingDoor)
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 4)
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then
            tempResult = "RH__"
            rc = tempResult
            AddHistoryLogEntryStandardValueRule(67553, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Format_Target, BomHistoryTargets.PartNumber, "RH__")
        End If
        ' Garden doors are not sliding doors, so they already received RH__ above. For series 5 or
        ' 21 this later assignment overwrites it with SH__, and the history shows both steps.
        ' Moving this rule before the RH__ rule would leave RH__ in place.
        bCondition = (winProps.iPType = ProductTypes.GardenDoor) AndAlso (winProps.iSeriesID = 5)
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.GardenDoor) AndAlso (winProps.iSeriesID = 21)
        End If
        If bCondition Then
            tempResult = "SH__"
            rc = tempResult
            AddHistoryLogEntryStandardValueRule(72467, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Format_Target, BomHistoryTargets.PartNumber, "SH__")
        End If
        ' Sets oRule's main properties to rule 67554 before CSRuleVariableValue reads through it,
        ' tying the variable read below to this rule. Each later rule section repeats this step
        ' with its own number.
        oRule.SetMainProperties(67554, 0, 0, 421, 0, 0)
        If True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The Base Color answer is resolved through the rule and then used as the key into
            ' lookup table 450. The resulting code is appended directly after the prefix, followed
            ' by the fixed letter V.
            QV_SpecAns = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Variable_Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookups, "Base Color", "Base Color"))
            ' DirectCast requires this instance to be a VSAPKLibrary at run time; otherwise it
            ' throws InvalidCastException.
            tempResult = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(QV_SpecAns, String.Empty, String.Empty, "450")
            rc &= tempResult
            ' The entry records rc after the looked-up code has been appended, under the lookup
            ' title rather than a fixed text.
            AddHistoryLogEntryLookupTableRule(67554, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "Slider PVC Base Color Code")
            tempResult = "V"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(67639, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "V")
        End If
        ' BSS uses the same test as the SH__ prefix rule. For sliding doors in series 5 or 21 the
        ' condition was already cached by that rule, so no new CustomCondition call happens here.
        bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 5)
        If bCondition Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bCondition Then
            tempResult = "BSS"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(67555, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "BSS")
        End If
        oRule.SetMainProperties(72103, 0, 0, 0, 0, 0)
        ' The Door Model answer is read up to four times, once per compared value, each time
        ' through CSRuleVariableValue after rule 72103 has been set on oRule. This test and the
        ' one for rule 72100 are exact logical negations, so for a stable answer only one of the
        ' two helpers extends rc.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Embossed") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Flat") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Cambered Top") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Round Top")) Then
            rc = GetWindowPartIDValue_Case421_R72103(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(72100, 0, 0, 0, 0, 0)
        ' Complement of the test above: any Door Model answer other than the four listed sends rc
        ' to R72100.
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Embossed")) AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Flat")) AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Cambered Top")) AndAlso (Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Variable_Question, winProps.QV4_Garden_DoorModelAnswer, RuleSections.Conditions, "Garden", "Door Model")) = "Round Top")) Then
            rc = GetWindowPartIDValue_Case421_R72100(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends BGS or BGSFX for rule 72103. Both suffixes share one product set: every non-sliding
    ''' door, plus sliding doors in series 4 or 22, or in series 5 or 21 with AcI1038CRen true.
    ''' AcI821Cfx then picks the suffix, false giving BGS and true giving BGSFX, so at most one is
    ''' appended. Sliding doors in other series, or in series 5 or 21 with AcI1038CRen false, get
    ''' neither.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case421_R72103(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC421, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempResult As String = String.Empty
        ' For a non-sliding door the result depends only on AcI821Cfx. When AcI821Cfx is true,
        ' bCondition becomes False and the series tests below run, but each of them also ends in
        ' Not AcI821Cfx and so stays False.
        Dim bCondition As Boolean = Not (winProps.iPType = ProductTypes.SlidingDoor)
        If bCondition Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            bCondition = Not winProps.CF_AcI821Cfx
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 4
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        ' Series 5 needs two custom conditions. AcI1038CRen is checked first, and AcI821Cfx is
        ' consulted only if it passes, so a false AcI1038CRen decides the result without touching
        ' AcI821Cfx.
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        ' rc is extended rather than replaced, so BGS follows whatever the caller has already
        ' assembled.
        If bCondition Then
            tempResult = "BGS"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(72102, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "BGS")
        End If
        ' BGSFX mirrors the BGS test with AcI821Cfx no longer negated. Example: a sliding door in
        ' series 22 with AcI821Cfx true fails the BGS test but passes here at the series-22 step,
        ' so rc gains BGSFX.
        bCondition = Not (winProps.iPType = ProductTypes.SlidingDoor)
        If bCondition Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            bCondition = winProps.CF_AcI821Cfx
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 4
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If bCondition Then
            tempResult = "BGSFX"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(72101, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "BGSFX")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule 72100 uses the same two-part test as R72103, but both halves append the same BSM.
    ''' AcI821Cfx only decides whether the step is logged as rule 67556 or 88354. In effect BSM is
    ''' appended once for every non-sliding door, for sliding doors in series 4 or 22, and for
    ''' sliding doors in series 5 or 21 with AcI1038CRen true.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case421_R72100(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC421, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempResult As String = String.Empty
        Dim bCondition As Boolean = Not (winProps.iPType = ProductTypes.SlidingDoor)
        If bCondition Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            bCondition = Not winProps.CF_AcI821Cfx
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 4
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = Not winProps.CF_AcI821Cfx
            End If
        End If
        If bCondition Then
            tempResult = "BSM"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(67556, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "BSM")
        End If
        ' Second BSM rule, logged as 88354. It covers the same product set as the first but
        ' requires AcI821Cfx true, so the two conditions cannot both hold and BSM is never
        ' doubled.
        bCondition = Not (winProps.iPType = ProductTypes.SlidingDoor)
        If bCondition Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            bCondition = winProps.CF_AcI821Cfx
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 4
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 22
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 5
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.iSeriesID = 21
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI821Cfx Then
                    winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI821Cfx = False
                End If
                bCondition = winProps.CF_AcI821Cfx
            End If
        End If
        If bCondition Then
            tempResult = "BSM"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(88354, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "BSM")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds a separate part number that starts over from BH__ and discards the rc passed in.
    ''' Example: series 19 with base color White #141 yields BH__WVWHH-3. Series 7 with Cream White
    ''' #137 yields BH__CVWHS- followed by the GETCURRENTAINST804 value. Either string may then be
    ''' extended by R80453.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case421_R68840(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC421, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempResult As String = String.Empty
        ' Not initialised, so it starts as False; its first assignment is at the lock-type rule.
        Dim bCondition As Boolean
        ' Unconditional rule: BH__ replaces rc and is logged with Format_Target, like the other
        ' replacements.
        If True Then
            tempResult = "BH__"
            rc = tempResult
            AddHistoryLogEntryStandardValueRule(68839, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Format_Target, BomHistoryTargets.PartNumber, "BH__")
        End If
        oRule.SetMainProperties(68841, 0, 0, 421, 0, 0)
        ' Each color rule sets its own rule number on oRule before reading the Base Color answer.
        ' Only these two colors add a letter; any other answer adds nothing between BH__ and VWH.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Variable_Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Conditions, "Base Color", "Base Color")) = "White #141") Then
            tempResult = "W"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68841, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "W")
        End If
        oRule.SetMainProperties(68842, 0, 0, 421, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Variable_Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Conditions, "Base Color", "Base Color")) = "Cream White #137") Then
            tempResult = "C"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68842, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "C")
        End If
        ' VWH is appended for every product, after any color letter.
        If True Then
            tempResult = "VWH"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68843, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "VWH")
        End If
        ' Series 19 and 24 get H-3 below. Every other series gets S here and then the dash and
        ' custom value from R68848. The two series tests are exact complements, so each product
        ' gets exactly one of the two endings.
        If (Not (winProps.iSeriesID = 19)) AndAlso (Not (winProps.iSeriesID = 24)) Then
            tempResult = "S"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68844, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "S")
        End If
        If ((winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24)) Then
            tempResult = "H"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68845, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "H")
            tempResult = "-3"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(86560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "-3")
        End If
        ' This call sits after the H block, yet S and the R68848 text still end up adjacent,
        ' because the H block never runs for these series.
        If (Not (winProps.iSeriesID = 19)) AndAlso (Not (winProps.iSeriesID = 24)) Then
            rc = GetWindowPartIDValue_Case421_R68848(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(80453, 0, 0, 0, 0, 0)
        ' Lift & Slide Handle alone is not enough: the AcI631Cmo custom condition must also hold.
        ' That condition is evaluated, and then cached on winProps, only when the lock type
        ' matches.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Variable_Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Conditions, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If bCondition Then
            ' R80453 receives the finished BH__ string, and its return value replaces rc.
            rc = GetWindowPartIDValue_Case421_R80453(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends a dash and then the text returned by the GETCURRENTAINST804 custom BOM value. Each
    ''' append gets its own history entry, so the log shows rc both before and after the custom
    ''' value is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case421_R68848(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC421, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempResult As String = String.Empty
        If True Then
            tempResult = "-"
            rc &= tempResult
            AddHistoryLogEntryStandardValueRule(68847, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "-")
            ' The value is computed by the custom routine from oAttributes rather than being fixed
            ' text. That is why it is logged through AddHistoryLogEntryCustomFunctionRule under
            ' rule 68846 instead of the standard-value logger.
            tempResult = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= tempResult
            AddHistoryLogEntryCustomFunctionRule(68846, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append_Target, BomHistoryTargets.PartNumber, "GETCURRENTAINST804")
        End If
        Return rc
    End Function

#End Region

End Class
