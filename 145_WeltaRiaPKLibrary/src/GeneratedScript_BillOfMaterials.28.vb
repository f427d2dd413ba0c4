' Decides, for several assembly cases, whether an assembly stays in the bill of materials for a
' given window, returning True to keep it and False to exclude it. Each case method wraps the
' source window in its own WindowInfo_WNAE object, starts from True and runs its rules in order.
' Every rule that fails sets the result to False and logs an exclude entry for the assembly,
' carrying that rule's number. Rules do not stop at the first failure, so one call can log several
' exclusions. Some cases pass the running result and the same window info to a follow-up method,
' which can only turn the result False and returns it to be stored back.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the assembly only when at least one of three custom conditions holds, the panel style
    ''' suits the product type, and, for three slab styles, the moulding style is P14 or P17. For
    ''' example, a non-PentaPanel door with slab "3-Panel XE Slab" and moulding "P20" passes rule
    ''' 57244 but fails rule 73314 in the follow-up, so the method returns False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case148(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True

        ' The window info is built once and shared with the follow-up check, so both read the same
        ' answers.
        Dim winProps As New WindowInfo_WNAE148(SourceWindow)

        ' The three custom conditions are joined with OrElse, so a later one is evaluated only
        ' when the earlier ones are False. The rule fails only when all three are False, and each
        ' call gets its own new parameter object wrapping the window.
        If Not (CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
            rc = False
            ' The entry is logged after rc is set, so it records False. Nothing sets rc back to
            ' True, so any one failed rule decides the result.
            Me.AddHistoryLogEntryFilterRule(57223, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' Non-PentaPanel windows are judged by the door slab style and PentaPanel windows by the
        ' sidelite style. Each branch accepts only its listed styles, so any other answer,
        ' including an empty one, fails rule 57244.
        If (winProps.iPType <> ProductTypes.PentaPanel AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso _
             winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse _
             (winProps.iPType = ProductTypes.PentaPanel AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57244, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' This branch is entered on slab style alone, whatever rc already is, so an assembly that
        ' is already excluded can log a second exclusion here. The result must be assigned back
        ' because rc is passed by value.
        If winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse _
            winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
            rc = CSAssemblyFiltering_Case148_R73322(SourceWindow, AssemblyID, rc, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Can only lower rc. If the moulding style is neither P14 nor P17, it returns False and logs
    ''' rule 73314; otherwise it returns the rc it was given, unchanged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case148_R73322(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE148) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer <> "P14" AndAlso winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer <> "P17" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(73314, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies the same rules as case 148, using its own window info type and rule numbers 57224,
    ''' 57245 and 73315.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case152(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE152(SourceWindow)

        If Not (CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57224, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        If (winProps.iPType <> ProductTypes.PentaPanel AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso _
             winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse _
             (winProps.iPType = ProductTypes.PentaPanel AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso _
              winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57245, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        If winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse _
            winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
            rc = CSAssemblyFiltering_Case152_R73323(SourceWindow, AssemblyID, rc, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Follow-up for case 152: returns the given rc unless the moulding style is neither P14 nor
    ''' P17, in which case it returns False and logs rule 73315.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case152_R73323(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE152) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer <> "P14" AndAlso winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer <> "P17" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(73315, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Unlike cases 148 and 152, only PentaPanel windows can pass the style rule, and that rule
    ''' checks the sidelite style alone.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case156(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE156(SourceWindow)

        If Not (CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57225, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' Any window whose product type is not PentaPanel fails rule 57246 outright. A PentaPanel
        ' window fails only when its sidelite style is outside the six listed.
        If winProps.iPType <> ProductTypes.PentaPanel OrElse (winProps.iPType = ProductTypes.PentaPanel AndAlso winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso _
            winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso _
            winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(57246, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' Five of the six accepted sidelite styles lead on to the moulding check. "Dynastie
        ' Moulding Pattern" is accepted above but skips this check.
        If winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" OrElse winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" OrElse _
            winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" OrElse winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" OrElse _
            winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" Then
            rc = CSAssemblyFiltering_Case156_R73325(SourceWindow, AssemblyID, rc, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Checks the sidelite moulding style, not the door one. P14 or P17 leaves rc as given;
    ''' anything else forces False and logs rule 73316.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case156_R73325(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE156) As Boolean
        If winProps.QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "P14" AndAlso winProps.QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "P17" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(73316, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the assembly only for windows whose shape is Caf and whose unit type is one of six
    ''' listed answers. Both rules are always checked, and each failure is logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case125(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE125(SourceWindow)

        If winProps.iShape <> WindowTypes.Caf Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(53020, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' An answer outside the list, such as an empty one, fails rule 73480 even when the shape
        ' rule has already failed, which gives two log entries.
        If winProps.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso _
            winProps.QV2_UnitType_UnitTypeAnswer <> "Exterior Capping" AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Brickmould" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(73480, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the assembly only when the sidelite option is one of five listed answers and the unit
    ''' type is Frame Only or Complete Unit.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case138(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE138(SourceWindow)

        If winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "1/2 Lite" AndAlso winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "3/4 Lite" AndAlso winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "53" AndAlso _
            winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "64" AndAlso winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "Other" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(55316, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If
        ' For example, sidelite option "53" with unit type "Interior Capping" passes rule 55316
        ' but fails rule 60354, so the method returns False.
        If winProps.QV3_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV3_UnitType_UnitTypeAnswer <> "Complete Unit" Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(60354, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Assembly)
        End If

        Return rc
    End Function

End Class
