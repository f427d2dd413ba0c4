' Decides, window by window, whether each of several assemblies stays in the bill of materials.
' Each CSAssemblyFiltering_Case function starts from True and runs independent rule groups against
' answers read from a newly built WindowInfo_WNAE object and, in the grille-based cases, a
' GrilleAppInfo_WNAE wrapper of the window's Grilleapp. Any group that matches sets the result to
' False and logs its rule number through AddHistoryLogEntryFilterRule. A single call can therefore
' log several rules, and no later group turns the result back to True. Cases 169 and 170 pass
' their series-specific glazing check to a helper that receives the running result and returns it.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports System

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Assembly Filtering Methods"

    ''' <summary>
    ''' Returns True only when none of the three rule groups matches. All groups are evaluated in
    ''' order even after one has fired, so a single window can be logged under 67479, 68164 and
    ''' 69449 in the same call.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case191(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim SourceWindow_GrilleApp As AGrilleApp = Nothing
        Dim parentWindow = SourceWindow
        ' The grille app is read before any rule because the first and third groups both depend on
        ' its iGAI value through GrilleAppRes.
        SourceWindow_GrilleApp = parentWindow.Grilleapp
        Dim GrilleAppRes = New GrilleAppInfo_WNAE191(SourceWindow_GrilleApp)      'wndDescriptor
        'return false if this window is not used in this assembly
        Dim winProps = New WindowInfo_WNAE191(parentWindow)
        ' First group: any one matching test removes the assembly. OrElse stops at the first true
        ' test, so when iGAI is 0 the two glass type answers are never read.
        Dim rc As Boolean = GrilleAppRes.iGAI = 0     'Grille Attachment IG1
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV3_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(67479, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' rc is reassigned here, not combined with the previous value, so this group is judged on
        ' its own whatever the first group decided.
        rc = winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"   'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(68164, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The third group can apply only when iGAI is neither 6 nor 7. For example, iGAI 0 passes
        ' this test, so a window already removed under 67479 can also be logged under 69449.
        rc = Not (GrilleAppRes.iGAI = 6)
        rc = rc AndAlso (Not (GrilleAppRes.iGAI = 7))
        If rc Then
            ' CFNotSet marks that the stored value has not yet been computed. Once CustomCondition
            ' fills CF_A180I755Cgto the flag is cleared, so later reads through this winProps
            ' object reuse the stored value instead of calling CustomCondition again.
            If winProps.CFNotSet_A180I755Cgto Then
                winProps.CF_A180I755Cgto = CustomCondition("A180I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A180I755Cgto = False
            End If
            ' A true custom condition clears rc. That both skips the second custom condition and
            ' stops this group from removing the assembly.
            rc = rc AndAlso (Not winProps.CF_A180I755Cgto)
        End If
        If rc Then
            ' Reached only when the first custom condition was false. The second condition is
            ' computed and stored the same way, under its own flag.
            If winProps.CFNotSet_A180I755Cmto Then
                winProps.CF_A180I755Cmto = CustomCondition("A180I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A180I755Cmto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A180I755Cmto)
        End If
        ' This group removes the assembly only when iGAI is neither 6 nor 7 and both custom
        ' conditions are false, for example iGAI 3 with both conditions false.
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69449, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Has the same three-group shape as Case191. Here the glazing method comes from QV3 and the
    ''' exterior panel glass type from QV4, and the first group adds a triple sealed unit test that
    ''' depends on the grille.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case190(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim SourceWindow_GrilleApp As AGrilleApp = Nothing
        Dim parentWindow = SourceWindow
        SourceWindow_GrilleApp = parentWindow.Grilleapp
        Dim GrilleAppRes = New GrilleAppInfo_WNAE190(SourceWindow_GrilleApp)      'wndDescriptor
        'return false if this window is not used in this assembly
        Dim winProps = New WindowInfo_WNAE190(parentWindow)
        Dim rc As Boolean = GrilleAppRes.iGAI = 0     'Grille Attachment IG1
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"     'Glass_QuestionResolver
        ' A "Triple - Sealed Unit" answer removes the assembly only when iGAI is neither 7 nor 6.
        ' With iGAI 6 this term is false, and the other glass type tests decide.
        rc = rc OrElse (winProps.QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso ((Not (GrilleAppRes.iGAI = 7)) AndAlso (Not (GrilleAppRes.iGAI = 6))))     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(67480, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Only two glazing method answers remove the assembly under 68165, fewer than the three
        ' that the interior-side cases 191 and 192 test.
        rc = winProps.QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV3_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"   'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(68165, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        rc = Not (GrilleAppRes.iGAI = 6)
        rc = rc AndAlso (Not (GrilleAppRes.iGAI = 7))
        If rc Then
            ' The key string passed to CustomCondition matches the suffix of the CF_ and CFNotSet_
            ' properties it fills, so the key and the cache properties must be renamed together.
            If winProps.CFNotSet_A181I755Cgto Then
                winProps.CF_A181I755Cgto = CustomCondition("A181I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A181I755Cgto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A181I755Cgto)
        End If
        If rc Then
            If winProps.CFNotSet_A181I755Cmto Then
                winProps.CF_A181I755Cmto = CustomCondition("A181I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A181I755Cmto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A181I755Cmto)
        End If
        ' Logs 69450 only when the grille test passed and neither A181I755 custom condition held.
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69450, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Mirrors Case191 rule for rule. Only the WindowInfo and GrilleAppInfo types, the logged rule
    ''' numbers and the custom condition keys differ.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case192(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim SourceWindow_GrilleApp As AGrilleApp = Nothing
        Dim parentWindow = SourceWindow
        SourceWindow_GrilleApp = parentWindow.Grilleapp
        Dim GrilleAppRes = New GrilleAppInfo_WNAE192(SourceWindow_GrilleApp)      'wndDescriptor
        'return false if this window is not used in this assembly
        Dim winProps = New WindowInfo_WNAE192(parentWindow)
        ' Any of these three tests removes the assembly under 67481. Grille attachment 0 alone is
        ' enough, whatever the glass answers are.
        Dim rc As Boolean = GrilleAppRes.iGAI = 0     'Grille Attachment IG1
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV3_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(67481, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The glazing method is read from QV4 here. Any of the three listed answers logs 68166
        ' independently of the first group.
        rc = winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"   'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(68166, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        rc = Not (GrilleAppRes.iGAI = 6)
        rc = rc AndAlso (Not (GrilleAppRes.iGAI = 7))
        ' The cached custom conditions are consulted only when iGAI is neither 6 nor 7, so grilles
        ' 6 and 7 never trigger a CustomCondition call.
        If rc Then
            If winProps.CFNotSet_A182I755Cgto Then
                winProps.CF_A182I755Cgto = CustomCondition("A182I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A182I755Cgto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A182I755Cgto)
        End If
        If rc Then
            If winProps.CFNotSet_A182I755Cmto Then
                winProps.CF_A182I755Cmto = CustomCondition("A182I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A182I755Cmto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A182I755Cmto)
        End If
        ' Reached with rc true only when both A182I755 conditions were false. The assembly is then
        ' removed and 69451 is recorded.
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69451, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Filters by series first, then by unit type answers. Unlike the grille-based cases it reads
    ''' no grille app and calls no custom condition.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case169(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim parentWindow = SourceWindow
        Dim winProps = New WindowInfo_WNAE169(parentWindow)
        ' Only series 18 and 1 keep the assembly here. Any other value, for example series 5,
        ' makes rc true and logs 66723.
        Dim rc As Boolean = Not (winProps.iSeriesID = 18)
        rc = rc AndAlso (Not (winProps.iSeriesID = 1))
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(66723, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' This test is the exact complement of the one above, so each call either logs 66723 or
        ' runs the glazing helper, never both.
        rc = winProps.iSeriesID = 18
        rc = rc OrElse winProps.iSeriesID = 1
        If rc Then
            ' result is passed in and returned, so the helper can only keep its current value or
            ' turn it to False. It can never restore True.
            result = CSAssemblyFiltering_Case169_R68151(SourceWindow, AssemblyID, result, winProps)
        End If
        ' Any of these eight unit type answers removes the assembly under 69302. Each answer is
        ' compared with = against the QV4 answer, and the first match ends the OrElse chain.
        rc = winProps.QV4_UnitType_UnitTypeAnswer = "Right Jamb"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Screen Only"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Frame Only"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Head"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Jambs"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Left Jamb"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Sill"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions"   'Unit_Type_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69302, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' "Panel Only" or "Glass Only" removes the assembly only together with
        ' ShowAdditionalOptions "Yes" and a left panel interior row of "No". For example, "Panel
        ' Only", "Yes", "Yes" does not match.
        rc = winProps.QV4_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV7_RequiredPanels_LeftPanelInteriorRowAnswer = "No"   'Unit_Type_QuestionResolver
        rc = rc OrElse (winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only" AndAlso winProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV7_RequiredPanels_LeftPanelInteriorRowAnswer = "No")   'Unit_Type_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69346, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' rc carries the caller's running result, not a fresh test. It is returned unchanged unless
    ''' the glazing method is one of the two exterior-set-only answers, in which case it becomes
    ''' False and 67691 is logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case169_R68151(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE169) As Boolean
        Dim matched As Boolean = winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"   'Glass_QuestionResolver
        matched = matched OrElse winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo"   'Glass_QuestionResolver
        If matched Then
            rc = False
            AddHistoryLogEntryFilterRule(67691, rc, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same series, glazing helper and unit type sequence as Case169. The final panel
    ''' rule reads the right panel interior row instead of the left one.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case170(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim parentWindow = SourceWindow
        Dim winProps = New WindowInfo_WNAE170(parentWindow)
        ' Any series other than 18 or 1 removes the assembly and logs 66724. For example, series
        ' 18 makes rc false here and sends control to the helper below.
        Dim rc As Boolean = Not (winProps.iSeriesID = 18)
        rc = rc AndAlso (Not (winProps.iSeriesID = 1))
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(66724, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        rc = winProps.iSeriesID = 18
        rc = rc OrElse winProps.iSeriesID = 1
        If rc Then
            ' The helper receives the current result, so a False already set cannot be undone,
            ' while a True stays True unless an exterior-set-only glazing answer matches.
            result = CSAssemblyFiltering_Case170_R68152(SourceWindow, AssemblyID, result, winProps)
        End If
        rc = winProps.QV4_UnitType_UnitTypeAnswer = "Right Jamb"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Screen Only"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Frame Only"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Jambs"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Head"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Left Jamb"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Sill"   'Unit_Type_QuestionResolver
        rc = rc OrElse winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions"   'Unit_Type_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69303, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Uses the right panel interior row answer where Case169 uses the left one. Otherwise the
        ' two "Panel Only" and "Glass Only" conditions are identical.
        rc = winProps.QV4_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV7_RequiredPanels_RightPanelInteriorRowAnswer = "No"   'Unit_Type_QuestionResolver
        rc = rc OrElse (winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only" AndAlso winProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV7_RequiredPanels_RightPanelInteriorRowAnswer = "No")   'Unit_Type_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69345, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Tests the same two glazing answers as the Case169 helper in the opposite order. OrElse makes
    ''' the order irrelevant to the outcome, and only the logged rule number, 67692, differs.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case170_R68152(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE170) As Boolean
        Dim matched As Boolean = winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo"   'Glass_QuestionResolver
        matched = matched OrElse winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"   'Glass_QuestionResolver
        If matched Then
            rc = False
            AddHistoryLogEntryFilterRule(67692, rc, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the grille-based pattern of Case190. It tests glass type, triple sealed unit and
    ''' exterior panel answers first, then glazing method, then the grille-gated custom conditions.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case185(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim SourceWindow_GrilleApp As AGrilleApp = Nothing
        Dim parentWindow = SourceWindow
        SourceWindow_GrilleApp = parentWindow.Grilleapp
        Dim GrilleAppRes = New GrilleAppInfo_WNAE185(SourceWindow_GrilleApp)      'wndDescriptor
        'return false if this window is not used in this assembly
        Dim winProps = New WindowInfo_WNAE185(parentWindow)
        Dim rc As Boolean = GrilleAppRes.iGAI = 0     'Grille Attachment IG1
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        ' The triple sealed unit term counts only for grille attachments other than 7 and 6. iGAI
        ' 0 already matched on the first test, so this term is reached only for other iGAI values.
        rc = rc OrElse (winProps.QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso ((Not (GrilleAppRes.iGAI = 7)) AndAlso (Not (GrilleAppRes.iGAI = 6))))     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(67472, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Either exterior-set-only single or single exterior and interior glazing removes the
        ' assembly under 68161, independently of the first group.
        rc = winProps.QV3_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior"   'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(68161, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The grille gate is recomputed from scratch because rc still holds the glazing group's
        ' value.
        rc = Not (GrilleAppRes.iGAI = 6)
        rc = rc AndAlso (Not (GrilleAppRes.iGAI = 7))
        If rc Then
            ' CustomCondition receives a new CustomWindowBOMExclusionConditionParam built from the
            ' original SourceWindow, and its result is stored on winProps.
            If winProps.CFNotSet_A135I755Cgto Then
                winProps.CF_A135I755Cgto = CustomCondition("A135I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A135I755Cgto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A135I755Cgto)
        End If
        If rc Then
            If winProps.CFNotSet_A135I755Cmto Then
                winProps.CF_A135I755Cmto = CustomCondition("A135I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A135I755Cmto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A135I755Cmto)
        End If
        ' Logs 69446 when iGAI is outside 6 and 7 and neither A135I755 custom condition held.
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69446, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Has the same rule structure as Case185, with its own types, keys and logged rule numbers
    ''' (67476, 68169, 69454).
    ''' </summary>
    Private Function CSAssemblyFiltering_Case184(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim result As Boolean = True
        Dim SourceWindow_GrilleApp As AGrilleApp = Nothing
        Dim parentWindow = SourceWindow
        SourceWindow_GrilleApp = parentWindow.Grilleapp
        Dim GrilleAppRes = New GrilleAppInfo_WNAE184(SourceWindow_GrilleApp)      'wndDescriptor
        'return false if this window is not used in this assembly
        Dim winProps = New WindowInfo_WNAE184(parentWindow)
        Dim rc As Boolean = GrilleAppRes.iGAI = 0     'Grille Attachment IG1
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"     'Glass_QuestionResolver
        ' The triple sealed unit test sits second in this chain, ahead of the V-Groove glass type.
        ' Because the chain is an OrElse, the result is the same as in Case185's ordering.
        rc = rc OrElse (winProps.QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso ((Not (GrilleAppRes.iGAI = 7)) AndAlso (Not (GrilleAppRes.iGAI = 6))))     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        rc = rc OrElse winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon"     'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(67476, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The same two glazing answers as Case185 remove the assembly, here logged under 68169.
        rc = winProps.QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior"   'Glass_QuestionResolver
        rc = rc OrElse winProps.QV3_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"   'Glass_QuestionResolver
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(68169, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Grille attachments 6 and 7 skip both custom conditions and leave rule 69454 unapplied.
        rc = Not (GrilleAppRes.iGAI = 6)
        rc = rc AndAlso (Not (GrilleAppRes.iGAI = 7))
        If rc Then
            If winProps.CFNotSet_A134I755Cgto Then
                winProps.CF_A134I755Cgto = CustomCondition("A134I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A134I755Cgto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A134I755Cgto)
        End If
        If rc Then
            If winProps.CFNotSet_A134I755Cmto Then
                winProps.CF_A134I755Cmto = CustomCondition("A134I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A134I755Cmto = False
            End If
            rc = rc AndAlso (Not winProps.CF_A134I755Cmto)
        End If
        ' rc is true here only if both A134I755 conditions were false or were already cached as
        ' false.
        If rc Then
            result = False
            AddHistoryLogEntryFilterRule(69454, result, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Returns False if any of the three groups fired, and True otherwise.
        Return result
    End Function

#End Region

End Class
