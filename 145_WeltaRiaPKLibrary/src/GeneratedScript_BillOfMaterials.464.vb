' Builds part ID strings for window BOM rule case 286. Each method runs a fixed list of records in
' order, and each record either replaces the working string rc with a prefix or appends a fragment
' to it. A record fires depending on the assembly ID, the window series, the base product type, or
' answers read through CSRuleVariableValue. Every method takes rc by value and returns the new
' string, so callers must assign the result back, as the nested calls here do. Custom conditions
' are cached on winProps: CustomCondition runs only while the matching CFNotSet flag is True, then
' the flag is cleared so later records reuse the stored CF value.
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.DataAccess.Interface
Imports System.Data.OleDb
Imports WeltaRia

Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the ID for assemblies 130, 131 and 132 as a prefix, a base colour lookup, then
    ''' assembly-specific suffixes. For example, with lookup result L: assembly 130 with lock type
    ''' "Mortise One Point" and a true AcI631Cmo condition gives "RV__" &amp; L &amp; "P1PSF".
    ''' Assembly 131 gives "SV__" &amp; L &amp; "PPSSFX", and 132 gives "RV__" &amp; L &amp;
    ''' "#MSRM-R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73684(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        Dim RepStr As String
        Dim bTmpBool As Boolean

        RepStr = ""
        'Record: 86998
        bTmpBool = (AssemblyID <> 131)
        ' Records 86998 and 86999 test opposite conditions on assembly 131, so exactly one of them
        ' replaces the incoming rc. Whatever the caller passed in is therefore always discarded
        ' here.
        If bTmpBool Then
            tempStr = "RV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(86998, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RV__")
        End If

        'Record: 86999
        bTmpBool = (AssemblyID = 131)
        If bTmpBool Then
            tempStr = "SV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(86999, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "SV__")
        End If

        'Record: 73686
        oRule.SetMainProperties(73686, 0, 0, 286, 0, 0)

        bTmpBool = True
        ' The condition is forced to True, so the colour lookup is appended for every assembly. It
        ' lands directly after the prefix, which is why it must run after the two set records.
        If bTmpBool Then

            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The base colour answer read from winProps becomes the key for the lookup below;
            ' oRule was just set to record 73686 and lookup 386/450, so this read is tied to that
            ' record.
            RepStr = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Table, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            ' The attribute code "450" matches the second argument passed to SetLookupProperties.
            ' Whatever string comes back is appended to rc unchanged.
            tempStr = DataAccess.LookupAttribute(RepStr, String.Empty, String.Empty, "450")
            rc &= tempStr

            ' The lookup entry is logged through the lookup-table variant of the history call,
            ' with the lookup's description in place of a literal value.
            AddHistoryLogEntryLookupTableRule(73686, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        'Record: 73687
        bTmpBool = (AssemblyID = 132)
        If bTmpBool Then
            tempStr = "#MSR"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73687, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "#MSR")
        End If

        'Record: 73695
        bTmpBool = (AssemblyID = 130) OrElse (AssemblyID = 131)
        If bTmpBool Then
            tempStr = "P"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73695, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "P")
        End If

        'Record: 73696
        oRule.SetMainProperties(73696, 0, 0, 286, 0, 0)

        ' AndAlso means the lock type answer is read only when the assembly is 130. For any other
        ' assembly, bTmpBool stays False and the custom condition below is never evaluated.
        bTmpBool = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Table, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.General, "Hardware", "Lock Type")) = "Mortise One Point")
        If bTmpBool Then
            ' AcI631Cmo is computed lazily on first need and cached on winProps. Record 73697
            ' reuses the stored result instead of calling CustomCondition again.
            If winProps.CFNotSet_AcI631Cmo = True Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If

            ' The final decision is the cached custom condition, so "1" is appended only when the
            ' assembly, the lock type and the condition all hold.
            bTmpBool = winProps.CF_AcI631Cmo
        End If

        If bTmpBool Then
            tempStr = "1"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73696, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "1")
        End If

        'Record: 73697
        oRule.SetMainProperties(73697, 0, 0, 286, 0, 0)

        ' Same test as record 73696 but for "Mortise Two Point". A single lock type answer cannot
        ' equal both strings, so at most one of "1" and "2" is appended.
        bTmpBool = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Table, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.General, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bTmpBool Then
            If winProps.CFNotSet_AcI631Cmo = True Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If

            bTmpBool = winProps.CF_AcI631Cmo
        End If

        If bTmpBool Then
            tempStr = "2"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73697, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "2")
        End If

        'Record: 86996
        bTmpBool = (AssemblyID = 130)
        ' Records 86996 and 86997 append different suffixes for assemblies 130 and 131. Both
        ' follow the "P" appended by record 73695, giving "PPSF" or "PPSSFX" after the colour
        ' code.
        If bTmpBool Then
            tempStr = "PSF"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86996, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PSF")
        End If

        'Record: 86997
        bTmpBool = (AssemblyID = 131)
        If bTmpBool Then
            tempStr = "PSSFX"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86997, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PSSFX")
        End If

        'Record: 86386
        bTmpBool = (AssemblyID = 132)
        ' One condition drives three appends, each logged under its own record number (86386,
        ' 86771, 87058). Assembly 132 therefore ends with "M-R", and the history shows rc growing
        ' one step at a time.
        If bTmpBool Then
            tempStr = "M"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86386, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "M")
            tempStr = "-"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86771, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "-")
            tempStr = "R"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(87058, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "R")
        End If

        ' rc was received ByVal, so this return value is the only way the built string reaches the
        ' caller.
        Return rc

    End Function

    ''' <summary>
    ''' Builds the ID for assemblies 130, 131, 172 and 173, and for series 21 and 22 it also calls
    ''' R89843 in the middle. For example, with lookup result L: assembly 173 in series 21 gives
    ''' "SV__" &amp; L &amp; "PPSSMO-SO-H3", and assembly 131 gives "RV__" &amp; L &amp; "#MSRF-L".
    ''' Assembly 172 gives "RV__" &amp; L &amp; "#MSRM-R", and 130 gives "RV__" &amp; L &amp;
    ''' "PPSF".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73558(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        Dim RepStr As String
        Dim bTmpBool As Boolean

        RepStr = ""
        'Record: 73557
        bTmpBool = (AssemblyID = 173)
        ' Records 73557 and 73560 split on assembly 173 with opposite tests, so rc is always
        ' replaced by one of the two prefixes.
        If bTmpBool Then
            tempStr = "SV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(73557, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "SV__")
        End If

        'Record: 73560
        bTmpBool = (AssemblyID <> 173)
        If bTmpBool Then
            tempStr = "RV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(73560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RV__")
        End If

        'Record: 73562
        oRule.SetMainProperties(73562, 0, 0, 286, 0, 0)

        bTmpBool = True
        ' The lookup runs unconditionally, the same way as in R73684, and its result follows the
        ' prefix directly.
        If bTmpBool Then

            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            RepStr = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Table, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            tempStr = DataAccess.LookupAttribute(RepStr, String.Empty, String.Empty, "450")
            rc &= tempStr

            AddHistoryLogEntryLookupTableRule(73562, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        'Record: 73563
        bTmpBool = (AssemblyID <> 130) AndAlso (AssemblyID <> 173)
        ' Records 73563 and 86542 are complementary. Assemblies 130 and 173 get "P", and every
        ' other assembly gets "#MSR".
        If bTmpBool Then
            tempStr = "#MSR"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73563, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "#MSR")
        End If

        'Record: 86542
        bTmpBool = (AssemblyID = 130) OrElse (AssemblyID = 173)
        If bTmpBool Then
            tempStr = "P"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86542, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "P")
        End If

        'Record: 73571
        bTmpBool = (AssemblyID = 173)
        If bTmpBool Then
            tempStr = "PSS"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73571, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PSS")
        End If

        'Record: 73573
        bTmpBool = (AssemblyID = 130)
        If bTmpBool Then
            tempStr = "PSF"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73573, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PSF")
        End If

        ' This append has no record comment and logs under record 86538. It runs after "PSS", so
        ' assembly 173 carries "PSSMO-SO" before any series suffix.
        bTmpBool = (AssemblyID = 173)
        If bTmpBool Then
            tempStr = "MO-SO"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(86538, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MO-SO")
        End If

        ' The call sits after "MO-SO" and before the "F-" record, so any "-H3" it adds lands right
        ' after "MO-SO". Because R89843 appends only for assembly 173, for other assemblies in
        ' series 21 or 22 it returns rc unchanged.
        bTmpBool = (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22)
        If bTmpBool Then
            rc = GetWindowPartIDValue_Case286_R89843(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Record: 73577
        bTmpBool = (AssemblyID = 131)
        ' Assembly 131 receives "F-" here and "L" in record 73584 further down. Records for other
        ' assemblies sit between them but cannot fire for 131, so 131 ends with "F-L".
        If bTmpBool Then
            tempStr = "F-"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73577, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "F-")
        End If

        'Record: 73579
        bTmpBool = (AssemblyID = 172)
        ' Assembly 172 gets "M" and "-" here and "R" in record 73586, ending with "M-R". The two
        ' appends in this block are logged as separate records, 73579 and 73581.
        If bTmpBool Then
            tempStr = "M"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73579, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "M")
            tempStr = "-"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73581, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "-")
        End If

        'Record: 73584
        bTmpBool = (AssemblyID = 131)
        If bTmpBool Then
            tempStr = "L"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73584, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "L")
        End If

        'Record: 73586
        bTmpBool = (AssemblyID = 172)
        If bTmpBool Then
            tempStr = "R"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(73586, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "R")
        End If

        ' The returned value includes anything R89843 appended, because its result was assigned
        ' back to rc before the later records ran.
        Return rc

    End Function

    ''' <summary>
    ''' Appends "-H3" only for assembly 173 and otherwise returns rc as received. Its caller invokes
    ''' it only for series 21 or 22, so both conditions must hold.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89843(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        Dim bTmpBool As Boolean

        'Record: 89842
        bTmpBool = (AssemblyID = 173)
        If bTmpBool Then
            tempStr = "-H3"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(89842, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "-H3")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Builds the ID from the window series rather than the assembly ID. Series 5 and 21 get "SV__"
    ''' &amp; L &amp; "PPSSFX", and series 4 and 22 get "RV__" &amp; L &amp; "PPSF", where L is the
    ''' colour lookup result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R72440(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        Dim RepStr As String
        Dim bTmpBool As Boolean

        RepStr = ""
        'Record: 72439
        bTmpBool = (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21)
        ' The two set records cover only series 4, 5, 21 and 22. For any other series, rc keeps
        ' the caller's value, and the lookup result is appended to it without a prefix.
        If bTmpBool Then
            tempStr = "SV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(72439, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "SV__")
        End If

        'Record: 72441
        bTmpBool = (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 22)
        If bTmpBool Then
            tempStr = "RV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(72441, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RV__")
        End If

        'Record: 72444
        oRule.SetMainProperties(72444, 0, 0, 286, 0, 0)

        bTmpBool = True
        If bTmpBool Then

            ' The lookup is configured and logged under record 72444 but is otherwise the same as
            ' in the other two builders.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            RepStr = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Table, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            tempStr = DataAccess.LookupAttribute(RepStr, String.Empty, String.Empty, "450")
            rc &= tempStr

            AddHistoryLogEntryLookupTableRule(72444, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
        End If

        'Record: 72445
        bTmpBool = (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21)
        ' Each suffix record uses the same series test as its prefix record, so "SV__" always
        ' pairs with "PPSSFX" and "RV__" with "PPSF".
        If bTmpBool Then
            tempStr = "PPSSFX"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(72445, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PPSSFX")
        End If

        'Record: 72461
        bTmpBool = (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 22)
        If bTmpBool Then
            tempStr = "PPSF"
            rc &= tempStr
            AddHistoryLogEntryStandardValueRule(72461, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PPSF")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Sets a prefix from the series, then hands off by base product type. Sliders go to R83859;
    ''' single-hung and double-hung windows go to R83860.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83844(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim tempStr As String = String.Empty
        Dim bTmpBool As Boolean

        'Record: 83843
        bTmpBool = (winProps.iSeriesID = 1)
        ' Only series 1 and 18 replace rc. For other series, the incoming rc passes to the
        ' product-type routines unchanged.
        If bTmpBool Then
            tempStr = "TV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(83843, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "TV__")
        End If

        'Record: 83961
        bTmpBool = (winProps.iSeriesID = 18)
        If bTmpBool Then
            tempStr = "LV__"
            rc = tempStr
            AddHistoryLogEntryStandardValueRule(83961, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "LV__")
        End If

        'Record: 83859
        bTmpBool = (winProps.iBasePType = ProductTypes.Slider)
        ' Sliders and hung types are separate ProductTypes values, so at most one of the two
        ' delegate calls runs.
        If bTmpBool Then
            rc = GetWindowPartIDValue_Case286_R83859(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Record: 83860
        bTmpBool = (winProps.iBasePType = ProductTypes.SingleHung) OrElse (winProps.iBasePType = ProductTypes.DoubleHung)
        ' The returned string is assigned back to rc, so the result of R83860 is what this method
        ' returns.
        If bTmpBool Then
            rc = GetWindowPartIDValue_Case286_R83860(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Runs two condition chains that each decide whether to call a further routine: R83846 for the
    ''' first, R83851 for the second. In the first chain, a "Left" answer is paired with the
    ''' SliderLeft condition and "Right" with SliderRight; the second chain swaps the pairings.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R83859(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bTmpBool As Boolean

        'Record: 83846
        oRule.SetMainProperties(83846, 0, 0, 0, 0, 0)

        ' Each test below runs only while bTmpBool is still False, which gives OR semantics across
        ' the three screen answers. The first answer and condition that hold stop the chain.
        bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Table, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Left")
        If bTmpBool Then
            ' The SliderLeft and SliderRight conditions are cached on winProps just like
            ' AcI631Cmo. They are computed only when a matching Left or Right answer is found, and
            ' reused by every later test.
            If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
            End If

            bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
        End If

        ' A "Left" answer whose condition came back False leaves bTmpBool False, so the chain
        ' moves on to the "Right" test of the same question.
        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Table, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
            End If

        End If

        ' The Luma Panel Setup answer is checked only if neither screen side pairing matched,
        ' using the same Left/Right-to-condition pairing.
        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Table, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.General, "Screen", "Luma Panel Setup")) = "Left")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Table, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.General, "Screen", "Luma Panel Setup")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
            End If

        End If

        ' The 2Plus2 Panel Setup answer is the last alternative. If it also fails, bTmpBool stays
        ' False and R83846 is skipped.
        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Table, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.General, "Screen", "2Plus2 Panel Setup")) = "Left")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Table, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.General, "Screen", "2Plus2 Panel Setup")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
            End If

        End If

        ' rc is passed through unchanged and replaced by whatever R83846 returns. When no pairing
        ' matched, the string from the caller is kept.
        If bTmpBool Then
            rc = GetWindowPartIDValue_Case286_R83846(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        'Record: 83851
        oRule.SetMainProperties(83851, 0, 0, 0, 0, 0)

        ' This chain mirrors the first one with the conditions swapped. For example, screen side
        ' "Left" now qualifies only when the cached SliderRight condition is True.
        bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Table, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Left")
        If bTmpBool Then
            ' If the first chain already evaluated SliderRight, its cached value is reused here
            ' and CustomCondition is not called a second time.
            If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
            End If

            bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.Table, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.General, "Screen", "Screen Side")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Table, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.General, "Screen", "Luma Panel Setup")) = "Left")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Table, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.General, "Screen", "Luma Panel Setup")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Table, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.General, "Screen", "2Plus2 Panel Setup")) = "Left")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderRight = True Then
                    winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderRight
            End If

        End If

        If Not bTmpBool Then
            bTmpBool = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Screen_2Plus2PanelSetupAnswer", RuleVariableTypes.Table, winProps.QV13_Screen_2Plus2PanelSetupAnswer, RuleSections.General, "Screen", "2Plus2 Panel Setup")) = "Right")
            If bTmpBool Then
                If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = True Then
                    winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
                End If

                bTmpBool = winProps.CF_DoesAssemblyNameContainSliderLeft
            End If

        End If

        ' The two chains are independent, so both R83846 and R83851 can run, in that order, with
        ' the second receiving the first's result.
        If bTmpBool Then
            rc = GetWindowPartIDValue_Case286_R83851(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' The result reflects every routine that ran; when neither chain matched, it is the
        ' caller's rc unchanged.
        Return rc

    End Function

End Class
