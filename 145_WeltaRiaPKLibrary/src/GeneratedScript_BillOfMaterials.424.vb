' Builds bill-of-materials part ID strings for two window part cases by running a tree of rule
' functions. Each rule function takes the partial code in rc, appends or replaces segments based
' on the window's answers, product type, series and assembly, and returns the new string to its
' caller. All functions in a tree share one BOMRule, one window-info object and one set of lookup
' attributes, and each change is logged with its rule number and the running value of rc. Custom
' conditions are evaluated lazily: a CFNotSet flag on the window-info object allows a single
' CustomCondition call, and its result is cached in the matching CF field. Case 466 picks a
' prefix, then adds a table-lookup color code and a profile suffix. Case 467 starts with "BV__", a
' color letter and a series-dependent suffix, and can rebuild the whole code on a lock-type path.
Imports System.Data.SqlClient
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Partial Methods"

    ''' <summary>
    ''' Produces the case 466 part code from three pieces: a four-character prefix ("RV__" by
    ''' default, "SV__" when any alternative in the condition chain matches), the base-color code
    ''' from lookup table 450, and the suffix from one of the two profile sub-rules. For example,
    ''' when a matching alternative is found and AcI819Cms holds, the result is "SV__" plus the
    ''' lookup value plus "VMS", then "S" or "R". The incoming rc is ByVal and is overwritten at the
    ''' start, so whatever the caller passed is discarded.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68952(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = ""
        Dim strLookupValue As String = String.Empty
        If (True) Then
            ' The default prefix replaces rc outright rather than appending to it. It is logged
            ' under rule 68955 before the conditions are tested, so the history shows the fallback
            ' even when "SV__" later replaces it.
            rc = "RV__"
            AddHistoryLogEntryStandardValueRule(68955, rc, AssemblyID, -1, PartID, -1,  _
            BomHistoryActions.Rule, BomHistoryTargets.RawValue, _
            "RV__")
        End If
        ' oRule is one object reused by every rule in the tree. Each SetMainProperties call
        ' overwrites its settings, so it must come before the CSRuleVariableValue checks that
        ' receive oRule for this rule.
        oRule.SetMainProperties(68953, 0, 0, 466, 0, 0)
        ' The conditions that follow form an OR chain: each later alternative is tested only while
        ' bCondition is still False, so evaluation stops at the first match. This first
        ' alternative needs CenterPivot series 5 and also needs custom condition AcI1038CRen to be
        ' false.
        Dim bCondition As Boolean = (winProps.iBasePType = ProductTypes.CenterPivot AndAlso winProps.iSeriesID = 5)
        If (bCondition) Then
            ' Lazy cache: CustomCondition runs only if no earlier check on this winProps has
            ' cleared the flag. The later copies of this block for DrawerPack and series 21 reuse
            ' the stored result instead of evaluating again.
            If (winProps.CFNotSet_AcI1038CRen) Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If (Not bCondition) Then
            ' Assembly 130 sliders qualify for any operating-panel answer except the two
            ' center-panel ones. Those two answers are handled by the assembly 132 alternatives
            ' further down.
            bCondition = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") _
            AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right"
        End If
        If (Not bCondition) Then
            ' Assembly 130 CenterPivot series 4 qualifies only with the left operating panel
            ' answer. Series 22 is tested the same way later in the chain.
            bCondition = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.CenterPivot AndAlso winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        End If
        If (Not bCondition) Then
            ' Assembly 173 DoorDrawer units qualify with no question check.
            bCondition = (AssemblyID = 173 AndAlso winProps.iBasePType = ProductTypes.DoorDrawer)
        End If
        If (Not bCondition) Then
            ' Assembly 131 sliders qualify only with the three-lite right operating panel answer.
            bCondition = (AssemblyID = 131 AndAlso winProps.iBasePType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
        End If
        If (Not bCondition) Then
            ' Assembly 132 sliders qualify with either center-panel answer, tested as two separate
            ' alternatives.
            bCondition = (AssemblyID = 132 AndAlso winProps.iBasePType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        End If
        If (Not bCondition) Then
            bCondition = (AssemblyID = 132 AndAlso winProps.iBasePType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        End If
        If (Not bCondition) Then
            ' DrawerPack series 5 follows the same pattern as the CenterPivot series 5
            ' alternative. It matches only when AcI1038CRen is false, and that flag is read from
            ' the cache if an earlier alternative already evaluated it.
            bCondition = (winProps.iBasePType = ProductTypes.DrawerPack AndAlso winProps.iSeriesID = 5)
            If (bCondition) Then
                If (winProps.CFNotSet_AcI1038CRen) Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If (Not bCondition) Then
            ' CenterPivot series 21 is also negated by AcI1038CRen.
            bCondition = (winProps.iBasePType = ProductTypes.CenterPivot AndAlso winProps.iSeriesID = 21)
            If (bCondition) Then
                If (winProps.CFNotSet_AcI1038CRen) Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If (Not bCondition) Then
            bCondition = (AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.CenterPivot AndAlso winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        End If
        If (Not bCondition) Then
            ' DrawerPack series 21 is the last alternative. If it fails too, rc keeps "RV__".
            bCondition = (winProps.iBasePType = ProductTypes.DrawerPack AndAlso winProps.iSeriesID = 21)
            If (bCondition) Then
                If (winProps.CFNotSet_AcI1038CRen) Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If
        If (bCondition) Then
            ' Any matching alternative replaces the prefix. rc then goes from "RV__" to "SV__",
            ' and the change is logged under rule 68953.
            rc = "SV__"
            AddHistoryLogEntryStandardValueRule(68953, rc, AssemblyID, -1, PartID, -1,  _
            BomHistoryActions.Rule, BomHistoryTargets.RawValue, _
            "SV__")
        End If
        ' Switches oRule to rule 68951 before the lookup so the lookup properties and the question
        ' read below apply to this rule.
        oRule.SetMainProperties(68951, 0, 0, 466, 0, 0)
        If (True) Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' Reads the base-color answer in the Lookup section. The answer is the key passed into
            ' attribute table "450".
            strValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            ' Me must really be a VSAPKLibrary at run time; otherwise DirectCast throws
            ' InvalidCastException. The two empty-string arguments leave the extra lookup keys
            ' unset.
            strLookupValue = _
            DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "450")
            ' The lookup result is appended straight after the prefix, so an empty lookup result
            ' leaves rc as just "RV__" or "SV__" before the suffix.
            rc &= strLookupValue
            AddHistoryLogEntryLookupTableRule(68951, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, "Slider PVC Base Color Code")
        End If
        ' Resolves AcI819Cms once. By the second check below, the flag is already cleared, so the
        ' cached value is reused and exactly one of the two profile sub-rules runs.
        If (winProps.CFNotSet_AcI819Cms) Then
            winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI819Cms = False
        End If
        If (winProps.CF_AcI819Cms) Then
            ' When AcI819Cms holds, the suffix begins with "VMS".
            rc = GetWindowPartIDValue_Case466_R68965(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.CFNotSet_AcI819Cms) Then
            winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI819Cms = False
        End If
        If (Not winProps.CF_AcI819Cms) Then
            ' Otherwise the suffix begins with "VPS". Both sub-rules append to rc and never
            ' replace it.
            rc = GetWindowPartIDValue_Case466_R68960(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "VMS" followed by one letter chosen by the custom condition named
    ''' "StockPartSartsWith286|R": "S" when it is false and "R" when it is true. For example, a
    ''' prefix and color of "SV__X" become "SV__XVMSS" or "SV__XVMSR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68965(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (True) Then
            strValue = "VMS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68964, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        ' The condition is evaluated at most once per winProps; the later check reads the cached
        ' result. This guarantees the "S" and "R" branches are mutually exclusive, so exactly one
        ' letter is added.
        If (winProps.CFNotSet_StockPartSartsWith286R) Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        If (Not winProps.CF_StockPartSartsWith286R) Then
            strValue = "S"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68989, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.CFNotSet_StockPartSartsWith286R) Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        If (winProps.CF_StockPartSartsWith286R) Then
            strValue = "R"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68990, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same shape as the VMS sub-rule, but it appends "VPS" and uses "F" in place of "R" when
    ''' StockPartSartsWith286|R is true. It also logs under its own rule numbers.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68960(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (True) Then
            strValue = "VPS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68963, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        ' Shares the cached StockPartSartsWith286|R result with the VMS sub-rule, because both
        ' read the same winProps fields.
        If (winProps.CFNotSet_StockPartSartsWith286R) Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        If (Not winProps.CF_StockPartSartsWith286R) Then
            strValue = "S"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68993, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.CFNotSet_StockPartSartsWith286R) Then
            winProps.CF_StockPartSartsWith286R = CustomCondition("StockPartSartsWith286|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith286R = False
        End If
        If (winProps.CF_StockPartSartsWith286R) Then
            strValue = "F"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68994, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 467: it gathers the window, its wrapping and its grille app into a
    ''' fresh BOMRule and per-window info object, then sends the window to a rule tree by series.
    ''' The two series groups do not overlap, so at most one tree runs. A series in neither group
    ''' returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vw As WeltaRia.MIREVELWrapping = Nothing
        Dim ga As WeltaRia.AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window and attached to oRule, where the
        ' rule evaluation calls further down can use them.
        vw = win.ParentWrapping
        ga = win.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = win
        oRule.Wrapping = vw
        oRule.GrilleApp = ga
        ' A new WindowInfo_WNPC467 is created for each call, so every lazily cached custom
        ' condition starts unset for each window processed.
        Dim winProps As New WindowInfo_WNPC467(win)
        ' The lookup attributes are built from the source window and assembly, then passed down to
        ' every rule function in the tree.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Series 2, 19, 6, 23 and 24 take the "BV__" color/profile tree.
        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse _
        winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse _
        winProps.iSeriesID = 24) Then
            rc = GetWindowPartIDValue_Case467_R68878(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Series 5, 4, 21 and 22 go to the R68975 rule instead. The current rc, which is still
        ' empty at this point, is passed in and its result is returned unchanged.
        If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse _
        winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            rc = GetWindowPartIDValue_Case467_R68975(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds "BV__", a color letter and "VW", then a profile suffix from the DrawerPack or
    ''' non-DrawerPack branch. For example, series 2 DrawerPack in White #141 yields "BV__" + "W" +
    ''' "VW" + "PS" = "BV__WVWPS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68878(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (True) Then
            ' Assignment, not append: the code starts fresh from "BV__" whatever rc held.
            strValue = "BV__"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(68874, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.Rule, BomHistoryTargets.RawValue, strValue)
        End If
        oRule.SetMainProperties(68875, 0, 0, 467, 0, 0)
        ' Only Cream White #137 ("C") and White #141 ("W") add a letter. Any other base-color
        ' answer adds nothing, so "VW" follows "BV__" directly.
        If (CSRuleVariableValue(oRule, _
        New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "Cream White #137") Then
            strValue = "C"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68875, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        oRule.SetMainProperties(68876, 0, 0, 467, 0, 0)
        If (CSRuleVariableValue(oRule, _
        New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "White #141") Then
            strValue = "W"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68876, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (True) Then
            ' "VW" is appended unconditionally after the color letter.
            strValue = "VW"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68877, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        ' The two tests are exact complements, so exactly one of the DrawerPack and non-DrawerPack
        ' branches runs.
        If (winProps.iBasePType = ProductTypes.DrawerPack) Then
            rc = GetWindowPartIDValue_Case467_R72456(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If (Not (winProps.iBasePType = ProductTypes.DrawerPack)) Then
            rc = GetWindowPartIDValue_Case467_R72453(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' DrawerPack suffix: "PH" for series 19 and 24, "PS" for every other series. The two tests are
    ''' complements, so exactly one is appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R72456(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24) Then
            strValue = "PS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(89737, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then
            strValue = "PH"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(72454, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Non-DrawerPack suffix by assembly: 131 and 172 get the "PS"/"PH" pair, while 130, 173 and
    ''' 132 get "MS"/"MH". Other assemblies get no suffix. The Lift &amp; Slide Handle check runs
    ''' afterwards and can replace the whole code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R72453(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        If (AssemblyID = 131 OrElse AssemblyID = 172) Then
            rc = GetWindowPartIDValue_Case467_R68882(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If (AssemblyID = 130 OrElse AssemblyID = 173 OrElse _
        AssemblyID = 132) Then
            rc = GetWindowPartIDValue_Case467_R68881(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' oRule is switched to rule 80443 before the lock-type question is read.
        oRule.SetMainProperties(80443, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, _
        New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Main, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            ' On this path R80443 may call R80444, which resets rc to "BV__". Any suffix built
            ' above is then discarded rather than extended.
            rc = GetWindowPartIDValue_Case467_R80443(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 19 and 24 append "PH", and all other series append "PS". This matches the DrawerPack
    ''' branch but is logged under different rule numbers.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68882(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24) Then
            strValue = "PS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(89733, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then
            strValue = "PH"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(68885, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 19 and 24 append "MH", and all other series append "MS". For example, assembly 130
    ''' series 19 in Cream White #137 ends as "BV__CVWMH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R68881(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24) Then
            strValue = "MS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(89735, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then
            strValue = "MH"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(88141, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Gates the Lift &amp; Slide rebuild on assembly, product type and the operating-panel answer.
    ''' Unlike the checks above, it tests iPType and the QV6 answer. Any one of the five grouped
    ''' alternatives is enough.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R80443(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(80444, 0, 0, 0, 0, 0)
        ' The alternatives are: assembly 131 CenterPivot with the right panel, assembly 131 Slider
        ' with left & right panels or the three-lite right panel, assembly 132 Slider with center
        ' panel operating right, and assembly 172 DoorDrawer with no question check.
        If ((AssemblyID = 131 AndAlso winProps.iPType = ProductTypes.CenterPivot AndAlso CSRuleVariableValue(oRule, _
        New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse _
        (AssemblyID = 131 AndAlso winProps.iPType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
        New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") OrElse _
        (AssemblyID = 131 AndAlso winProps.iPType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
        New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse _
        (AssemblyID = 132 AndAlso winProps.iPType = ProductTypes.Slider AndAlso CSRuleVariableValue(oRule, _
        New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Main, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse _
        (AssemblyID = 172 AndAlso winProps.iPType = ProductTypes.DoorDrawer)) Then
            rc = GetWindowPartIDValue_Case467_R80444(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rebuilds the code from scratch as "BV__", a color letter and a series suffix. For example,
    ''' series 2 assembly 131 Slider in White #141 with left &amp; right panels first becomes
    ''' "BV__WVWPS" in the earlier rules. It is then rebuilt here as "BV__" + "W" + "VLPS" =
    ''' "BV__WVLPS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case467_R80444(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC467, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim strValue As String = String.Empty
        If (True) Then
            ' Overwrites the code built by the earlier rules instead of appending to it.
            strValue = "BV__"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(80442, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.Rule, BomHistoryTargets.RawValue, strValue)
        End If
        oRule.SetMainProperties(80445, 0, 0, 467, 0, 0)
        ' This color check is the same as in the first case 467 rule but is logged under rule
        ' numbers 80445 and 80446. A color outside these two adds no letter.
        If (CSRuleVariableValue(oRule, _
        New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "Cream White #137") Then
            strValue = "C"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(80445, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        oRule.SetMainProperties(80446, 0, 0, 467, 0, 0)
        If (CSRuleVariableValue(oRule, _
        New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question_LookupCode, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Main, "Base Color", "Base Color")) = "White #141") Then
            strValue = "W"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(80446, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 23) Then
            ' Series 2 and 23 get "VLPS", and series 19 and 24 get "VLPH". These tests do not
            ' overlap, so at most one suffix is added.
            strValue = "VLPS"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(88146, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        If (winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24) Then
            strValue = "VLPH"
            rc &= strValue
            AddHistoryLogEntryStandardValueRule(88147, rc, AssemblyID, -1, PartID, -1, _
            BomHistoryActions.StandardValue, BomHistoryTargets.RawValue, strValue)
        End If
        Return rc
    End Function

#End Region

End Class
