' Decides, for each of thirteen window models in the NAE region, whether an assembly passes its
' cut sheet filter, returning True to keep it and False to drop it. Every function wraps the
' incoming window in a model-specific WindowInfo object. It then compares that object's answer
' strings against fixed literals in one or two rules. The rules run in order with no early exit,
' so each rule that matches sets the function's result flag to False and writes its own
' filter-rule entry through AddHistoryLogEntryFilterRule. A window that matches no rule returns
' True and leaves no history entry.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS external assembly filtering callable functions"

#Region "NAE"
    '**************** NAE ************************
    Private Function CSAssemblyFiltering_Case280(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        ' Starts as True so the assembly is kept unless a rule below turns it off. Nothing sets it
        ' back to True once a rule has matched, so rule order cannot undo a rejection.
        Dim WindowMatch_280 As Boolean = True
        Dim Window As AWindow
        ' Window is only a local alias of SourceWindow; the WindowInfo wrapper on the next lines
        ' is built from it.
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE280
        Dim CutSheetInfo_WNAE280 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE280 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE280(Window)
        ' One flag is reused for both rules and overwritten by each test. Only WindowMatch_280
        ' carries the outcome of the first rule through to the return value.
        Dim CutSheetRuleResults_80933 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80933 = CutSheetInfo_WNAE280.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE280.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE280.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' A door glass family of "No Glass", "Bore No Glass" or the literal "Unanswered" drops the
        ' assembly; any other text passes this rule.
        If CutSheetRuleResults_80933 Then
            WindowMatch_280 = False
            ' Logs rule 80933 with CStr(False), which yields "False", plus the assembly ID. The
            ' three -1 arguments and both enum values are identical in every log call in this
            ' region.
            Me.AddHistoryLogEntryFilterRule(80933, CStr(WindowMatch_280), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If


        'MULTIPLE LIGHTS DO NOT EXIST. DO NOT PRODUCE A CUT SHEET
        CutSheetRuleResults_80933 = CutSheetInfo_WNAE280.QV3_DoorPanel_GlassQuantityAnswer = "1"
        ' Only a quantity answer of exactly "1" drops the assembly; "2" or more passes. Trace:
        ' family "No Glass" with quantity "1" fails both rules, returns False and writes two
        ' entries, 80933 then 81003. Family "Clear" with quantity "2" returns True and writes
        ' nothing.
        If CutSheetRuleResults_80933 Then
            WindowMatch_280 = False
            ' The number logged here, 81003, differs from the 80933 in the flag's name; the value
            ' passed to the log call is what identifies this rule in the history.
            Me.AddHistoryLogEntryFilterRule(81003, CStr(WindowMatch_280), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If


        Return WindowMatch_280
    End Function

    ''' <summary>
    ''' Applies only the door glass family rule, so WNAE223 has no quantity test and any light count
    ''' passes.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case223(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_223 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE223
        Dim CutSheetInfo_WNAE223 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE223 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE223(Window)
        Dim CutSheetRuleResults_80934 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80934 = CutSheetInfo_WNAE223.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE223.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE223.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Matches the same three family strings as WNAE280, but the match is logged under rule
        ' 80934.
        If CutSheetRuleResults_80934 Then
            WindowMatch_223 = False
            ' With a single rule, a rejected WNAE223 assembly always produces exactly one entry
            ' from this function.
            Me.AddHistoryLogEntryFilterRule(80934, CStr(WindowMatch_223), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' True whenever the family answer is anything other than the three listed strings.
        Return WindowMatch_223
    End Function

    ''' <summary>
    ''' Reads the sidelite panel answers (QV2_SidelitePanel and QV3_SidelitePanel) instead of the
    ''' door panel ones.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case330(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_330 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE330
        Dim CutSheetInfo_WNAE330 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE330 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE330(Window)
        Dim CutSheetRuleResults_80941 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80941 = CutSheetInfo_WNAE330.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE330.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE330.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered"
        ' "No Glass", "Bore No Glass" or "Unanswered" in the sidelite family drops the assembly
        ' under rule 80941.
        If CutSheetRuleResults_80941 Then
            WindowMatch_330 = False
            Me.AddHistoryLogEntryFilterRule(80941, CStr(WindowMatch_330), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        '329 is more than 1 light
        'This means the assembly should not be on the BOM
        CutSheetRuleResults_80941 = CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse _
        CutSheetInfo_WNAE330.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6"
        ' Sidelite quantities "1" through "6" drop the assembly under rule 81026. Trace: family
        ' "Clear" with quantity "2" returns False with one entry, while quantity "7" returns True.
        ' The test is a plain string match, so a value such as "02" is not in the list and passes.
        If CutSheetRuleResults_80941 Then
            WindowMatch_330 = False
            Me.AddHistoryLogEntryFilterRule(81026, CStr(WindowMatch_330), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' False if either sidelite rule matched; both may have logged.
        Return WindowMatch_330
    End Function

    ''' <summary>
    ''' Same shape as WNAE223 but on the sidelite family: one rule and no quantity check.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case228(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_228 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE228
        Dim CutSheetInfo_WNAE228 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE228 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE228(Window)
        Dim CutSheetRuleResults_80935 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80935 = CutSheetInfo_WNAE228.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE228.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE228.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered"
        ' Any of the three no-glass family strings rejects WNAE228.
        If CutSheetRuleResults_80935 Then
            WindowMatch_228 = False
            ' Logged as rule 80935, the same number as the flag's suffix.
            Me.AddHistoryLogEntryFilterRule(80935, CStr(WindowMatch_228), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' True unless the single family rule matched.
        Return WindowMatch_228
    End Function

    ''' <summary>
    ''' Sidelite checks with the quantity rule reversed relative to WNAE330.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case325(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_325 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE325
        Dim CutSheetInfo_WNAE325 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE325 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE325(Window)
        Dim CutSheetRuleResults_80936 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80936 = CutSheetInfo_WNAE325.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE325.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE325.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered"
        ' The sidelite family rule, logged as 80936.
        If CutSheetRuleResults_80936 Then
            WindowMatch_325 = False
            Me.AddHistoryLogEntryFilterRule(80936, CStr(WindowMatch_325), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        '324 is only 1 light
        'This means the assembly should not be on the BOM
        CutSheetRuleResults_80936 = CutSheetInfo_WNAE325.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1"
        ' Only a sidelite quantity of exactly "1" drops WNAE325, under rule 81035. WNAE330 drops
        ' "1" through "6", so a quantity of "2" rejects WNAE330 but keeps WNAE325.
        If CutSheetRuleResults_80936 Then
            WindowMatch_325 = False
            Me.AddHistoryLogEntryFilterRule(81035, CStr(WindowMatch_325), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Two entries are possible when the family is a no-glass value and the quantity is "1".
        Return WindowMatch_325
    End Function

    ''' <summary>
    ''' The first of six door functions (287, 286, 285, 284, 282, 283) that differ only in the upper
    ''' end of the rejected quantity list and in their rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case287(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_287 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE287
        Dim CutSheetInfo_WNAE287 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE287 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE287(Window)
        Dim CutSheetRuleResults_80926 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80926 = CutSheetInfo_WNAE287.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE287.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE287.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80926.
        If CutSheetRuleResults_80926 Then
            WindowMatch_287 = False
            Me.AddHistoryLogEntryFilterRule(80926, CStr(WindowMatch_287), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Door quantities "1" through "8" drop WNAE287; "9" or any unlisted text keeps it.
        CutSheetRuleResults_80926 = CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse _
        CutSheetInfo_WNAE287.QV3_DoorPanel_GlassQuantityAnswer = "8"

        ' Runs even if the family rule already matched. "Bore No Glass" with quantity "3"
        ' therefore writes 80926 and then 80955 and returns False.
        If CutSheetRuleResults_80926 Then
            WindowMatch_287 = False
            Me.AddHistoryLogEntryFilterRule(80955, CStr(WindowMatch_287), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' True only when the family is outside the no-glass set and the quantity is outside "1"
        ' through "8".
        Return WindowMatch_287
    End Function

    ''' <summary>
    ''' Same two rules as WNAE287, but the quantity list stops at "7".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case286(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_286 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE286
        Dim CutSheetInfo_WNAE286 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE286 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE286(Window)
        Dim CutSheetRuleResults_80927 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80927 = CutSheetInfo_WNAE286.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE286.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE286.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80927.
        If CutSheetRuleResults_80927 Then
            WindowMatch_286 = False
            Me.AddHistoryLogEntryFilterRule(80927, CStr(WindowMatch_286), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "7". Quantity "8" is rejected by WNAE287 but passes here.
        CutSheetRuleResults_80927 = CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
        CutSheetInfo_WNAE286.QV3_DoorPanel_GlassQuantityAnswer = "7"

        If CutSheetRuleResults_80927 Then
            WindowMatch_286 = False
            ' The quantity rule is logged as 80959, not under the flag's 80927.
            Me.AddHistoryLogEntryFilterRule(80959, CStr(WindowMatch_286), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        Return WindowMatch_286
    End Function

    ''' <summary>
    ''' Door family rule plus a quantity list ending at "6".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case285(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_285 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE285
        Dim CutSheetInfo_WNAE285 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE285 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE285(Window)
        Dim CutSheetRuleResults_80928 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80928 = CutSheetInfo_WNAE285.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE285.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE285.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80928.
        If CutSheetRuleResults_80928 Then
            WindowMatch_285 = False
            Me.AddHistoryLogEntryFilterRule(80928, CStr(WindowMatch_285), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "6", so "7" keeps WNAE285 even though WNAE286 would drop it.
        CutSheetRuleResults_80928 = CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
        CutSheetInfo_WNAE285.QV3_DoorPanel_GlassQuantityAnswer = "6"

        If CutSheetRuleResults_80928 Then
            WindowMatch_285 = False
            ' Quantity rejections are logged as 80963.
            Me.AddHistoryLogEntryFilterRule(80963, CStr(WindowMatch_285), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        Return WindowMatch_285
    End Function

    ''' <summary>
    ''' Door family rule plus a quantity list ending at "5".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case284(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_284 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE284
        Dim CutSheetInfo_WNAE284 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE284 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE284(Window)
        Dim CutSheetRuleResults_80929 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80929 = CutSheetInfo_WNAE284.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE284.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE284.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80929.
        If CutSheetRuleResults_80929 Then
            WindowMatch_284 = False
            Me.AddHistoryLogEntryFilterRule(80929, CStr(WindowMatch_284), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "5"; "6" passes.
        CutSheetRuleResults_80929 = CutSheetInfo_WNAE284.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE284.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE284.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE284.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE284.QV3_DoorPanel_GlassQuantityAnswer = "5"

        If CutSheetRuleResults_80929 Then
            WindowMatch_284 = False
            ' Quantity rejections are logged as 80967.
            Me.AddHistoryLogEntryFilterRule(80967, CStr(WindowMatch_284), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        Return WindowMatch_284
    End Function

    ''' <summary>
    ''' Door family rule plus a quantity list ending at "4".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case282(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_282 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE282
        Dim CutSheetInfo_WNAE282 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE282 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE282(Window)
        Dim CutSheetRuleResults_80930 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80930 = CutSheetInfo_WNAE282.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE282.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE282.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80930.
        If CutSheetRuleResults_80930 Then
            WindowMatch_282 = False
            Me.AddHistoryLogEntryFilterRule(80930, CStr(WindowMatch_282), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "4"; "5" passes.
        CutSheetRuleResults_80930 = CutSheetInfo_WNAE282.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE282.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE282.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE282.QV3_DoorPanel_GlassQuantityAnswer = "4"

        If CutSheetRuleResults_80930 Then
            WindowMatch_282 = False
            ' Quantity rejections are logged as 80971.
            Me.AddHistoryLogEntryFilterRule(80971, CStr(WindowMatch_282), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        Return WindowMatch_282
    End Function

    ''' <summary>
    ''' The shortest door quantity list in this group, ending at "3".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case283(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_283 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE283
        Dim CutSheetInfo_WNAE283 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE283 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE283(Window)
        Dim CutSheetRuleResults_80931 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80931 = CutSheetInfo_WNAE283.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE283.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE283.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80931.
        If CutSheetRuleResults_80931 Then
            WindowMatch_283 = False
            Me.AddHistoryLogEntryFilterRule(80931, CStr(WindowMatch_283), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1", "2" and "3". Trace: family "Clear" with quantity "4" returns True with no
        ' entries, while "3" returns False with one entry, 81004.
        CutSheetRuleResults_80931 = CutSheetInfo_WNAE283.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE283.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE283.QV3_DoorPanel_GlassQuantityAnswer = "3"

        If CutSheetRuleResults_80931 Then
            WindowMatch_283 = False
            Me.AddHistoryLogEntryFilterRule(81004, CStr(WindowMatch_283), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' False if either rule matched.
        Return WindowMatch_283
    End Function

    ''' <summary>
    ''' Same quantity list as WNAE284 ("1" through "5"), but with its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case302(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_302 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE302
        Dim CutSheetInfo_WNAE302 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE302 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE302(Window)
        Dim CutSheetRuleResults_80919 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80919 = CutSheetInfo_WNAE302.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE302.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE302.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80919.
        If CutSheetRuleResults_80919 Then
            WindowMatch_302 = False
            Me.AddHistoryLogEntryFilterRule(80919, CStr(WindowMatch_302), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "5"; "6" passes.
        CutSheetRuleResults_80919 = CutSheetInfo_WNAE302.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE302.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE302.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE302.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
        CutSheetInfo_WNAE302.QV3_DoorPanel_GlassQuantityAnswer = "5"

        If CutSheetRuleResults_80919 Then
            WindowMatch_302 = False
            ' Logged as 80968, which is distinct from WNAE284's 80967 for the same list.
            Me.AddHistoryLogEntryFilterRule(80968, CStr(WindowMatch_302), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        Return WindowMatch_302
    End Function

    ''' <summary>
    ''' Same quantity list as WNAE282 ("1" through "4"), but with its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case301(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32) As Boolean
        Dim WindowMatch_301 As Boolean = True
        Dim Window As AWindow
        Window = SourceWindow

        'Cut Sheet Rules for Model: WNAE301
        Dim CutSheetInfo_WNAE301 As GeneratedScript_BillOfMaterials.WindowInfo_WNAE301 = New GeneratedScript_BillOfMaterials.WindowInfo_WNAE301(Window)
        Dim CutSheetRuleResults_80920 As Boolean

        'Are we using any of the NO GLASS bore types
        CutSheetRuleResults_80920 = CutSheetInfo_WNAE301.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
        CutSheetInfo_WNAE301.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
        CutSheetInfo_WNAE301.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        ' Door glass family rule, logged as 80920.
        If CutSheetRuleResults_80920 Then
            WindowMatch_301 = False
            Me.AddHistoryLogEntryFilterRule(80920, CStr(WindowMatch_301), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' Rejects "1" through "4"; "5" and above pass.
        CutSheetRuleResults_80920 = CutSheetInfo_WNAE301.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
        CutSheetInfo_WNAE301.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
        CutSheetInfo_WNAE301.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
        CutSheetInfo_WNAE301.QV3_DoorPanel_GlassQuantityAnswer = "4"

        If CutSheetRuleResults_80920 Then
            WindowMatch_301 = False
            ' Logged as 80972, which is distinct from WNAE282's 80971.
            Me.AddHistoryLogEntryFilterRule(80972, CStr(WindowMatch_301), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If

        ' True only when neither the family rule nor the quantity rule matched.
        Return WindowMatch_301
    End Function
#End Region
#End Region


End Class
