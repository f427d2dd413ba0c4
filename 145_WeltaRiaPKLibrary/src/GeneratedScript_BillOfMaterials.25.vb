' Decides, per window configuration, whether each of several bill-of-materials assemblies stays in
' or is excluded, by testing answers and product properties read through per-case wrapper objects
' built from the source window, its grille app or its parent wrapping. Every case function starts
' from True and turns False when any of its exclusion rules match. Each matching rule also writes
' an Excluding/Assembly history entry carrying its rule number and the assembly ID. All rules in a
' function are evaluated, even after an earlier one has excluded, so one call can log several
' entries. The "_R" helpers take the running result in and hand it back, so a case can run a rule
' only under a precondition.
Option Explicit On
Option Strict On

Imports System
Imports WeltaRia
Imports VB = Microsoft.VisualBasic
Imports ZALDETIA.ProductKnowledge
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Filtering"
#Region "Assembly Filtering"
    ''' <summary>
    ''' Returns False when the grille-app property iGAI is 0, when the glass or interior-panel
    ''' answers match the listed values, when the glazing method is one of three single or thermo
    ''' setups, or when iGAI is neither 6 nor 7 and both custom conditions come back False.
    ''' Otherwise it returns True.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case187(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        ' The result starts as "keep". Rules below only ever set it to False, so one match is
        ' enough to exclude, and nothing later can undo that.
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow
        Dim ga As WeltaRia.AGrilleApp = Nothing
        ga = wn.Grilleapp

        '#Start
        Dim gaProps As New GrilleAppInfo_WNAE187(ga)
        Dim wnProps As New WindowInfo_WNAE187(wn)
        ' The leading False has no effect on the result. VB's Or does not short-circuit, so every
        ' comparison is evaluated.
        If False Or _
                ((gaProps.iGAI = 0) Or _
                (wnProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") Or _
                (wnProps.QV3_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(67477, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' This is checked independently of the previous rule. When both match, two history entries
        ' (67477 and 68170) are logged for the same assembly.
        If False Or _
                ((wnProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") Or _
                (wnProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") Or _
                (wnProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(68170, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Fills in the two custom conditions lazily. The CFNotSet flags let each one be computed
        ' at most once per wnProps instance. The second condition is only asked for when the first
        ' is False, because the rule below already keeps the assembly whenever the first is True.
        If (gaProps.iGAI <> 6 And gaProps.iGAI <> 7) Then
            If wnProps.CFNotSet_A176I755Cgto Then
                wnProps.CF_A176I755Cgto = CustomCondition("A176I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                wnProps.CFNotSet_A176I755Cgto = False
            End If
            If Not wnProps.CF_A176I755Cgto Then
                If wnProps.CFNotSet_A176I755Cmto Then
                    wnProps.CF_A176I755Cmto = CustomCondition("A176I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    wnProps.CFNotSet_A176I755Cmto = False
                End If
            End If
        End If
        ' AndAlso matters here. When iGAI is 6 or 7, or the first custom condition is True,
        ' evaluation stops before reading the second condition's field, which was never filled in
        ' for that path. Example: iGAI 3 with both conditions False excludes and logs 69455, while
        ' iGAI 6 skips the rule entirely.
        If (gaProps.iGAI <> 6 And gaProps.iGAI <> 7) AndAlso Not wnProps.CF_A176I755Cgto AndAlso Not wnProps.CF_A176I755Cmto Then

            ReturnCode = False
            AddHistoryLogEntryFilterRule(69455, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case187 = ReturnCode
    End Function

    ''' <summary>
    ''' Follows the same pattern as Case187, with its own rule numbers and custom-condition keys. A
    ''' "Triple - Sealed Unit" glazing method excludes only when iGAI is neither 7 nor 6, and two
    ''' different answers are checked for the V-Groove glass value.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case183(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow
        Dim ga As WeltaRia.AGrilleApp = Nothing
        ga = wn.Grilleapp

        '#Start
        Dim gaProps As New GrilleAppInfo_WNAE183(ga)
        Dim wnProps As New WindowInfo_WNAE183(wn)
        ' Any one clause excludes. In the triple-sealed clause, the non-short-circuiting And means
        ' all three parts are tested. For example, triple-sealed with iGAI 7 does not match that
        ' clause, but it can still be excluded by the other clauses.
        If False Or _
                ((gaProps.iGAI = 0) Or _
                (wnProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") Or _
                ((wnProps.QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") And (gaProps.iGAI <> 7) And (gaProps.iGAI <> 6)) Or _
                (wnProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Or _
                (wnProps.QV4_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(67474, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Unlike Case187, only two glazing-method answers are listed here, so "Thermo Exterior
        ' Single Interior" does not exclude through this rule.
        If False Or _
                ((wnProps.QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior") Or _
                (wnProps.QV3_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(68167, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' The CFNotSet flags keep each CustomCondition call to one evaluation per wnProps. The
        ' second key is only evaluated when the first condition is False.
        If (gaProps.iGAI <> 6 And gaProps.iGAI <> 7) Then
            If wnProps.CFNotSet_A133I755Cgto Then
                wnProps.CF_A133I755Cgto = CustomCondition("A133I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                wnProps.CFNotSet_A133I755Cgto = False
            End If
            If Not wnProps.CF_A133I755Cgto Then
                If wnProps.CFNotSet_A133I755Cmto Then
                    wnProps.CF_A133I755Cmto = CustomCondition("A133I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    wnProps.CFNotSet_A133I755Cmto = False
                End If
            End If
        End If
        ' The assembly is kept through this rule if iGAI is 6 or 7, or if either custom condition
        ' is True. AndAlso stops before reading a condition that was never computed.
        If (gaProps.iGAI <> 6 And gaProps.iGAI <> 7) AndAlso Not wnProps.CF_A133I755Cgto AndAlso Not wnProps.CF_A133I755Cmto Then

            ReturnCode = False
            AddHistoryLogEntryFilterRule(69452, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case183 = ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the assembly only for a double-jamb assembly configuration that also uses the
    ''' "Double-Jamb Continuous" mulling method. Everything else is excluded under rule 65747.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case165(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE165(wn)
        ' By De Morgan's law, the two "not equal" tests joined by Or exclude unless both values
        ' match. For example, a double-jamb configuration with any other mulling answer is still
        ' excluded.
        If False Or _
                ((wnProps.iPConf <> WeltaRia.ProductConfigurations.Double_Jamb_Assembly) Or _
                (wnProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Double-Jamb Continuous")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(65747, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case165 = ReturnCode
    End Function

    ''' <summary>
    ''' A looser form of Case165 that checks only the mulling construction method, whatever the
    ''' product configuration.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case166(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE166(wn)
        ' Any mulling answer other than "Double-Jamb Continuous" excludes, including an empty
        ' answer.
        If False Or _
                ((wnProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Double-Jamb Continuous")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(65859, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case166 = ReturnCode
    End Function

    ''' <summary>
    ''' Restricts the assembly to series 1 and 18. It then excludes, for those series,
    ''' exterior-set-only glazing; for all series, frame-part and screen-only unit types; and
    ''' panel-only or glass-only orders where internal additional options are shown and the
    ''' center-left interior row is not required.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case174(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE174(wn)
        ' A series other than 1 or 18 excludes under rule 66720. For example, series 5 fails both
        ' tests and is excluded.
        If False Or _
                ((wnProps.iSeriesID <> 1 And wnProps.iSeriesID <> 18)) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(66720, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' This is the exact complement of the series test above, so for any series value either
        ' rule 66720 fires or the helper runs, never both. When the helper runs, ReturnCode is
        ' still True.
        If wnProps.iSeriesID = 18 Or wnProps.iSeriesID = 1 Then
            ReturnCode = CSAssemblyFiltering_Case174_R68148(SourceWindow, AssemblyID, ReturnCode, wnProps)
        End If
        ' Checked for every series, so a series 5 "Head" order logs both 66720 and 69299.
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Right Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Screen Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Jambs") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Head") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Left Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Sill") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69299, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Both answers must pair with "Yes" for additional options and "No" for the center-left
        ' interior row. For example, "Panel Only" with "Yes" and "Yes" is kept by this rule.
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Panel Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterLeftPanelInteriorRowAnswer = "No")) Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Glass Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterLeftPanelInteriorRowAnswer = "No")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69349, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case174 = ReturnCode
    End Function

    ''' <summary>
    ''' Applies rule 67695 to the result passed in. It can turn that result False but never back to
    ''' True, so when nothing matches, the caller's value is returned unchanged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case174_R68148(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer, _
                                                 ByVal rc As Boolean, _
                                                 ByVal winProps As WindowInfo_WNAE174) _
                                                 As Boolean
        ' Only the two exterior-set-only glazing methods exclude. Other glazing methods leave rc
        ' as received.
        If False Or _
                ((winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") Or _
                (winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")) Then
            rc = False
            AddHistoryLogEntryFilterRule(67695, CStr(rc), _
                AssemblyID, -1, -1, -1, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' rc is passed ByVal, so the change reaches the caller only through this return value,
        ' which the caller assigns back to ReturnCode.
        Return rc
    End Function

    ''' <summary>
    ''' Has the same structure as Case174, with its own rule numbers and the center panel interior
    ''' row in the last rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case171(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE171(wn)
        If False Or _
                ((wnProps.iSeriesID <> 18 And wnProps.iSeriesID <> 1)) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(66721, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Mirrors the series test above, so the glazing helper runs only for series 1 or 18, and
        ' always with ReturnCode still True.
        If wnProps.iSeriesID = 18 Or wnProps.iSeriesID = 1 Then
            ReturnCode = CSAssemblyFiltering_Case171_R68149(SourceWindow, AssemblyID, ReturnCode, wnProps)
        End If
        ' This is the same eight unit-type list as in Case174, in a different order. The order
        ' does not change the result, because every comparison is evaluated.
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Right Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Jambs") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Screen Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Head") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Left Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Sill") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69300, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Excludes panel-only or glass-only orders with additional options shown when the center
        ' panel interior row is answered "No".
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Panel Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterPanelInteriorRowAnswer = "No")) Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Glass Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterPanelInteriorRowAnswer = "No")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69348, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case171 = ReturnCode
    End Function

    ''' <summary>
    ''' This is the same glazing rule as Case174's helper, logged as 67694. It can only lower the
    ''' incoming result to False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case171_R68149(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer, _
                                                 ByVal rc As Boolean, _
                                                 ByVal winProps As WindowInfo_WNAE171) _
                                                 As Boolean
        If False Or _
                ((winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") Or _
                (winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")) Then
            rc = False
            AddHistoryLogEntryFilterRule(67694, CStr(rc), _
                AssemblyID, -1, -1, -1, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Has the same structure as Case174, here for the center-right interior row, with rules 66722,
    ''' 69301 and 69347, plus the helper's 67693.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case175(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE175(wn)
        If False Or _
                ((wnProps.iSeriesID <> 18 And wnProps.iSeriesID <> 1)) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(66722, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Complements the test above, so for series 1 or 18 the glazing helper decides, and
        ' ReturnCode enters it as True.
        If wnProps.iSeriesID = 1 Or wnProps.iSeriesID = 18 Then
            ReturnCode = CSAssemblyFiltering_Case175_R68150(SourceWindow, AssemblyID, ReturnCode, wnProps)
        End If
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Right Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Screen Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Only") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Jambs") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Left Jamb") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Head") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Sill") Or _
                (wnProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69301, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Excludes panel-only or glass-only orders with internal additional options shown when the
        ' center-right interior row is "No".
        If False Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Panel Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterRightPanelInteriorRowAnswer = "No")) Or _
                ((wnProps.QV4_UnitType_UnitTypeAnswer = "Glass Only") And (wnProps.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") And (wnProps.QV7_RequiredPanels_CenterRightPanelInteriorRowAnswer = "No")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69347, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End

        CSAssemblyFiltering_Case175 = ReturnCode
    End Function

    ''' <summary>
    ''' Excludes exterior-set-only thermo or single glazing under rule 67693. Otherwise it returns
    ''' the incoming rc untouched.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case175_R68150(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer, _
                                                 ByVal rc As Boolean, _
                                                 ByVal winProps As WindowInfo_WNAE175) _
                                                 As Boolean
        If False Or _
                ((winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") Or _
                (winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")) Then
            rc = False
            AddHistoryLogEntryFilterRule(67693, CStr(rc), _
                AssemblyID, -1, -1, -1, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, _
                WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the assembly only for the seven listed unit-type answers. Every other answer,
    ''' including an empty one, is excluded under rule 73476.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case83(ByVal SourceWindow As WeltaRia.AWindow, _
                                                 ByVal AssemblyID As Integer) _
                                                 As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow

        '#Start
        Dim wnProps As New WindowInfo_WNAE83(wn)
        ' All seven "not equal" tests must hold to exclude. For example, "Screen Only" differs
        ' from all seven and is excluded, while "Brickmould" fails one test and is kept.
        If False Or _
                ((wnProps.QV2_UnitType_UnitTypeAnswer <> "Complete Unit") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Glass Only") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Frame Only") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Interior Capping") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Exterior Capping") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions") And (wnProps.QV2_UnitType_UnitTypeAnswer <> "Brickmould")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(73476, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        '#End 

        CSAssemblyFiltering_Case83 = ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the assembly only when the slab is fiberglass or a staining kit is chosen, and when
    ''' the parent wrapping has a nonzero width. Each failing condition logs its own rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case162(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True

        Dim wn As WeltaRia.AWindow
        wn = SourceWindow
        Dim wr As WeltaRia.MIREVELWrapping = Nothing
        ' The wrapping comes from the window's parent and feeds the width rule below.
        wr = wn.ParentWrapping

        '#Start
        Dim wrProps As New WrapInfo_WNAE162(wr)
        Dim wnProps As New WindowInfo_WNAE162(wn)
        ' Excludes only when both answers differ from their listed values. For example, "Steel"
        ' with "Staining Kit" is kept, and "Steel" with any other staining mode is excluded.
        If False Or _
                ((wnProps.QV2_UnitType_SlabMaterialAnswer <> "Fiberglass") And (wnProps.QV4_ColorFinish_StainingmodeAnswer <> "Staining Kit")) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60654, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

        End If
        ' Only an exact zero width excludes, so any nonzero width, even a very small one, keeps
        ' the assembly through this rule.
        If False Or _
               (wrProps.fWrapWidth = 0) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(61940, CStr(ReturnCode), _
            AssemblyID, -1, -1, -1, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Excluding, _
            WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        '#End 

        CSAssemblyFiltering_Case162 = ReturnCode
    End Function
#End Region
#End Region

End Class
