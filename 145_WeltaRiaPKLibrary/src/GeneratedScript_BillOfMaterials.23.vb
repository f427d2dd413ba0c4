' Each function decides whether one assembly stays in a window's bill of materials. It starts from
' Include = True, wraps the window in a case-specific info object, and tests that object's
' question answers against fixed strings. Every rule that matches sets Include to False and logs a
' history entry carrying its rule number. Rules are independent, so several can fire and each one
' logs. Cases 172 and 173 hand their glazing test to a helper that reuses the same info object.
' Cases 186, 188 and 189 also read the window's grille app and lazily evaluate named custom
' conditions, whose results are cached on the info object.
Option Strict Off
Option Explicit On
Imports WeltaRia
Imports ZALDETIA.Kernel
Partial Public Class GeneratedScript_BillOfMaterials

    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 197 removes the assembly for frame-part, screen-only and brickmould unit types. It also
    ''' removes it for panel-only or glass-only units when the internal-only options answer is "Yes"
    ''' and the center-right panel exterior row answer is "No".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case197(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Rules only ever lower Include to False, so their order changes the order of history
        ' entries but not the result.
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        With New WindowInfo_WNAE197(Win)


            ' Uses Or rather than OrElse, so every comparison is evaluated, but the outcome is the
            ' same. For example, a unit type of "Head" sets Include False and logs rule 69296.
            If .QV2_UnitType_UnitTypeAnswer = "Right Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Screen Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Jambs" _
            Or .QV2_UnitType_UnitTypeAnswer = "Left Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Head" _
            Or .QV2_UnitType_UnitTypeAnswer = "Sill" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" _
            Or .QV2_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                ' Logs the rule number, the now-False Include and the assembly ID, with -1 for the
                ' three remaining target arguments, as a filter action on an assembly.
                AddHistoryLogEntryFilterRule(69296, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' This rule is checked even if the first one fired, in which case two entries are
            ' logged. For example, "Panel Only" with "Yes" and "No" removes the assembly under
            ' rule 69344, while a row answer of "Yes" leaves it in.
            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = "No") _
             Or (.QV2_UnitType_UnitTypeAnswer = "Glass Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = "No") Then
                Include = False
                AddHistoryLogEntryFilterRule(69344, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    ''' <summary>
    ''' Case 193 has the same unit-type rule as case 197. Its second rule tests the left panel
    ''' exterior row instead, and it logs rules 69297 and 69340.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case193(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        With New WindowInfo_WNAE193(Win)


            If .QV2_UnitType_UnitTypeAnswer = "Right Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Jambs" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Screen Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Left Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Head" _
            Or .QV2_UnitType_UnitTypeAnswer = "Sill" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" _
           Or .QV2_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                AddHistoryLogEntryFilterRule(69297, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' The two grouped clauses differ only in the unit type, "Panel Only" or "Glass Only".
            ' Both require internal-only options "Yes" and a left panel exterior row answer of
            ' "No".
            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_LeftPanelExteriorRowAnswer = "No") _
              Or (.QV2_UnitType_UnitTypeAnswer = "Glass Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_LeftPanelExteriorRowAnswer = "No") Then
                Include = False
                AddHistoryLogEntryFilterRule(69340, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    ''' <summary>
    ''' Case 194 matches case 193 except that the second rule reads the right panel exterior row. It
    ''' logs rules 69298 and 69341.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case194(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        With New WindowInfo_WNAE194(Win)


            If .QV2_UnitType_UnitTypeAnswer = "Right Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Screen Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Jambs" _
            Or .QV2_UnitType_UnitTypeAnswer = "Head" _
            Or .QV2_UnitType_UnitTypeAnswer = "Left Jamb" _
            Or .QV2_UnitType_UnitTypeAnswer = "Sill" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" _
           Or .QV2_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                AddHistoryLogEntryFilterRule(69298, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_RightPanelExteriorRowAnswer = "No") _
               Or (.QV2_UnitType_UnitTypeAnswer = "Glass Only" And .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" And .QV5_RequiredPanels_RightPanelExteriorRowAnswer = "No") Then
                Include = False
                AddHistoryLogEntryFilterRule(69341, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    ''' <summary>
    ''' Case 198 inverts the earlier unit-type lists. It drops the assembly for glass-only,
    ''' screen-only, panel-only and brickmould units and keeps it for the jamb, head, sill and frame
    ''' types.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case198(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        With New WindowInfo_WNAE198(Win)


            If .QV2_UnitType_UnitTypeAnswer = "Glass Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Screen Only" _
            Or .QV2_UnitType_UnitTypeAnswer = "Panel Only" Or .QV2_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                AddHistoryLogEntryFilterRule(69304, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    'Interior Set Only, Single Or Interior Set Only, Thermo
    ' R68141 : R68142 A173
    Private Function CSAssemblyFiltering_Case173(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' For series other than 1 or 18, no rule runs and the function returns True.
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        ' The info object is kept in a variable, not an anonymous With New, so the same instance
        ' can be passed to the helper below.
        Dim WinInfo As New WindowInfo_WNAE173(Win)
        With WinInfo


            If .iSeriesID = 18 _
            Or .iSeriesID = 1 Then
                ' Include is still True at this point, so the helper can only keep it or lower it
                ' to False.
                Include = CSAssemblyFiltering_Case173_R68142(SourceWindow, AssemblyID, Include, WinInfo)
            End If


        End With

        'End Custom Case Code
        Return Include
    End Function
    ''' <summary>
    ''' Starts from the caller's rc value. It excludes the assembly when the glazing method is
    ''' either interior-set-only answer and logs rule 68141; any other glazing method returns rc
    ''' unchanged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case173_R68142(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE173) As Boolean
        Dim Include As Boolean = rc
        'Begin Custom Case Code
        With winProps
            If .QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single" _
            Or .QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" Then
                Include = False
                AddHistoryLogEntryFilterRule(68141, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If

        End With
        'End Custom Case Code
        Return Include
    End Function

    'Interior Set Only, Single Or Interior Set Only, Thermo
    ' R68139 : R68140 A172
    Private Function CSAssemblyFiltering_Case172(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim Win As AWindow = SourceWindow
        ' Same structure as case 173, with the series test written in the other order, which does
        ' not change the result.
        Dim WinInfo As New WindowInfo_WNAE172(Win)
        With WinInfo


            If .iSeriesID = 1 _
            Or .iSeriesID = 18 Then
                Include = CSAssemblyFiltering_Case172_R68140(SourceWindow, AssemblyID, Include, WinInfo)
            End If


        End With

        'End Custom Case Code
        Return Include
    End Function
    ''' <summary>
    ''' Mirrors the case 173 helper but logs rule 68139 and reads the case 172 info type.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case172_R68140(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE172) As Boolean
        Dim Include As Boolean = rc
        'Begin Custom Case Code
        With winProps
            If .QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single" _
            Or .QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" Then
                Include = False
                AddHistoryLogEntryFilterRule(68139, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If

        End With
        'End Custom Case Code
        Return Include
    End Function

    'Internal Blinds (Raise/Lower, TIlt)
    ' R67475 : R68168 A176I755
    Private Function CSAssemblyFiltering_Case186(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Case 186 applies three independent exclusion rules. Two read window answers, and one
        ' combines the grille app's iGAI value with two custom conditions.
        Dim Include As Boolean = True
        Dim GrilleApp As AGrilleApp = Nothing
        Dim Win As AWindow = SourceWindow
        ' The grille app is read from the window and wrapped so its iGAI value can be tested
        ' alongside the window answers.
        GrilleApp = Win.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAE186(GrilleApp)
        Dim WinInfo As New WindowInfo_WNAE186(Win)
        With WinInfo


            ' A single match among the three clauses removes the assembly under rule 67475. For
            ' example, iGAI = 0 excludes it regardless of the glass answers.
            If GrilleInfo.iGAI = 0 _
            Or .QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" _
            Or .QV3_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" Then
                Include = False
                AddHistoryLogEntryFilterRule(67475, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' These three glazing methods exclude the assembly under rule 68168, independently of
            ' the rule above.
            If .QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
            Or .QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" _
            Or .QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" Then
                Include = False
                AddHistoryLogEntryFilterRule(68168, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' Exclude starts True only when iGAI is neither 6 nor 7. Each custom condition that
            ' evaluates True then clears it. For example, iGAI = 3 with Cgto False and Cmto True
            ' ends with Exclude False, so the assembly stays. With iGAI = 6, neither condition is
            ' evaluated.
            Dim Exclude As Boolean = GrilleInfo.iGAI <> 6 AndAlso GrilleInfo.iGAI <> 7
            If Exclude Then
                ' The CFNotSet flag makes CustomCondition run at most once per info object. Its
                ' result is stored in the CF field and the flag is cleared, so later reads reuse
                ' the cached value.
                If .CFNotSet_A176I755Cgto Then
                    .CF_A176I755Cgto = CustomCondition("A176I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A176I755Cgto = False
                End If
                Exclude = Not .CF_A176I755Cgto
            End If
            If Exclude Then
                ' Cmto is consulted only when Cgto did not already clear Exclude, which avoids an
                ' unneeded custom-condition call.
                If .CFNotSet_A176I755Cmto Then
                    .CF_A176I755Cmto = CustomCondition("A176I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A176I755Cmto = False
                End If
                Exclude = Not .CF_A176I755Cmto
            End If
            ' Only a window whose iGAI is not 6 or 7 and for which both custom conditions are
            ' False reaches this point; rule 69453 is logged.
            If Exclude Then
                Include = False
                AddHistoryLogEntryFilterRule(69453, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    'Internal Blinds (Raise/Lower, TIlt)
    ' R67473 : R68162 A178I755
    Private Function CSAssemblyFiltering_Case188(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Case 188 follows case 186. Its first rule drops the interior-panel clause, and its
        ' glazing rule adds the triple sealed unit and two V-groove glass clauses.
        Dim Include As Boolean = True
        Dim GrilleApp As AGrilleApp = Nothing
        Dim Win As AWindow = SourceWindow
        GrilleApp = Win.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAE188(GrilleApp)
        Dim WinInfo As New WindowInfo_WNAE188(Win)
        With WinInfo


            ' Rule 67473 fires for iGAI = 0 or an internal-blinds glass type.
            If GrilleInfo.iGAI = 0 _
            Or .QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then
                Include = False
                AddHistoryLogEntryFilterRule(67473, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' The glazing-method answers come from QV3 here, and the V-groove checks read both the
            ' main glass type and the interior panel glass type. Any one match logs rule 68162.
            If .QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
            Or .QV3_Glass_GlazingMethodAnswer = "Interior Set Only, Single" _
            Or .QV3_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" _
            Or .QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" _
            Or .QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" _
            Or .QV4_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" Then
                Include = False
                AddHistoryLogEntryFilterRule(68162, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' Same cached custom-condition pattern as case 186, using the A178I755 conditions and
            ' logging rule 69447 when both are False and iGAI is not 6 or 7.
            Dim Exclude As Boolean = GrilleInfo.iGAI <> 6 AndAlso GrilleInfo.iGAI <> 7
            If Exclude Then
                If .CFNotSet_A178I755Cgto Then
                    .CF_A178I755Cgto = CustomCondition("A178I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A178I755Cgto = False
                End If
                Exclude = Not .CF_A178I755Cgto
            End If
            If Exclude Then
                If .CFNotSet_A178I755Cmto Then
                    .CF_A178I755Cmto = CustomCondition("A178I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A178I755Cmto = False
                End If
                Exclude = Not .CF_A178I755Cmto
            End If
            If Exclude Then
                Include = False
                AddHistoryLogEntryFilterRule(69447, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

    'Internal Blinds (Raise/Lower, TIlt)
    ' R67478 : R68163 A179I755
    Private Function CSAssemblyFiltering_Case189(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Case 189 folds the triple-sealed-unit test into its first rule and restricts the glazing
        ' rule to the single-glazing methods.
        Dim Include As Boolean = True
        Dim GrilleApp As AGrilleApp = Nothing
        Dim Win As AWindow = SourceWindow
        GrilleApp = Win.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAE189(GrilleApp)
        Dim WinInfo As New WindowInfo_WNAE189(Win)
        With WinInfo


            ' The parentheses bind the triple-sealed-unit clause to the iGAI test. For example,
            ' "Triple - Sealed Unit" with iGAI = 6 does not trigger it, but with iGAI = 2 it logs
            ' rule 67478.
            If GrilleInfo.iGAI = 0 _
            Or .QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" _
            Or (.QV3_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" _
            And (GrilleInfo.iGAI <> 7 _
            And GrilleInfo.iGAI <> 6)) _
            Or .QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" _
            Or .QV4_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" Then
                Include = False
                AddHistoryLogEntryFilterRule(67478, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' "Single Exterior & Interior" or "Exterior Set Only, Single" removes the assembly
            ' under rule 68163.
            If .QV3_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
            Or .QV3_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" Then
                Include = False
                AddHistoryLogEntryFilterRule(68163, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


            ' Same cached custom-condition pattern using the A179I755 conditions, logging rule
            ' 69448 when iGAI is not 6 or 7 and both conditions are False.
            Dim Exclude As Boolean = GrilleInfo.iGAI <> 6 AndAlso GrilleInfo.iGAI <> 7
            If Exclude Then
                If .CFNotSet_A179I755Cgto Then
                    .CF_A179I755Cgto = CustomCondition("A179I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A179I755Cgto = False
                End If
                Exclude = Not .CF_A179I755Cgto
            End If
            If Exclude Then
                If .CFNotSet_A179I755Cmto Then
                    .CF_A179I755Cmto = CustomCondition("A179I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A179I755Cmto = False
                End If
                Exclude = Not .CF_A179I755Cmto
            End If
            If Exclude Then
                Include = False
                AddHistoryLogEntryFilterRule(69448, Include, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
            End If


        End With
        'Begin Custom Case Code
        'End Custom Case Code
        Return Include
    End Function

End Class
