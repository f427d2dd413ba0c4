' Builds part ID strings for bill-of-materials window parts, with one top-level routine per part
' case. Each top-level routine takes a window, assembly ID and part ID and sets up a BOMRule from
' the window's wrapping and grille app. It then returns a string made by setting, appending or
' prepending literal fragments, lookup-table results or named custom BOM values. Routines with an
' _R suffix take the running rc by value and return the new value, so the caller must assign the
' result back. Custom-condition results are cached on the per-call WindowInfo object, so a
' condition is evaluated at most once per call. A Set step replaces the value, so the order of
' rule blocks decides what is returned.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "COMPONENT ID VALUE ROUTINE DEFINITIONS"

    ''' <summary>
    ''' Ignores the incoming rc and returns the literal "TH__PRWDB", logging the Set. The oRule and
    ''' winProps parameters are not read here.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case281_R67780(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC281) As String

        ' curValue holds the fragment this rule contributes; rc holds the accumulated part ID.
        Dim curValue As String = String.Empty

        ' The condition is constant, so every call sets the value.
        If (True) Then

            curValue = "TH__PRWDB"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(67779, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "TH__PRWDB")

        End If

        ' rc is a ByVal copy, so the caller only sees the change if it assigns the return value.
        Return rc

    End Function


    ''' <summary>
    ''' Returns the fixed part ID "HSCREWTNUT1ZN" for any window; the BOMRule context is built but
    ''' nothing in this case reads it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case23(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        ' SourceWindow must not be Nothing, because reading ParentWrapping on Nothing throws a
        ' NullReferenceException before any rule runs.
        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        ' oRule carries the window, wrapping and grille app so that rule-variable reads in cases
        ' that use it can resolve question answers against this window.
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean


        '--START R88175|First line starting == "HSCREWTNUT1ZN"
        curValue = String.Empty
        ' The rule has no condition, so test is fixed at True.
        test = True

        If (test) Then

            curValue = "HSCREWTNUT1ZN"
            rc = curValue

            ' The history entry is written after rc changes, so it records the value as it stands
            ' after this rule, tagged with the rule number, the Set action and the source literal.
            Me.AddHistoryLogEntryStandardValueRule(88175, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HSCREWTNUT1ZN")

        End If
        '--END R88175

        Return rc

    End Function


    ''' <summary>
    ''' Returns the fixed part ID "HSCREWHNG-ZC-0.75" for any window, logging one Set entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case34(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean


        '--START R88174|First line starting == "HSCREWHNG-ZC-0.75"
        curValue = String.Empty
        ' The rule is unconditional, so the literal is always applied.
        test = True

        If (test) Then

            curValue = "HSCREWHNG-ZC-0.75"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(88174, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HSCREWHNG-ZC-0.75")

        End If
        '--END R88174

        Return rc

    End Function


    ''' <summary>
    ''' Builds the part ID as the prefix "HSTKPLATE-" followed by a code looked up in table 392,
    ''' keyed by the window's hinge type answer. For example, a lookup result of WH gives
    ''' "HSTKPLATE-WH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case58(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean
        ' winProps exposes this case's question answers for the window, including the hinge type
        ' answer used as the lookup key.
        Dim winProps As New WindowInfo_WNPC58(window)
        Dim oLookupCtrl As String


        '--START R56295|First line starting == "HSTKPLATE-"
        curValue = String.Empty
        ' oLookupCtrl will hold the lookup key read from the question answer.
        oLookupCtrl = ""
        test = True

        If (test) Then

            ' The prefix is set first; the lookup result is appended to it below.
            curValue = "HSTKPLATE-"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(56295, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HSTKPLATE-")
            '= 392|Find Hardware Hinge Color Code=345|QV2_Hardware_HingeTypeAnswer|Control of Hardware||Hardware,Hinge Type
            oRule.SetMainProperties(56296, 0, 0, 58, 0, 0)
            ' SetMainProperties and SetLookupProperties load oRule with the rule number, case
            ' number and lookup-table numbers that match the lookup call and history entry that
            ' follow.
            oRule.SetLookupProperties(345, 392, "Hardware Hinge Color Code")
            ' CSRuleVariableValue reads the hinge type answer in the context of oRule, and that
            ' answer becomes the key for the table lookup.
            oLookupCtrl = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_HingeTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Hardware_HingeTypeAnswer, RuleSections.ASASearchPanel, "Hardware", "Hinge Type"))
            ' DirectCast needs this instance to be a VSAPKLibrary at run time, otherwise it throws
            ' InvalidCastException. The table number "392" matches the one given to
            ' SetLookupProperties.
            curValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(oLookupCtrl, String.Empty, String.Empty, "392")
            ' Appending an empty lookup result leaves rc as the bare prefix "HSTKPLATE-".
            rc += curValue

            ' This is logged as an Append against the lookup rule, and the entry records the
            ' combined value.
            Me.AddHistoryLogEntryLookupTableRule(56296, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Hardware Hinge Color Code")

        End If
        '--END R56295

        Return rc

    End Function


    ''' <summary>
    ''' Chooses between two rule groups by whether the base product type contains "Sliding",
    ''' ignoring case. The two tests are exact opposites, so exactly one group runs. A Nothing or
    ''' empty sBasePType counts as not containing it and goes to the R70330 group.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case76(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean
        Dim winProps As New WindowInfo_WNPC76(window)
        ' oAttributes gives the window and assembly to the named custom values and conditions
        ' evaluated in the sub-routines.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--START R70328|If BasePType contains "Sliding"
        test = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        If (test) Then

            ' rc is still empty here; the sub-routine's return value becomes the result.
            rc = GetWindowPartIDValue_Case76_R70328(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R70328

        '--START R70330|If BasePType doesn't contain "Sliding"
        test = (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))

        ' This test repeats the previous check negated, so it is True exactly when the R70328
        ' branch was skipped.
        If (test) Then

            rc = GetWindowPartIDValue_Case76_R70330(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R70330

        Return rc

    End Function


    ''' <summary>
    ''' Runs three steps in order. First it sets rc to the custom value GETCURRENTAINST799. Then,
    ''' for Prime LowE glass with the "Double - Sealed Unit" glazing method, R90448 may prepend
    ''' "PTO". Finally, if the custom condition AcI799Cpto holds, it replaces everything with
    ''' "PTO_GLASS". For example, a custom value ABC gives "ABC", then "PTOABC", then "PTO_GLASS"
    ''' when all three apply.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case76_R70328(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC76, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R68016|First line starting == "GETCURRENTAINST799"
        curValue = String.Empty
        ' This first rule is unconditional, so rc is always replaced by the custom value and any
        ' incoming rc is discarded.
        test = True

        If (test) Then

            ' CustomBOMValue evaluates the named custom function against the window attributes and
            ' returns its string.
            curValue = CustomBOMValue("GETCURRENTAINST799", New CustomBOMValueParam(oAttributes))
            rc = curValue

            Me.AddHistoryLogEntryCustomFunctionRule(68016, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST799")

        End If
        '--END R68016

        '--START R90448|Glass
        oRule.SetMainProperties(90448, 0, 0, 0, 0, 0)

        '..If Glass Type Answer = "Prime LowE" and Glazing Method Answer = "Double - Sealed Unit"
        test = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Shape, "Glass", "Glass Type")) = "Prime LowE") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.Shape, "Glass", "Glazing Method")) = "Double - Sealed Unit")
        ' AndAlso short-circuits, so the glazing method answer is not read when the glass type is
        ' not "Prime LowE". SetMainProperties above ties these reads to rule 90448.
        If (test) Then

            ' R90448 receives the custom value built so far and returns it either unchanged or
            ' with "PTO" prepended.
            rc = GetWindowPartIDValue_Case76_R90448(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R90448

        '--START R68043|If Custom Condition 'AcI799Cpto' is True
        If (winProps.CFNotSet_AcI799Cpto) Then

            ' The condition is evaluated only while its CFNotSet flag is set. Clearing the flag
            ' caches the result on winProps, so later routines in the same call reuse it instead
            ' of evaluating it again.
            winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI799Cpto = False

        End If

        ' test reads the cached result, which holds a value whether it was computed just now or
        ' earlier.
        test = winProps.CF_AcI799Cpto
        If (test) Then

            ' This is a Set, so it discards the custom value and any "PTO" prefix added above.
            curValue = "PTO_GLASS"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(68043, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PTO_GLASS")

        End If
        '--END R68043

        Return rc

    End Function


    ''' <summary>
    ''' Prepends "PTO" when the custom condition ISINSTEND799|-366 is true and IsInstLength799&gt;13
    ''' is false. Otherwise rc is returned as it came in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case76_R90448(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC76, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--If Custom Condition 'ISINSTEND799|-366' is True
        If (winProps.CFNotSet_ISINSTEND799366) Then

            ' This condition's result is cached on winProps through its CFNotSet flag, the same
            ' way as the other custom conditions.
            winProps.CF_ISINSTEND799366 = CustomCondition("ISINSTEND799|-366", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ISINSTEND799366 = False

        End If

        ' If this is False, the nested block is skipped and test stays False, so the length
        ' condition is never evaluated or cached on this path.
        test = winProps.CF_ISINSTEND799366
        If (test) Then

            '--If Custom Condition 'IsInstLength799>13' is False
            '..(neither condition set has more than one condition, so do not parenthesize)
            If (winProps.CFNotSet_IsInstLength79913) Then

                winProps.CF_IsInstLength79913 = CustomCondition("IsInstLength799>13", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength79913 = False

            End If

            ' test is reused to hold the combined result: first condition true and length
            ' condition false.
            test = (Not winProps.CF_IsInstLength79913)

        End If

        If (test) Then

            '--START R90447|First line prepended to existing value
            curValue = "PTO"
            ' Prepending, not appending: an incoming "ABC" becomes "PTOABC". An empty incoming rc
            ' gives just "PTO".
            rc = curValue & rc

            ' The Concatenate_left action records that the fragment went on the front of the
            ' value.
            Me.AddHistoryLogEntryStandardValueRule(90447, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenate_left, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PTO")
            '--END R90447

        End If

        Return rc

    End Function


    ''' <summary>
    ''' If the custom condition AcI873CMTO holds, sets rc to the custom value GETCURRENTAINST874.
    ''' Otherwise it returns rc unchanged, which is the empty string passed from the caller.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case76_R70330(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC76, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R70329|If Custom Condition 'AcI873CMTO' is True
        If (winProps.CFNotSet_AcI873CMTO) Then

            ' The result is cached on winProps so a later check of AcI873CMTO in the same call
            ' does not evaluate it again.
            winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI873CMTO = False

        End If

        test = winProps.CF_AcI873CMTO
        If (test) Then

            curValue = CustomBOMValue("GETCURRENTAINST874", New CustomBOMValueParam(oAttributes))
            rc = curValue

            Me.AddHistoryLogEntryCustomFunctionRule(70329, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST874")

        End If
        '--END R70329

        Return rc

    End Function


    ''' <summary>
    ''' Returns the fixed part ID "AGRILLJOINT" for any window, logging one Set entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case105(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean


        '--START R70638|First line starting == "AGRILLJOINT"
        curValue = String.Empty
        ' Unconditional rule, so the literal is always used.
        test = True

        If (test) Then

            curValue = "AGRILLJOINT"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(70638, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "AGRILLJOINT")

        End If
        '--END R70638

        Return rc

    End Function


    ''' <summary>
    ''' Same split as the Case76 routine, using this case's WindowInfo type. Windows whose
    ''' sBasePType contains "Sliding", ignoring case, go to R70331, and all others, including an
    ''' empty type, go to R70333.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case75(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean
        Dim winProps As New WindowInfo_WNPC75(window)
        ' oAttributes is shared by both branches for their custom values and conditions.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--START R70331|If BasePType contains "Sliding"
        test = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        If (test) Then

            ' rc starts empty; the branch result replaces it.
            rc = GetWindowPartIDValue_Case75_R70331(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R70331

        '--START R70333|If BasePType doesn't contain "Sliding"
        test = (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))

        ' This test is the negation of the first, so exactly one of the two branches runs.
        If (test) Then

            rc = GetWindowPartIDValue_Case75_R70333(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R70333

        Return rc

    End Function


    ''' <summary>
    ''' Follows the same order as R70328: set the custom value GETCURRENTAINST798, adjust it for
    ''' "Prime LowE" glass through R90450, then replace it with "PTO_GLASS" if AcI799Cpto holds.
    ''' Unlike the Case76 version, the glass test does not check the glazing method.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case75_R70331(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC75, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R68018|First line starting == "GETCURRENTAINST798"
        curValue = String.Empty
        ' The first rule is unconditional, so any incoming rc is overwritten.
        test = True

        If (test) Then

            curValue = CustomBOMValue("GETCURRENTAINST798", New CustomBOMValueParam(oAttributes))
            rc = curValue

            Me.AddHistoryLogEntryCustomFunctionRule(68018, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST798")

        End If
        '--END R68018

        '--START R90450|Glass
        oRule.SetMainProperties(90450, 0, 0, 0, 0, 0)

        '..If Glass Type Answer = "Prime LowE"
        test = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.Shape, "Glass", "Glass Type")) = "Prime LowE")
        ' Only the glass type answer is compared here, so any glazing method passes.
        If (test) Then

            rc = GetWindowPartIDValue_Case75_R90450(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R90450

        '--START R68042|If Custom Condition 'AcI799Cpto' is True
        If (winProps.CFNotSet_AcI799Cpto) Then

            ' The result is cached through the CFNotSet flag, so AcI799Cpto is evaluated at most
            ' once per winProps.
            winProps.CF_AcI799Cpto = CustomCondition("AcI799Cpto", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI799Cpto = False

        End If

        test = winProps.CF_AcI799Cpto
        If (test) Then

            curValue = "PTO_GLASS"
            ' This Set replaces the custom value and any "PTO" added by R90450.
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(68042, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PTO_GLASS")

        End If
        '--END R68042

        Return rc

    End Function


    ''' <summary>
    ''' Appends "PTO" when ISINSTEND798|-Di89 is true and IsInstLength798&gt;13 is false. The Case76
    ''' counterpart prepends instead.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case75_R90450(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC75, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--If Custom Condition 'ISINSTEND798|-Di89' is True
        If (winProps.CFNotSet_ISINSTEND798Di89) Then

            ' This condition is evaluated once and cached through its CFNotSet flag.
            winProps.CF_ISINSTEND798Di89 = CustomCondition("ISINSTEND798|-Di89", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ISINSTEND798Di89 = False

        End If

        ' When this is False, test stays False and the length condition is skipped.
        test = winProps.CF_ISINSTEND798Di89
        If (test) Then

            '--If Custom Condition 'IsInstLength798>13' is False
            '..(neither condition set has more than one condition, so do not parenthesize)
            If (winProps.CFNotSet_IsInstLength79813) Then

                winProps.CF_IsInstLength79813 = CustomCondition("IsInstLength798>13", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength79813 = False

            End If

            ' A true length condition blocks the suffix, because test becomes its negation.
            test = (Not winProps.CF_IsInstLength79813)

        End If

        If (test) Then

            '--START R90449|First line appended to existing value
            curValue = "PTO"
            ' Appending: an incoming "ABC" becomes "ABCPTO".
            rc += curValue

            Me.AddHistoryLogEntryStandardValueRule(90449, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PTO")
            '--END R90449

        End If

        Return rc

    End Function


    ''' <summary>
    ''' If AcI873CMTO holds, sets rc to the custom value GETCURRENTAINST875. Otherwise the empty rc
    ''' from the caller comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case75_R70333(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC75, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R70332|If Custom Condition 'AcI873CMTO' is True
        If (winProps.CFNotSet_AcI873CMTO) Then

            ' The result is cached on winProps through its CFNotSet flag.
            winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI873CMTO = False

        End If

        test = winProps.CF_AcI873CMTO
        If (test) Then

            curValue = CustomBOMValue("GETCURRENTAINST875", New CustomBOMValueParam(oAttributes))
            rc = curValue

            Me.AddHistoryLogEntryCustomFunctionRule(70332, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST875")

        End If
        '--END R70332

        Return rc

    End Function


    ''' <summary>
    ''' Runs R67371 when the base product type contains "Sliding" or the custom condition AcI873CMTO
    ''' is true. The logic is nested so that the custom condition is evaluated only for types
    ''' without "Sliding". If neither holds, the empty string is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case77(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean
        Dim winProps As New WindowInfo_WNPC77(window)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--START R67371|If BasePType contains "Sliding", or BasePType doesn't contain "Sliding" and Custom Condition 'AcI873CMTO' is True

        '..If BasePType contains "Sliding"
        test = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        ' Reached only when the type does not contain "Sliding".
        If (Not test) Then

            '..If BasePType doesn't contain "Sliding"
            test = (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            ' This is the negation of the outer test, which was False, so it is always True when
            ' reached.
            If (test) Then

                '..If Custom Condition 'AcI873CMTO' is True
                If (winProps.CFNotSet_AcI873CMTO) Then

                    winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI873CMTO = False

                End If

                ' test becomes the custom condition's result, so AcI873CMTO alone decides the
                ' non-sliding case.
                test = winProps.CF_AcI873CMTO

            End If

        End If

        If (test) Then

            ' The sub-routine sets the whole value, so the empty rc passed in is not kept.
            rc = GetWindowPartIDValue_Case77_R67371(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R67371

        Return rc

    End Function


    ''' <summary>
    ''' Builds "SUPERSPACER-" followed by the custom value GETCURRENTAINST768, logging a Set and
    ''' then an Append. For example, a custom value 12 gives "SUPERSPACER-12".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case77_R67371(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC77, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R67369|First line starting == "SUPERSPACER-"
        test = True

        If (test) Then

            curValue = "SUPERSPACER-"
            rc = curValue

            ' The Set is logged before the append, so this entry records only the prefix.
            Me.AddHistoryLogEntryStandardValueRule(67369, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "SUPERSPACER-")
            curValue = CustomBOMValue("GETCURRENTAINST768", New CustomBOMValueParam(oAttributes))
            ' An empty custom value leaves just "SUPERSPACER-".
            rc += curValue

            Me.AddHistoryLogEntryCustomFunctionRule(67370, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST768")

        End If
        '--END R67369

        Return rc

    End Function


    ''' <summary>
    ''' Sets "GM_EXT_ASSEMBLY" unconditionally. For assembly IDs outside the excluded list, R81184
    ''' may then replace it with a custom value. For example, AssemblyID 42 keeps "GM_EXT_ASSEMBLY",
    ''' while AssemblyID 50 goes on to test AcI907Cmts.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case331(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String = String.Empty
        Dim test As Boolean
        Dim winProps As New WindowInfo_WNPC331(window)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--START R54873|First line starting == "GM_EXT_ASSEMBLY"
        test = True

        If (test) Then

            curValue = "GM_EXT_ASSEMBLY"
            ' This base value is what the routine returns unless the later rule replaces it.
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(54873, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GM_EXT_ASSEMBLY")

        End If
        '--END R54873

        '--START R81184|If AssemblyID is NOT in (20, 42, 43, 44, 66, 168)
        test = (Not (AssemblyID = 20)) AndAlso (Not (AssemblyID = 42)) AndAlso (Not (AssemblyID = 43)) AndAlso (Not (AssemblyID = 44)) AndAlso (Not (AssemblyID = 66)) AndAlso (Not (AssemblyID = 168))

        ' test is False for any of the six listed IDs, so those assemblies skip the sub-routine
        ' and the custom condition is never evaluated for them.
        If (test) Then

            rc = GetWindowPartIDValue_Case331_R81184(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '--END R81184

        Return rc

    End Function


    ''' <summary>
    ''' Replaces rc with the custom value GETCURRENTAINST1053 when AcI907Cmts is true. Otherwise it
    ''' returns the incoming "GM_EXT_ASSEMBLY" unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case331_R81184(ByVal AssemblyID As Integer, ByVal PartID As Integer,
        ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC331, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim curValue As String = String.Empty
        Dim test As Boolean

        '--START R81183|If Custom Condition 'AcI907Cmts' is True
        If (winProps.CFNotSet_AcI907Cmts) Then

            ' The result is cached on winProps, as with the other custom conditions.
            winProps.CF_AcI907Cmts = CustomCondition("AcI907Cmts", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI907Cmts = False

        End If

        test = winProps.CF_AcI907Cmts
        If (test) Then

            curValue = CustomBOMValue("GETCURRENTAINST1053", New CustomBOMValueParam(oAttributes))
            ' This is a Set, so the base value from the caller is discarded, not extended.
            rc = curValue

            Me.AddHistoryLogEntryCustomFunctionRule(81183, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "GETCURRENTAINST1053")

        End If
        '--END R81183

        Return rc

    End Function


    ''' <summary>
    ''' Returns the fixed part ID "HV___WDAMP1" for any window, logging one Set entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case332(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean


        '--START R55344|First line starting == "HV___WDAMP1"
        curValue = String.Empty
        ' Unconditional rule.
        test = True

        If (test) Then

            curValue = "HV___WDAMP1"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(55344, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HV___WDAMP1")

        End If
        '--END R55344

        Return rc

    End Function


    ''' <summary>
    ''' Builds "HA___", then the frame color code looked up in table 382 keyed by the frame options
    ''' color answer, then "CFWS1". For example, a lookup result of 07 gives "HA___07CFWS1".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case334(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim window As AWindow = SourceWindow
        Dim pWrap As MIREVELWrapping = Nothing
        Dim pGrilleApp As AGrilleApp = Nothing

        pWrap = window.ParentWrapping
        pGrilleApp = window.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = pWrap
        oRule.GrilleApp = pGrilleApp

        Dim curValue As String
        Dim test As Boolean
        Dim oLookupCtrl As String


        '--START R55341|First line starting == "HA___"
        curValue = String.Empty
        oLookupCtrl = ""
        ' winProps must exist before the lookup below, which reads the frame options color answer
        ' from it.
        Dim winProps As New WindowInfo_WNPC334(window)
        test = True

        If (test) Then

            curValue = "HA___"
            rc = curValue

            Me.AddHistoryLogEntryStandardValueRule(55341, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.Value, "HA___")
            '= 382|Find Frame PVC Color Code (EntranceDoor)=335|QV2_ColorFinish_FrameOptionsColorAnswer|Control of Color / Finish||Color / Finish,Frame Options Color
            oRule.SetMainProperties(55342, 0, 0, 334, 0, 0)
            ' The lookup-table numbers loaded into oRule match the table number passed to
            ' LookupAttribute and the rule number in the history entry.
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' The color answer read through oRule becomes the key for the table lookup.
            oLookupCtrl = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ASASearchPanel, "Color / Finish", "Frame Options Color"))
            ' The cast requires the instance to be a VSAPKLibrary at run time; table "382" is the
            ' one named in SetLookupProperties.
            curValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(oLookupCtrl, String.Empty, String.Empty, "382")
            ' An empty lookup result leaves "HA___", and the suffix below still follows, giving
            ' "HA___CFWS1".
            rc += curValue

            Me.AddHistoryLogEntryLookupTableRule(55342, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Frame PVC Color Code (EntranceDoor)")

        End If
        '--END R55341

        '--START R55343|First line starting == "CFWS1"
        test = True

        ' This rule runs whatever the first rule produced, so the suffix is always appended.
        If (test) Then

            curValue = "CFWS1"
            ' Appends to the value built above rather than replacing it.
            rc += curValue

            ' The Append entry records the full final value, including the suffix.
            Me.AddHistoryLogEntryStandardValueRule(55343, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CFWS1")

        End If
        '--END R55343

        Return rc

    End Function

#End Region

End Class
