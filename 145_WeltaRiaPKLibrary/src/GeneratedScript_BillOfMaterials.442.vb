' Builds bill-of-materials part-number strings for several window part cases (363, 353, 354, 356,
' 358, 359), each for one window. Each top-level Case method reads the window's wrapping and
' grille application into a new BOMRule. Most of them also wrap the window in a matching
' WindowInfo object that supplies the series ID and questionnaire answers. Based on the series ID
' and those answers, a Case method either builds the string itself or passes the string so far
' (rc) to an _R helper, which returns the new value. Strings are made by joining fixed segments
' with color codes read through DataAccess.LookupAttribute. Each step is written to the BOM
' history: Add for the first segment, Replace for later ones. The BOMRule is shared and reused, so
' its main and lookup properties must be set again before each CSRuleVariableValue call that
' belongs to a given rule.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the part number for case 363. Every window first gets "BH__", then the exterior
    ''' aluminum color code from lookup table 451, then "ECH". For series 1, the helper then
    ''' replaces that whole value with its own "TH__" string. For example, series 1 returns "TH__"
    ''' &amp; code &amp; "PCAV", and any other series returns "BH__" &amp; code &amp; "ECH".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case363(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer,
            ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty

        rv = ""
        ' winDefs supplies the series ID and the answer references for this case, and it is passed
        ' on unchanged to the series-1 helper.
        Dim winDefs As WindowInfo_WNPC363 = New WindowInfo_WNPC363(oWindow)
        ' This block always runs; it has the same shape as the conditional rule blocks elsewhere
        ' in the class.
        If True Then
            scratch = "BH__"
            rc = scratch
            ' The history gets the whole rc built so far, not just the new segment, so each entry
            ' records the part number as it stood after that step.
            AddHistoryLogEntryStandardValueRule(60819, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "BH__")


            ' The rule number here is the same as the one on the lookup history entry below. oRule
            ' is reused, so its main and lookup properties must be set before CSRuleVariableValue
            ' is evaluated for this rule.
            oRule.SetMainProperties(60820, 0, 0, 363, 0, 0)
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            ' rv receives the exterior aluminum base color answer, evaluated under the rule
            ' settings just applied, and is used as the key for the lookup on the next line.
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winDefs.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            ' The attribute ID string "451" matches the second argument given to
            ' SetLookupProperties, so keep the two in step. The result is appended as returned, so
            ' an empty lookup result puts "ECH" directly after "BH__".
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "451")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(60820, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code")

            scratch = "ECH"
            rc = rc & scratch

            AddHistoryLogEntryStandardValueRule(60821, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "ECH")

        End If
        ' For series 1, rc is passed to a helper that assigns a new first segment instead of
        ' appending, so the "BH__" string built above is not what this method returns.
        If winDefs.iSeriesID = 1 Then
            rc = GetWindowPartIDValue_Case363_R67238(AssemblyID, PartID, rc, oRule, winDefs)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Series-1 helper for case 363. It discards the incoming rc and builds "TH__" + simplified
    ''' exterior color code (table 487) + "PCAV", logging each step. It resets main and lookup
    ''' properties on the shared oRule before it evaluates anything.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case363_R67238(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC363) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty

        rv = ""
        If True Then
            scratch = "TH__"
            ' Assignment, not concatenation: the incoming rc, including its earlier history
            ' entries' result, is replaced here.
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60892, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "TH__")

            oRule.SetMainProperties(60893, 0, 0, 363, 0, 0)
            ' Uses the simplified exterior table pair 404/487 instead of 387/451 used in the main
            ' case 363 path; the "487" passed to LookupAttribute below must match.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "487")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(60893, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code Simplified")

            scratch = "PCAV"
            rc = rc & scratch

            AddHistoryLogEntryStandardValueRule(60894, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "PCAV")


        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses between two helpers by series ID and frame vintage answer. A series other than 18
    ''' goes to R83537. Series 18 with "Pre August 2017" also goes to R83537. Series 18 with
    ''' "Unanswered" or "Insulbar Frame" goes to R83540. Series 18 with any other answer runs
    ''' neither and returns an empty string. One answer cannot equal two of these strings, so at
    ''' most one helper runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case353(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer,
            ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winDefs As WindowInfo_WNPC353 = New WindowInfo_WNPC353(oWindow)
        ' Rule 83537 is set before the first condition, so the vintage answer in that test is
        ' evaluated under this rule.
        oRule.SetMainProperties(83537, 0, 0, 0, 0, 0)
        ' OrElse short-circuits: when the series is not 18, the vintage answer is not evaluated at
        ' all, and the helper runs whatever the answer would be.
        If winDefs.iSeriesID <> 18 OrElse (winDefs.iSeriesID = 18 AndAlso
                CSRuleVariableValue(oRule,
                        New RuleVariable("QV2_Frame_LumaFrameVintageAnswer",
                        RuleVariableTypes.Answer, winDefs.QV2_Frame_LumaFrameVintageAnswer,
                        RuleSections.General, "Frame", "Luma Frame Vintage")) = "Pre August 2017") Then
            rc = GetWindowPartIDValue_Case353_R83537(AssemblyID, PartID, rc, oRule, winDefs)
        End If
        ' Main properties are switched to rule 83540 before the second test, even when the first
        ' helper has already run, so the vintage answer is re-evaluated under the second rule.
        oRule.SetMainProperties(83540, 0, 0, 0, 0, 0)
        ' Both alternatives require series 18, and the vintage answer may be evaluated twice, once
        ' per alternative.
        If (winDefs.iSeriesID = 18 AndAlso
                  CSRuleVariableValue(oRule,
                          New RuleVariable("QV2_Frame_LumaFrameVintageAnswer",
                          RuleVariableTypes.Answer, winDefs.QV2_Frame_LumaFrameVintageAnswer,
                          RuleSections.General, "Frame", "Luma Frame Vintage")) = "Unanswered") OrElse
                (winDefs.iSeriesID = 18 AndAlso
                  CSRuleVariableValue(oRule,
                          New RuleVariable("QV2_Frame_LumaFrameVintageAnswer",
                          RuleVariableTypes.Answer, winDefs.QV2_Frame_LumaFrameVintageAnswer,
                          RuleSections.General, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") Then
            rc = GetWindowPartIDValue_Case353_R83540(AssemblyID, PartID, rc, oRule, winDefs)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Helper for non-Luma or pre-August-2017 frames in case 353. It replaces the incoming rc and
    ''' returns "BH__" + exterior color code (table 451) + "TTH", logging each segment.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case353_R83537(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC353) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty

        rv = ""
        If True Then
            scratch = "BH__"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60826, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "BH__")


            ' The case number 353 appears here in the main properties, while the caller's rule
            ' selection used 0 in that position.
            oRule.SetMainProperties(60827, 0, 0, 353, 0, 0)
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            ' The exterior color answer is read through the QV4 property of WindowInfo_WNPC353,
            ' not QV2 as in case 363.
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "451")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(60827, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code")

            scratch = "TTH"
            rc = rc & scratch

            AddHistoryLogEntryStandardValueRule(60828, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "TTH")

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Helper for series 18 with Insulbar or unanswered vintage in case 353. It starts rc at
    ''' "LH__", appends one simplified color code, exterior or interior, chosen by screen
    ''' configuration and door type, and then appends "CSTL-I". For example, "Interior Track" gives
    ''' "LH__" + interior code (table 453) + "CSTL-I".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case353_R83540(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC353) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty

        rv = ""
        If True Then
            scratch = "LH__"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(83539, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "LH__")

        End If
        ' The test here is "not Interior Track and not Half Door". The test at rule 84354 is
        ' "Interior Track or Half Door", its exact logical negation. So for one pair of answers,
        ' exactly one of the two color blocks appends a code.
        oRule.SetMainProperties(84337, 0, 0, 353, 0, 0)
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV6_Screen_LumaScreenConfigurationAnswer",
                RuleVariableTypes.Answer, winProps.QV6_Screen_LumaScreenConfigurationAnswer,
                RuleSections.General, "Screen", "Luma Screen Configuration")) <> "Interior Track" AndAlso
                CSRuleVariableValue(oRule,
                        New RuleVariable("QV7_Frame_CompleteDoorAnswer",
                        RuleVariableTypes.Answer, winProps.QV7_Frame_CompleteDoorAnswer,
                        RuleSections.General, "Frame", "Complete Door")) <> "Half Door (1 Set of Panel)" Then
            ' Exterior simplified table pair 404/487, keyed by the QV4 exterior aluminum color
            ' answer.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "487")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(84337, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code Simplified")

        End If
        ' The rule number is changed before the same two answers are evaluated again for the
        ' interior branch.
        oRule.SetMainProperties(84354, 0, 0, 353, 0, 0)
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV6_Screen_LumaScreenConfigurationAnswer",
                RuleVariableTypes.Answer, winProps.QV6_Screen_LumaScreenConfigurationAnswer,
                RuleSections.General, "Screen", "Luma Screen Configuration")) = "Interior Track" OrElse
                        CSRuleVariableValue(oRule,
                                New RuleVariable("QV7_Frame_CompleteDoorAnswer",
                                RuleVariableTypes.Answer, winProps.QV7_Frame_CompleteDoorAnswer,
                                RuleSections.General, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            ' Interior simplified table pair 389/453, keyed by the QV8 interior aluminum color
            ' answer; "453" below must match.
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "453")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(84354, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Interior Color Code Simplified")
        End If
        ' "CSTL-I" is always appended last, after whichever color code was added.
        If True Then
            scratch = "CSTL-I"
            rc = rc & scratch
            AddHistoryLogEntryStandardValueRule(84336, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "CSTL-I")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 356 ignores the window's answers and always returns the fixed segment "AENERGYSTAR",
    ''' logged as an Add under rule 60771.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case356(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer,
            ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        'Declare Rule variables and objects.
        Dim scratch As String = String.Empty

        If True Then
            'ENERGYSTAR Validation
            scratch = "AENERGYSTAR"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60771, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "AENERGYSTAR")


        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 358 always returns the fixed segment "LFOAM-FRAME", logged as an Add under rule 60774,
    ''' whatever the window configuration.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case358(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer,
            ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        'Declare Rule variables and objects.
        Dim scratch As String = String.Empty
        If True Then
            'Looking at price Key Adding L frame Foam
            scratch = "LFOAM-FRAME"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60774, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "LFOAM-FRAME")

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds "R---WFTWS-5" for every window. For series 1, that value is then replaced by
    ''' "T---GFTWG", which is returned instead.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case359(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer,
            ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        'Declare Rule variables and objects.
        Dim scratch As String = String.Empty
        Dim winDefs As WindowInfo_WNPC359 = New WindowInfo_WNPC359(oWindow)
        If True Then
            'Wood weather stripping
            scratch = "R---WFTWS-"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60778, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "R---WFTWS-")
            ' 5 Locking Handle 
            scratch = "5"
            ' "5" is joined with no separator, giving "R---WFTWS-5"; it is logged as a Replace
            ' under rule 69784.
            rc = rc & scratch

            AddHistoryLogEntryStandardValueRule(69784, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "5")
        End If
        If winDefs.iSeriesID = 1 Then
            ' weather stripping
            scratch = "T---GFTWG"
            ' Assignment, not concatenation: for series 1 the earlier "R---WFTWS-5" is dropped and
            ' the result is exactly "T---GFTWG".
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60781, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "T---GFTWG")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Routes case 354 by series ID alone: series 1 goes to R61266 and series 18 goes to R73427.
    ''' Any other series returns an empty string. A window has one series ID, so at most one helper
    ''' runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case354(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
           ByVal PartID As Integer) As String
        'This If/Then construct contains a set of rule definitions for this WindowPartID across all Windows.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        'Get supporting objects from the Window object.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        'Set up the oRule object.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winDefs As WindowInfo_WNPC354 = New WindowInfo_WNPC354(oWindow)
        If winDefs.iSeriesID = 1 Then
            rc = GetWindowPartIDValue_Case354_R61266(AssemblyID, PartID, rc, oRule, winDefs)
        End If
        If winDefs.iSeriesID = 18 Then
            ' Luma Validation
            rc = GetWindowPartIDValue_Case354_R73427(AssemblyID, PartID, rc, oRule, winDefs)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series-1 helper for case 354. It starts rc at "TH__", appends either the exterior color code
    ''' (table 451) or "WH", and then appends "TTE". For example, "White #137 (Cream)" gives
    ''' "TH__WHTTE", and any other color gives "TH__" + looked-up code + "TTE".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case354_R61266(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC354) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty
        rv = ""
        If True Then
            scratch = "TH__"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60797, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "TH__")
        End If
        oRule.SetMainProperties(60798, 0, 0, 354, 0, 0)
        ' This test (not equal) and the one under rule 60915 (equal) compare the same answer with
        ' the same string, so exactly one of the two segments is appended.
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                RuleSections.General, "Base Color", "Exterior Aluminum Base Color")) <> "White #137 (Cream)" Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "451")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(60798, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code")
        End If
        
        ' Rule 60915 is used both for evaluating the cream check and for the history entry of the
        ' "WH" segment.
        oRule.SetMainProperties(60915, 0, 0, 354, 0, 0)
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                RuleSections.General, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" Then
            scratch = "WH"
            rc = rc & scratch
            AddHistoryLogEntryStandardValueRule(60915, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "WH")
        End If

        ' "TTE" is appended unconditionally as the closing segment, whichever color branch ran.
        If True Then
            scratch = "TTE"
            rc = rc & scratch
            AddHistoryLogEntryStandardValueRule(60799, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "TTE")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Luma helper for case 354. It starts rc at "LH__" and then adds segments according to the
    ''' frame vintage answer. "Insulbar Frame" or "Unanswered" goes to R83559, and "Pre August 2017"
    ''' goes to R83564. Any other vintage returns just "LH__".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case354_R73427(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC354) As String
        'Declare Rule variables and objects.
        Dim scratch As String = String.Empty
        ' The only caller invokes this for series 18 alone, so there this test holds and rc is
        ' replaced by "LH__".
        If winProps.iSeriesID = 18 Then
            ' Luma Validation
            scratch = "LH__"
            rc = scratch
            AddHistoryLogEntryStandardValueRule(60800, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "LH__")
        End If
        'Luma Frame Vintage
        oRule.SetMainProperties(83559, 0, 0, 0, 0, 0)
        ' Both alternatives compare the same QV4 vintage answer, which is evaluated up to twice
        ' under rule 83559.
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV4_Frame_LumaFrameVintageAnswer",
                RuleVariableTypes.Answer, winProps.QV4_Frame_LumaFrameVintageAnswer,
                RuleSections.General, "Frame", "Luma Frame Vintage")) = "Insulbar Frame" OrElse
                CSRuleVariableValue(oRule,
                New RuleVariable("QV4_Frame_LumaFrameVintageAnswer",
                RuleVariableTypes.Answer, winProps.QV4_Frame_LumaFrameVintageAnswer,
                RuleSections.General, "Frame", "Luma Frame Vintage")) = "Unanswered" Then
            rc = GetWindowPartIDValue_Case354_R83559(AssemblyID, PartID, rc, oRule, winProps)
        End If
        oRule.SetMainProperties(83564, 0, 0, 0, 0, 0)
        ' Compared with a different string from the earlier test, so at most one of the two
        ' vintage helpers runs.
        If CSRuleVariableValue(oRule,
                New RuleVariable("QV4_Frame_LumaFrameVintageAnswer",
                RuleVariableTypes.Answer, winProps.QV4_Frame_LumaFrameVintageAnswer,
                RuleSections.General, "Frame", "Luma Frame Vintage")) = "Pre August 2017" Then
            rc = GetWindowPartIDValue_Case354_R83564(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' For Insulbar or unanswered vintage, it appends to the incoming "LH__" a simplified screen
    ''' color code, if any, then "C" and then "TTL-I". For example, a screen color that follows
    ''' neither panel gives "LH__CTTL-I", and "Follow Exterior Panel Color" gives "LH__" + code from
    ''' table 487 + "CTTL-I".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case354_R83559(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC354) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty
        rv = ""
        oRule.SetMainProperties(83547, 0, 0, 354, 0, 0)
        ' The series check repeats the caller's, and AndAlso skips evaluating the screen color
        ' answer when it fails.
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV6_Screen_SliderScreenColorAnswer", _
                RuleVariableTypes.Answer, winProps.QV6_Screen_SliderScreenColorAnswer, _
                RuleSections.General, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color" Then
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "487")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(83547, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code Simplified")
        End If
        oRule.SetMainProperties(83548, 0, 0, 354, 0, 0)
        ' Compared with a different string from the exterior test, so at most one color code is
        ' appended; if the screen follows neither panel, none is.
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV6_Screen_SliderScreenColorAnswer", _
                RuleVariableTypes.Answer, winProps.QV6_Screen_SliderScreenColorAnswer, _
                RuleSections.General, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color" Then
            ' Interior simplified table pair 389/453, keyed by the QV7 interior aluminum color
            ' answer.
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_InteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV7_BaseColor_InteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "453")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(83548, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Interior Color Code Simplified")
        End If

        If True Then
            ' weather stripping
            ' C
            scratch = "C"
            ' "C" and "TTL-I" are logged as separate Replace entries (rules 83565 and 83560), each
            ' with the full rc after the append.
            rc = rc & scratch
            AddHistoryLogEntryStandardValueRule(83565, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "C")
            ' TTL-I'NOT ADDING INTERIOR WOOD TRIM FROM BOM
            scratch = "TTL-I"
            rc = rc & scratch

            AddHistoryLogEntryStandardValueRule(83560, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "TTL-I")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' For pre-August-2017 vintage, it appends a screen color code, if any, then "ETT". It uses the
    ''' full tables 387/451 and 388/452 instead of the simplified ones used for Insulbar frames. For
    ''' example, "Follow Interior Panel Color" gives "LH__" + code from table 452 + "ETT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case354_R83564(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
            ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC354) As String
        'Declare Rule variables and objects.
        Dim rv As String
        Dim scratch As String = String.Empty
        rv = ""
        oRule.SetMainProperties(83561, 0, 0, 354, 0, 0)
        ' This block and the next one compare the same screen color answer with different strings,
        ' so at most one color code is appended.
        If CSRuleVariableValue(oRule, _
                New RuleVariable("QV6_Screen_SliderScreenColorAnswer", _
                RuleVariableTypes.Answer, winProps.QV6_Screen_SliderScreenColorAnswer, _
                RuleSections.General, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color" Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "451")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(83561, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Exterior Color Code")
        End If
        oRule.SetMainProperties(83562, 0, 0, 354, 0, 0)
        If CSRuleVariableValue(oRule, _
                New RuleVariable("QV6_Screen_SliderScreenColorAnswer", _
                RuleVariableTypes.Answer, winProps.QV6_Screen_SliderScreenColorAnswer, _
                RuleSections.General, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color" Then
            ' Full interior table pair 388/452; the "452" passed to LookupAttribute below must
            ' match.
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            rv = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_InteriorAluminumBaseColorAnswer",
                    RuleVariableTypes.Answer, winProps.QV7_BaseColor_InteriorAluminumBaseColorAnswer,
                    RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            scratch = DataAccess.LookupAttribute(rv, String.Empty, String.Empty, "452")
            rc = rc & scratch
            AddHistoryLogEntryLookupTableRule(83562, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "Slider Aluminum Interior Color Code")
        End If
        ' "ETT" always closes the string, whether or not a color code was appended.
        If True Then
            scratch = "ETT"
            rc = rc & scratch
            AddHistoryLogEntryStandardValueRule(83563, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberSegment, "ETT")
        End If
        Return rc
    End Function

End Class
